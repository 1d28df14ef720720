/*
 * Gives access to a versionable engine object's history manager and to its lock and unlock
 * functions. These are indices 0, 1 and 2 of native interface 168, and failures go to
 * Library.GetError.
 */
using System;

namespace com.gardetix.impl.engine
{
  using com.gardetix.engine;
  using System.Runtime.InteropServices;

  public class IVersionableInvoker
  {
    private const int IFACE = 168;

    private const int GET_HISTORY_MANAGER = 0;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate void* GetHistoryManagerD(void* engine, void* target);
    /// <summary>
    /// Unlike the configuration getters, a null native result here goes to GetError instead of
    /// being returned as null. The wrapper is created with the target's engine as its owner.
    /// </summary>
    public unsafe HistoryManager GetHistoryManager(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<GetHistoryManagerD>((void*)_engine, (void*)_target, IFACE, GET_HISTORY_MANAGER);
      var ret = func(_engine, _target);
      if (ret == null)
      {
        Library.GetError(_engine);
      }
      // The type code tells the factory which wrapper class to create for the reference.
      return (HistoryManager)EngineObjectFactory.Create(engine, (int)VO_ENGINE_T.VO_HistoryManager, ret);
    }

    private const int LOCK = 1;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    [return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool LockD(void* engine, void* target);
    /// <summary>
    /// Locks the target natively. The bool return is marshalled as one byte, and false leads to
    /// GetError.
    /// </summary>
    public unsafe void Lock(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<LockD>((void*)_engine, (void*)_target, IFACE, LOCK);
      var ret = func(_engine, _target);
      if (!ret)
      {
        Library.GetError(_engine);
      }
    }

    private const int UNLOCK = 2;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate bool UnlockD(void* engine, void* target);
    /// <summary>
    /// Unlocks the target through index 2 of the same interface, with the same false-means-failure
    /// handling as Lock.
    /// </summary>
    public unsafe void Unlock(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<LockD>((void*)_engine, (void*)_target, IFACE, UNLOCK);
      var ret = func(_engine, _target);
      if (!ret)
      {
        Library.GetError(_engine);
      }
    }
  }
}
