/*
 * Creates a native user object for each constructed subclass and gives the engine a destroy
 * callback, which clears the wrapper's native reference when it fires.
 */
using System.Runtime.InteropServices;

namespace com.gardetix.engine
{
  using com.gardetix.impl.engine;

  /** Base class of all user objects.<br/>
   * @since 6.2
   */
  public class UserObject : EngineObject
  {
    /** Default constructor */
    unsafe protected UserObject(Engine engine) : base(engine)
    {
      void* _engine = engine.NativeReference;
#pragma warning disable 414
      onDestroy = new OnDestroyD(OnDestroyCallback);
#pragma warning restore 414
      voUserObjectInitializer params_ = new voUserObjectInitializer();
      params_.userParam = null;
      // The delegate is kept in the onDestroy field rather than a local, so the garbage collector
      // cannot reclaim it while native code still holds this function pointer.
      params_.onDestroy = Marshal.GetFunctionPointerForDelegate(onDestroy);
      reference = Library.CreateObject(_engine, 113, &params_, (uint)sizeof(voUserObjectInitializer));
      if (reference == null)
      {
        Library.GetError(_engine);
      }
    }


    [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
    unsafe delegate void OnDestroyD(void* engine, void* target);
#pragma warning disable 414
    private OnDestroyD onDestroy;
#pragma warning restore 414
    private unsafe void OnDestroyCallback(void* engine, void* target)
    {
      reference = null;
    }
  }
}
