/*
 * Registers a table of native function pointers as an extra interface on an engine object, through
 * function 2 of interface 169. The method is static, so no instance is needed.
 */
using System;

namespace com.gardetix.impl.engine
{
  using com.gardetix.engine;
  using System.Runtime.InteropServices;

  public class IUserObjectInvoker
  {
    private const int IFACE = 169;

    private const int REGISTER_INTERFACE = 2;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)][return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool RegisterInterfaceD(void* engine, void* target, Int32 interfaceId, IntPtr interfaceFunctions);
    /// <summary>
    /// interfaceFunctions is passed as a raw IntPtr and is not checked here. A false return leads
    /// to GetError.
    /// </summary>
    public static unsafe void RegisterInterface(EngineObject target, Int32 interfaceId, IntPtr interfaceFunctions)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<RegisterInterfaceD>((void*)_engine, (void*)_target, IFACE, REGISTER_INTERFACE);
      var ret = func(_engine, _target, interfaceId, interfaceFunctions);
      if (!ret)
      {
        Library.GetError(_engine);
      }
    }
  }
}
