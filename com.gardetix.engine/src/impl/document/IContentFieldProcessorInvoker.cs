/*
 * Calls the native field-processing function on a target engine object. Both arguments are
 * null-checked and passed to Library.CheckEngine before any native pointer is read. The native
 * delegate is then resolved from IFACE and PROCESS and called with the engine, target and field
 * pointers and the Progress. A false result is handed to Library.GetError.
 */
using System;
using System.Runtime.InteropServices;
using com.gardetix.engine;
using com.gardetix.impl.engine;

namespace com.gardetix.impl.document
{
  public sealed class IContentFieldProcessorInvoker
  {
    private const int IFACE = 3230;
    private const int PROCESS = 0;

    public unsafe void Process (EngineObject target, EngineObject field, Progress progress)
    {
      if (target == null) {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      if (field == null) {
        throw new NullReferenceException("invalid document: null is not allowed");
      }
      Library.CheckEngine(target, field);
      void* engineRef = target.Engine.NativeReference;
      void* targetRef = target.NativeReference;
      void* fieldRef = field.NativeReference;
      ProcessD function = Library.GetDelegateForInterfaceFunction<ProcessD>(engineRef, targetRef, IFACE, PROCESS);
      bool ok = function(engineRef, targetRef, fieldRef, progress, null);
      if (!ok) {
        Library.GetError(engineRef);
      }
    }

    /// <summary>
    /// The return value is marshaled as a one-byte boolean, and Process always passes the trailing
    /// param pointer as null.
    /// </summary>
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    [return: MarshalAs(UnmanagedType.U1)]
    private unsafe delegate bool ProcessD (void* engine, void* target, void* field, Progress progress, void* param);
  }
}
