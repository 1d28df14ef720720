/*
 * Carries HistoryManager's undo, redo, transaction and stack-size requests to native interface
 * functions, one index per operation. Each method rejects a null target, resolves the function
 * from the target's engine and native reference, calls it and passes failures to Library.GetError.
 * Three failure conventions appear. Boolean actions fail on false, CanUndo and CanRedo fail on -1,
 * and the depth and purge-factor getters fail on any negative value. The class holds no fields
 * beyond constants, so HistoryManager uses a single static instance for all its objects.
 */
using System;

namespace com.gardetix.impl.engine
{
  using com.gardetix.engine;
  using System.Runtime.InteropServices;

  public class IHistoryManagerInvoker
  {
    /// <summary>
    /// Interface number paired with each function index below when the native entry point is
    /// resolved.
    /// </summary>
    private const int IFACE = 167;

    private const int CAN_UNDO = 0;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate Int32 CanUndoD(void* engine, void* target);
    /// <summary>
    /// The native function returns a tri-state Int32: -1 means failure and triggers GetError, 0
    /// means undo is not possible, and any other value reads as true, so 1 or 2 both give true.
    /// </summary>
    public unsafe bool CanUndo(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      // The delegate is resolved on every call from the target's own engine and native reference,
      // so each HistoryManager is served through its own native object.
      var func = Library.GetDelegateForInterfaceFunction<CanUndoD>((void*)_engine, (void*)_target, IFACE, CAN_UNDO);
      var ret = func(_engine, _target);
      if (ret == -1)
      {
        Library.GetError(_engine);
      }
      return ret != 0;
    }

    private const int UNDO = 1;
    /// <summary>
    /// The native bool is marshalled as a single byte (I1), matching a one-byte native boolean.
    /// </summary>
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)][return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool UndoD(void* engine, void* target);
    /// <summary>
    /// Runs the native undo. A false return leads to GetError.
    /// </summary>
    public unsafe void Undo(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<UndoD>((void*)_engine, (void*)_target, IFACE, UNDO);
      var ret = func(_engine, _target);
      if (!ret)
      {
        Library.GetError(_engine);
      }
    }

    private const int CAN_REDO = 2;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate Int32 CanRedoD(void* engine, void* target);
    /// <summary>
    /// Uses the same tri-state convention as CanUndo: -1 is failure, 0 is false, and anything else
    /// is true.
    /// </summary>
    public unsafe bool CanRedo(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<CanRedoD>((void*)_engine, (void*)_target, IFACE, CAN_REDO);
      var ret = func(_engine, _target);
      if (ret == -1)
      {
        Library.GetError(_engine);
      }
      return ret != 0;
    }

    private const int REDO = 3;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)][return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool RedoD(void* engine, void* target);
    /// <summary>
    /// Runs the native redo. As with Undo, only a false return leads to GetError.
    /// </summary>
    public unsafe void Redo(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<RedoD>((void*)_engine, (void*)_target, IFACE, REDO);
      var ret = func(_engine, _target);
      if (!ret)
      {
        Library.GetError(_engine);
      }
    }
 
    private const int START_TRANSACTION = 4;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)][return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool StartTransactionD(void* engine, void* target);
    /// <summary>
    /// Opens a transaction natively. It is later closed by Commit, CommitAsGhost or Rollback, which
    /// share the same signature and the same false-means-failure handling.
    /// </summary>
    public unsafe void StartTransaction(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<StartTransactionD>((void*)_engine, (void*)_target, IFACE, START_TRANSACTION);
      var ret = func(_engine, _target);
      if (!ret)
      {
        Library.GetError(_engine);
      }
    }

    private const int COMMIT = 5;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)][return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool CommitD(void* engine, void* target);
    /// <summary>
    /// Commits through its own native index. A false return leads to GetError.
    /// </summary>
    public unsafe void Commit(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<CommitD>((void*)_engine, (void*)_target, IFACE, COMMIT);
      var ret = func(_engine, _target);
      if (!ret)
      {
        Library.GetError(_engine);
      }
    }

    private const int ROLLBACK = 6;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)][return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool RollbackD(void* engine, void* target);
    /// <summary>
    /// Rolls back through its own native index, with the same handling as Commit.
    /// </summary>
    public unsafe void Rollback(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<RollbackD>((void*)_engine, (void*)_target, IFACE, ROLLBACK);
      var ret = func(_engine, _target);
      if (!ret)
      {
        Library.GetError(_engine);
      }
    }

    private const int GET_UNDO_STACK_DEPTH = 7;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate Int32 GetUndoStackDepthD(void* engine, void* target);
    /// <summary>
    /// Valid depths are zero or more. Any negative value is treated as failure and sent to
    /// GetError.
    /// </summary>
    public unsafe Int32 GetUndoStackDepth(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<GetUndoStackDepthD>((void*)_engine, (void*)_target, IFACE, GET_UNDO_STACK_DEPTH);
      var ret = func(_engine, _target);
      if (ret < 0)
      {
        Library.GetError(_engine);
      }
      return ret ;
    }


    private const int GET_MAXIMUM_UNDO_STACK_DEPTH = 8;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate Int32 GetMaximumUndoStackDepthD(void* engine, void* target);
    /// <summary>
    /// Follows the same negative-means-failure rule as GetUndoStackDepth, so a limit of 0 is a
    /// valid result.
    /// </summary>
    public unsafe int GetMaximumUndoStackDepth(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<GetMaximumUndoStackDepthD>((void*)_engine, (void*)_target, IFACE, GET_MAXIMUM_UNDO_STACK_DEPTH);
      var ret = func(_engine, _target);
      if (ret < 0)
      {
        Library.GetError(_engine);
      }
      return ret;
    }
 

    private const int SET_MAXIMUM_UNDO_STACK_DEPTH = 9;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)][return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool SetMaximumUndoStackDepthD(void* engine, void* target, Int32 value);
    /// <summary>
    /// Passes the value to native code with no range check of its own.
    /// HistoryManager.MaximumUndoStackDepth rejects negatives before calling, so only 0 and up
    /// arrive through that path.
    /// </summary>
    public unsafe void SetMaximumUndoStackDepth(EngineObject target, Int32 value)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<SetMaximumUndoStackDepthD>((void*)_engine, (void*)_target, IFACE, SET_MAXIMUM_UNDO_STACK_DEPTH);
      var ret = func(_engine, _target, value);
      if (!ret)
      {
        Library.GetError(_engine);
      }
    }
 
    private const int GET_AUTO_PURGE_FACTOR = 10;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    private unsafe delegate float GetAutoPurgeFactorD(void* engine, void* target);
    /// <summary>
    /// Returns the factor as a float. A negative value such as -1.0 is treated as failure, while
    /// 0.0 and above pass through unchanged.
    /// </summary>
    public unsafe float GetAutoPurgeFactor(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<GetAutoPurgeFactorD>((void*)_engine, (void*)_target, IFACE, GET_AUTO_PURGE_FACTOR);
      var ret = func(_engine, _target);
      if (ret < 0)
      {
        Library.GetError(_engine);
      }
      return ret;
    }


    private const int SET_AUTO_PURGE_FACTOR = 11;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)][return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool SetAutoPurgeFactorD(void* engine, void* target, float value);
    /// <summary>
    /// This method passes any float on unchanged. The only bound checked before the call is
    /// HistoryManager.AutoPurgeFactor's upper limit, and the native result decides whether the
    /// value is accepted.
    /// </summary>
    public unsafe void SetAutoPurgeFactor(EngineObject target, float value)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<SetAutoPurgeFactorD>((void*)_engine, (void*)_target, IFACE, SET_AUTO_PURGE_FACTOR);
      var ret = func(_engine, _target, value);
      if (!ret)
      {
        Library.GetError(_engine);
      }
    }

    private const int PREVENT_UNDO = 12;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)][return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool PreventUndoD(void* engine, void* target);
    /// <summary>
    /// Calls the native prevent-undo function. A false return leads to GetError.
    /// </summary>
    public unsafe void PreventUndo(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<PreventUndoD>((void*)_engine, (void*)_target, IFACE, PREVENT_UNDO);
      var ret = func(_engine, _target);
      if (!ret)
      {
        Library.GetError(_engine);
      }
    }

    private const int COMMIT_AS_GHOST = 13;
    [UnmanagedFunctionPointer(CallingConvention.Cdecl)][return: MarshalAs(UnmanagedType.I1)]
    private unsafe delegate bool CommitAsGhostD(void* engine, void* target);
    /// <summary>
    /// Commits through a native index separate from Commit's, with the same false-means-failure
    /// handling.
    /// </summary>
    public unsafe void CommitAsGhost(EngineObject target)
    {
      if (target == null)
      {
        throw new NullReferenceException("invalid target: null is not allowed");
      }
      var engine = target.Engine;
      var _engine = engine.NativeReference;
      var _target = target.NativeReference;
      var func = Library.GetDelegateForInterfaceFunction<CommitAsGhostD>((void*)_engine, (void*)_target, IFACE, COMMIT_AS_GHOST);
      var ret = func(_engine, _target);
      if (!ret)
      {
        Library.GetError(_engine);
      }
    }
  }
}
