/* Stand-in for the Windows power call that Mono lacks: kernel32's SetThreadExecutionState, which the
 * program calls to keep the display awake while it runs (Module1.PowerSaveOff/On). There is no display
 * power management here: it keeps the requested state, per thread as Windows does, and returns the
 * previous one. Mono reaches it through the dllmap in Miralix.exe.config. */
#include <stdint.h>

static __thread uint32_t state = 0x80000000u; /* ES_CONTINUOUS */

uint32_t SetThreadExecutionState(uint32_t flags)
{
    uint32_t previous = state;
    state = flags;
    return previous;
}
