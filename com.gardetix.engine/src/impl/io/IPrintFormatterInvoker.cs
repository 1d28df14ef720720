/*
 * Asks a print-formatter engine object to print another engine object, through function 0 of
 * native interface 215.
 */
using System;
using System.Runtime.InteropServices;

namespace com.gardetix.impl.io
{
  using com.gardetix.engine;
  using com.gardetix.impl.engine;

  public class IPrintFormatterInvoker
  {
    private const int IFACE = 215;

    [UnmanagedFunctionPointer(CallingConvention.Cdecl, CharSet = CharSet.Ansi)][return: MarshalAs(UnmanagedType.I1)]
    unsafe private delegate bool PrintObjectD(void* engine, void* target, [MarshalAs(UnmanagedType.LPStr)] string format, void* ptr);
    private const int PRINT = 0;
    public unsafe void PrintObject(EngineObject target, EngineObject o)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var _engine = target.Engine.NativeReference;
      var _target = target.NativeReference;
      var _o = o.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<PrintObjectD>((void*)_engine, (void*)_target, IFACE, PRINT);
      // The fixed format string is marshalled as an ANSI C string, and the second object's native
      // reference is its only argument. A false return leads to GetError.
      var ret = func(_engine, _target, "%!p", _o);
      if (!ret)
      {
        Library.GetError(_engine);
      }
    }
  }
}
