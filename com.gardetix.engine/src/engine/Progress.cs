using System.Runtime.InteropServices;

namespace com.gardetix.engine
{
    /// <summary>
    /// Callback handed to the native side by the run, compile and process calls, once per progress
    /// step. Returning false asks the engine to cancel the operation.
    /// </summary>
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    [return: MarshalAs(UnmanagedType.U1)]
    public unsafe delegate bool Progress(int amountDone, int amountToDo, void* userParam);
}
