using System;

namespace com.gardetix.engine
{
  using com.gardetix.impl.engine;

  /** Manages the operations which are executed on a versionable object. Depending on the engine context, undo and redo operations are available as well as transaction manipulation.
   * @ingroup versionable_c
   * @since 5.1
   */
  public sealed class HistoryManager : EngineObject
  {
    /// <summary>
    /// One invoker instance is shared by all history managers, since it holds no per-object state.
    /// </summary>
    private static readonly IHistoryManagerInvoker iHistoryManagerInvoker = new IHistoryManagerInvoker();

    /** Returns true if undo can be performed on the associated versionable object - false otherwise.<br/>
      * @param[in] This history manager.
      * @exception ExceptionErrorCode
      * @ref INVALID_OBJECT
      * @ref BAD_USE
      */
    public bool CanUndo()
    {
      // The native side reports -1 as an error; any other nonzero value means undo is possible.
      return iHistoryManagerInvoker.CanUndo(this);
    }

    /** Performs undo on the versionable object.<br>
      * @param[in] This history manager.
      * @exception ExceptionErrorCode Some of possible error codes are:
      * @ref INVALID_OBJECT
      * @ref BAD_USE
      */
    public void Undo()
    {
      // Any operations in an open transaction are committed before the undo, as the documentation
      // above states.
      iHistoryManagerInvoker.Undo(this);
    }
    
    /** Returns true if redo can be performed on the associated versionable object - false otherwise.
      * @param[in] This history manager.
      * @exception ExceptionErrorCode Some of possible error codes are:
      * @ref INVALID_OBJECT
      * @ref BAD_USE
      */
    public bool CanRedo()
    {
      return iHistoryManagerInvoker.CanRedo(this);
    }

    /** Performs redo on the versionable object.
      * @param[in] This history manager.
      * @exception ExceptionErrorCode Some of possible error codes are:
      * @ref INVALID_OBJECT
      * @ref BAD_USE
      */
    public void Redo()
    {
      iHistoryManagerInvoker.Redo(this);
    }

    /** Start a transaction.<br/>
      * A transaction corresponds to a set of operations which are grouped together.<br/>
      * Any operation executed during a transaction can be undone.
      * Identifying a transaction allows to determine which operations are in which undo/redo stack.<br/>
	    * Use com.gardetix.engine.HistoryManager.Commit() or com.gardetix.engine.HistoryManager.Rollback() to validate or invalidate a transaction.<br/>
	    * If some operations are executed during a transaction, they will be automatically committed when com.gardetix.engine.HistoryManager.Undo(),
	    * com.gardetix.engine.HistoryManager.Redo() or com.gardetix.deliver.INebDeliverer.Flush() is called.<br/>
      * @param[in] This history manager.
      * @exception ExceptionErrorCode Some of possible error codes are:
      * @ref INVALID_OBJECT
      * @ref BAD_USE
      */
    public void StartTransaction()
    {
      // The transaction stays open until Commit, CommitAsGhost or Rollback is called, or until
      // Undo, Redo or a flush commits it.
      iHistoryManagerInvoker.StartTransaction(this);
    }

    /** Validate the executed transaction.
      * @param[in] This history manager.
      * @exception ExceptionErrorCode Some of possible error codes are:
      * @ref INVALID_OBJECT
      * @ref BAD_USE
      */
    public void Commit()
    {
      iHistoryManagerInvoker.Commit(this);
    }

  /** Commit as a ghost transaction.<br/>
      * @warning: ghost transaction is an internal concept and should only be used internally.
      * @param[in] This history manager.
      * @exception ExceptionErrorCode Some of possible error codes are:
      * @ref INVALID_OBJECT
      * @ref BAD_USE
      */
    public void CommitAsGhost()
    {
      iHistoryManagerInvoker.CommitAsGhost(this);
    }


    /** Invalidates the executed transaction.
      * @param[in] This history manager.
      * @exception ExceptionErrorCode Some of possible error codes are:
      * @ref INVALID_OBJECT
      * @ref BAD_USE
      */
    public void Rollback()
    {
      iHistoryManagerInvoker.Rollback(this);
    }

    /** Returns the current depth of the undo stack.
     * @exception ExceptionErrorCode Some of possible error codes are:
     * @ref INVALID_OBJECT
     * @ref BAD_USE
     */
    public int UndoStackDepth
    {
      get
      {
        // A negative native result raises through the invoker instead of being returned.
        return iHistoryManagerInvoker.GetUndoStackDepth(this);
      }
    }

    /** Returns and sets the maximum number of operations which can be undone.<br/>
    * @exception ExceptionErrorCode Some of possible error codes are:
    * @ref INVALID_OBJECT
    * @ref BAD_USE
    * @exception InvalidArgumentException If value is negative.
    */
    public int MaximumUndoStackDepth
    {
      get
      {
        return iHistoryManagerInvoker.GetMaximumUndoStackDepth(this);
      }
      set
      {
        // Zero is accepted here even though the message says the value must be positive; only
        // negative values are rejected before the native call.
        if (value < 0) throw new ArgumentException("invalid value: must be positive");
        iHistoryManagerInvoker.SetMaximumUndoStackDepth(this, value);
      }
    }

    /** Returns and sets the limit underneath which the stack will be resized.<br/>
    * It determines the behavour of the depth stack in front of operations execution.<br/>
    * When the condition 'undoStackDepth' < 'autoPurgeFactor' * 'maximumUndoStackDepth' is true then the stack depth stops to grow until 'undoStackDepth' equals 'maximumUndoStackDepth'.<br/>
    * If the threshold is equal to 1, the stack will grow as fast as possible, otherwise, the stack depth can increase more slowly.<br/>
    * This accelerates the resizing time of the stack.<br/>
    * Note that auto purge factor must be less or equals to 'autoPurgeFactor' * 'maximumUndoStackDepth'.\n<br/>
     * @exception ExceptionErrorCode Some of possible error codes are:
     * @ref INVALID_OBJECT
     * @ref BAD_USE
     * @exception InvalidArgumentException If value is > 1.
     */
    public float AutoPurgeFactor
    {
      get
      {
        return iHistoryManagerInvoker.GetAutoPurgeFactor(this);
      }
      set
      {
        // This range check runs before the native call, so values above 1, such as 1.5, never
        // reach the engine.
        if (value > 1.0f) throw new ArgumentException("invalid value: must be <= 1");
        iHistoryManagerInvoker.SetAutoPurgeFactor(this, value);
      }
    }

    /** Prevent future undo operations (does not affect currently recorded operations).<br/>
    * WARNING: this method is used for technology purpose only, it must not be called by the user. Calling it produces undefined behavior.
    * @exception ExceptionErrorCode Some of possible error codes are:
    * @ref INVALID_OBJECT
    * @ref BAD_USE
    */
    public void PreventUndo()
    {
      iHistoryManagerInvoker.PreventUndo(this);
    }

    /** @see com.gardetix.engine.EngineObject#Acquire() */
    new public HistoryManager Acquire()
    {
      // Narrows the base result so callers get a HistoryManager without casting.
      return (HistoryManager)base.Acquire();
    }

    /// <summary>
    /// Only built by the engine wrappers; for example, IVersionableInvoker creates it with type
    /// VO_HistoryManager from a native reference.
    /// </summary>
    internal unsafe HistoryManager(Engine engine, void* reference)
      : base(engine, reference)
    {
    }
  }
}
