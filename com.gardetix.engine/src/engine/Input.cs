namespace com.gardetix.engine
{
  using com.gardetix.impl.engine;

  /** Base class for each concrete type of Input object.<br/>
   * An Input object is a reusable object that manages the memory used to build an input that can be recognized to build a stroke.<br/>
   * If the Input object is to be used more than once by a same recognition process, it has to be duplicated using the Duplicate method.
   * @since 5.0
   */
  public abstract class Input : EngineObject, IInput
  {
    private static readonly IInputInvoker iInputInvoker = new IInputInvoker();

    /** Clears this input.
     * @param[in] keepMemory Defines if the memory used by this input has to be kept reserved.
     * @exception ExceptionErrorCode Some of possible error codes are:
     * @ref INVALID_OBJECT
     * @ref BAD_USE
     */
    public void Clear(bool keepMemory)
    {
      // The work is delegated to a shared stateless invoker; with keepMemory true the memory of
      // this input stays reserved for reuse.
      iInputInvoker.Clear(this, keepMemory);
    }

    /** @see com.gardetix.engine.EngineObject#Acquire() */
    new public Input Acquire()
    {
      // Narrows the base result so callers get an Input without casting.
      return (Input)base.Acquire();
    }

    protected unsafe Input(Engine engine, void* reference) : base(engine, reference)
    {
    }
  }

  /** Base class for each concrete type of Input object.<br/>
   * An Input object is a reusable object that manages the memory used to build an input that can be recognized to build a stroke.<br/>
   * If the Input object is to be used more than once by a same recognition process, it has to be duplicated using the Duplicate method.
   * @since 5.0
   */
  internal sealed class DeprecatedInput : Input
  {
    /// <summary>
    /// Concrete wrapper used when only the base Input behaviour is needed for a native reference.
    /// </summary>
    internal unsafe DeprecatedInput(Engine engine, void* reference) : base(engine, reference)
    {
    }
  }
}
