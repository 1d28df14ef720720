/* Stand-in for BTlib.dll, the vendor library of the smart pen's receiver (a device; not rebuilt).
 * It exports the functions that Module1.vb declares. No receiver is attached here: a "device" is
 * present when the environment variable MIRALIX_PEN_RECORDS names a file of packed pen records
 * (_readq_rec of Module1.vb: Int32 msg, then _pen_rec, Pack=1, 58 bytes). OnConnect queues a pen
 * condition record (PENConditionData laid over _pen_rec) and then the file's records, so a run
 * replays a pen stroke through the program's own reader (ReadQReturnVal/RemoveQ). Each record gets
 * the stand-in's model code and TX/TY mapped from the raw X/Y through the calibration rectangle
 * and the draw rectangle. The device memory ("DI") is the folder MIRALIX_PEN_MEMORY: each file
 * yyyyMMddHHmmss.pen in it is a stored page of the same records.
 * The model code is 2 (smart pen, grants no OCR licence); only BTlibTestSetModelCode, which the
 * program never calls, sets another. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <dirent.h>
#include <stdint.h>
#include <pthread.h>

#define REC_SIZE 58
#define WM_USER 0x400
#define WM_PENCONDITION (WM_USER + 3)
#define WM_SHOWLIST (WM_USER + 5)
#define WM_DI_OK (WM_USER + 7)
#define WM_DI_FAIL (WM_USER + 8)
#define PID_DONGLE 5397

#pragma pack(push, 1)
typedef struct {
    int32_t X, Y; int16_t T; int32_t P; float TX, TY;
    int32_t FUNC, ModelCode, PenStatus, PenTiming, bRight, StationPosition, drawRectX, drawRectY;
} pen_rec;
typedef struct { int32_t msg; pen_rec rec; } readq_rec;
typedef struct { int32_t modelCode, pen_alive, battery_station, battery_pen, StationPosition, usbConnect; } pen_condition;
#pragma pack(pop)

static readq_rec *queue, current; static int q_head, q_count, q_cap;
static pthread_mutex_t q_lock = PTHREAD_MUTEX_INITIALIZER;
static int model_code = 2, connected, port = -1, station = 1, audio_mode, audio_volume, taskbar = 1;
static int calib_mode, pen_threshold, pen_margin, pen_delay, is_letter;
static double draw_w, draw_h, cal_top_x, cal_top_y, cal_bot_x, cal_bot_y;
static int calibrated;

static void map_point(double sx, double sy, double *dx, double *dy)
{
    if (calibrated && draw_w > 0 && draw_h > 0 && cal_bot_x != cal_top_x && cal_bot_y != cal_top_y) {
        *dx = (sx - cal_top_x) * draw_w / (cal_bot_x - cal_top_x);
        *dy = (sy - cal_top_y) * draw_h / (cal_bot_y - cal_top_y);
    } else {
        *dx = sx; *dy = sy;
    }
}

/* The reader thread takes records while SetDI, on another thread, adds them. */
static void push(const readq_rec *r)
{
    pthread_mutex_lock(&q_lock);
    if (q_count == q_cap) {
        q_cap = q_cap ? q_cap * 2 : 256;
        queue = realloc(queue, (size_t)q_cap * sizeof(readq_rec));
    }
    queue[q_count++] = *r;
    pthread_mutex_unlock(&q_lock);
}

static void push_msg(int msg)
{
    readq_rec r; memset(&r, 0, sizeof r); r.msg = msg; r.rec.ModelCode = model_code;
    push(&r);
}

/* Queues every record of a file; returns the number queued or -1 when it can't be read. */
static int push_file(const char *path)
{
    FILE *f = path ? fopen(path, "rb") : NULL;
    readq_rec r; double x, y; int n = 0;
    if (!f) return -1;
    while (fread(&r, REC_SIZE, 1, f) == 1) {
        r.rec.ModelCode = model_code;
        r.rec.StationPosition = station;
        r.rec.drawRectX = (int32_t)draw_w; r.rec.drawRectY = (int32_t)draw_h;
        map_point(r.rec.X, r.rec.Y, &x, &y);
        r.rec.TX = (float)x; r.rec.TY = (float)y;
        push(&r); n++;
    }
    fclose(f);
    return n;
}

static int device_present(void)
{
    const char *p = getenv("MIRALIX_PEN_RECORDS");
    FILE *f = p ? fopen(p, "rb") : NULL;
    if (!f) return 0;
    fclose(f);
    return 1;
}

/* Stored pages of the device memory, sorted by name (the name is the page's date). */
static int cmp_names(const void *a, const void *b) { return strcmp(*(char *const *)a, *(char *const *)b); }
static int memory_pages(char ***names)
{
    const char *dir = getenv("MIRALIX_PEN_MEMORY");
    DIR *d = dir ? opendir(dir) : NULL;
    struct dirent *e; int n = 0, cap = 0;
    *names = NULL;
    if (!d) return 0;
    while ((e = readdir(d)) != NULL) {
        size_t len = strlen(e->d_name);
        if (len < 5 || strcmp(e->d_name + len - 4, ".pen") != 0) continue;
        if (n == cap) { cap = cap ? cap * 2 : 16; *names = realloc(*names, (size_t)cap * sizeof(char *)); }
        (*names)[n++] = strdup(e->d_name);
    }
    closedir(d);
    if (n) qsort(*names, (size_t)n, sizeof(char *), cmp_names);
    return n;
}
static void free_pages(char **names, int n) { while (n--) free(names[n]); free(names); }

/* Test hook: the program never calls it. */
void BTlibTestSetModelCode(int code) { model_code = code; }

void ReadQSendMsg(void) {}
/* Hands out a copy of the oldest record, which stays valid while the queue grows. */
void *ReadQReturnVal(void)
{
    void *p = NULL;
    pthread_mutex_lock(&q_lock);
    if (q_head < q_count) { current = queue[q_head]; p = &current; }
    pthread_mutex_unlock(&q_lock);
    return p;
}
void RemoveQ(void)
{
    pthread_mutex_lock(&q_lock);
    if (q_head < q_count && ++q_head == q_count) q_head = q_count = 0;
    pthread_mutex_unlock(&q_lock);
}
void ClearQ(void) { pthread_mutex_lock(&q_lock); q_head = q_count = 0; pthread_mutex_unlock(&q_lock); }
void ReleaseQ(void)
{
    pthread_mutex_lock(&q_lock);
    free(queue); queue = NULL; q_head = q_count = q_cap = 0;
    pthread_mutex_unlock(&q_lock);
}
void InitQ(void) { ClearQ(); }
int GetUSBPID(void) { return device_present() ? PID_DONGLE : 0; }

int FindDevice(void) { return device_present(); }
int FindPort(void) { return device_present(); }
int CheckConnect(void) { return connected; }
int PortSearch(void) { return device_present() ? 1 : -1; }
int GetPort(void) { return connected ? port : -1; }

int OnConnect(int nPortNumber)
{
    readq_rec r; pen_condition c = { 0 };
    if (nPortNumber < 0 || !device_present()) return 0;
    connected = 1; port = nPortNumber;
    c.modelCode = model_code; c.pen_alive = 1; c.battery_station = 100; c.battery_pen = 100;
    c.StationPosition = station; c.usbConnect = 1;
    memset(&r, 0, sizeof r); r.msg = WM_PENCONDITION; memcpy(&r.rec, &c, sizeof c);
    push(&r);
    push_file(getenv("MIRALIX_PEN_RECORDS"));
    return 1;
}

void OnDisconnect(int Terminate) { (void)Terminate; connected = 0; port = -1; ClearQ(); }

void OnCalibration(void *msg1, void *msg2) { (void)msg1; (void)msg2; }
void SetReciveHandle(void *hWnd) { (void)hWnd; }
void SetDrawHandle(void *hWnd) { (void)hWnd; }
void SetDrawRect(double Width, double Height) { draw_w = Width; draw_h = Height; }
void SetCalibMode(int bCalibMode) { calib_mode = bCalibMode; }
void SetSPPosition(int position) { station = position; }
void SetPenDownThreshold(int iDown) { pen_threshold = iDown; }
void SetPenPosMagin(int iPenPosMagin) { pen_margin = iPenPosMagin; }
void SetPenDelayTime(int iPenDelayTime) { pen_delay = iPenDelayTime; }
void SetCalibration_Top(double x, double y) { cal_top_x = x; cal_top_y = y; calibrated = 0; }
void SetCalibration_Bottom(double x, double y) { cal_bot_x = x; cal_bot_y = y; calibrated = 0; }
void SetCalibration_End(void) { calibrated = 1; }
void SetCalibration_EndWithDest(int tx, int ty, int bx, int by)
{
    cal_top_x = tx; cal_top_y = ty; cal_bot_x = bx; cal_bot_y = by; calibrated = 1;
}
void GetCaliValue(int sx, int sy, int *dx, int *dy)
{
    double x, y; map_point(sx, sy, &x, &y);
    *dx = (int)(x + (x < 0 ? -0.5 : 0.5)); *dy = (int)(y + (y < 0 ? -0.5 : 0.5));
}

/* nState 1 asks for the list of stored pages; the device answers with WM_SHOWLIST. */
void StartDISetup(int nState) { if (nState == 1 && connected) push_msg(WM_SHOWLIST); }

/* Sends one stored page: its records, then WM_DI_OK (WM_DI_FAIL when it is missing). */
void SetDI(int nState, int nFolder, int nFile)
{
    char **names; int n = memory_pages(&names), ok = -1;
    (void)nState;
    if (connected && nFolder == 0 && nFile >= 0 && nFile < n) {
        const char *dir = getenv("MIRALIX_PEN_MEMORY");
        char *path = malloc(strlen(dir) + strlen(names[nFile]) + 2);
        sprintf(path, "%s/%s", dir, names[nFile]);
        ok = push_file(path);
        free(path);
    }
    push_msg(ok < 0 ? WM_DI_FAIL : WM_DI_OK);
    free_pages(names, n);
}
void SetDIByte(unsigned char *commandBytes) { (void)commandBytes; }

/* The list of stored pages as text, a line "folder,name" a page (one folder, 0). A null buffer
 * asks only for the size. */
int GetDIList(unsigned char *byteArray, int *_size)
{
    char **names; int n = memory_pages(&names), i, len = 0;
    for (i = 0; i < n; i++) len += (int)strlen(names[i]) - 4 + 3;
    if (byteArray) {
        int off = 0, l;
        char line[300];
        for (i = 0; i < n; i++) {
            l = snprintf(line, sizeof line, "0,%.*s\n", (int)strlen(names[i]) - 4, names[i]);
            if (off + l > *_size) break;
            memcpy(byteArray + off, line, (size_t)l);
            off += l;
        }
    }
    *_size = len;
    free_pages(names, n);
    return n;
}
int DIOpenFileStop(void) { ClearQ(); return 0; }
void SetIsLetter(int bLetter) { is_letter = bLetter; }
void CreatePenControll(void) { InitQ(); }
void SetAudio(unsigned char _AudioMode, unsigned char _AudioVolume) { audio_mode = _AudioMode; audio_volume = _AudioVolume; }
unsigned char GetAudioMode(void) { return (unsigned char)audio_mode; }
unsigned char GetAudioVolume(void) { return (unsigned char)audio_volume; }
int DIFlagInit(void) { return 0; }
void ShowTaskBar(void) { taskbar = 1; }
void HideTaskBar(void) { taskbar = 0; }
int GetTaskBarStatus(void) { return taskbar; }
void PHCResetHID(void) { OnDisconnect(1); }
