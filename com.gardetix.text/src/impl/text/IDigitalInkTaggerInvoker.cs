/*
 * Reads and adjusts the detection sensitivity of a native tagger object for each tag type, and
 * fetches its tag list. Each method looks up its native function by IFACE and slot, passes the tag
 * type as its integer enum value, and routes failures to Library.GetError.
 */
using System;
using System.Runtime.InteropServices;

using com.gardetix.engine;
using com.gardetix.impl.engine;
using com.gardetix.text;

namespace com.gardetix.impl.text
{

  public sealed class IDigitalInkTaggerInvoker
  {

    private const int IFACE = 403;

    private const int GET_DETECTION_SENSITIVITY = 0;
    private const int SET_DETECTION_SENSITIVITY = 1;
    private const int GET_TAGS                  = 2;

    public IDigitalInkTaggerInvoker()
    {
    }

    public unsafe float GetDetectionSensitivity( EngineObject target, TagType tagType )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid recognition target: null is not allowed" );
      }
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      GetDetectionSensitivityD invoke = Library.GetDelegateForInterfaceFunction<GetDetectionSensitivityD>( engine, @object, IFACE, GET_DETECTION_SENSITIVITY );
      // TagType is passed as its underlying int; a negative sensitivity is the failure signal.
      float __ret = invoke( engine, @object, ( int )tagType );
      if ( __ret < 0 )
      {
        Library.GetError( engine );
      }
      return __ret;
    }

    public unsafe void SetDetectionSensitivity( EngineObject target, TagType tagType, float sensitivity )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid recognition target: null is not allowed" );
      }
      // Both bounds are inclusive, so 0 and 1 are accepted, while 1.5 or -0.1 throw before any
      // native call.
      if ( sensitivity < 0 || sensitivity > 1 )
      {
        throw new System.ArgumentException( "invalid sensitivity: must be between 0 and 1" );
      }
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      SetDetectionSensitivityD invoke = Library.GetDelegateForInterfaceFunction<SetDetectionSensitivityD>( engine, @object, IFACE, SET_DETECTION_SENSITIVITY );
      // The native setter returns a one-byte boolean (MarshalAs U1 on the delegate); false is the
      // failure signal passed to Library.GetError.
      bool __ret = invoke( engine, @object, ( int )tagType, sensitivity );
      if ( !__ret )
      {
        Library.GetError( engine );
      }
    }

    public unsafe TagList GetTags( EngineObject target )
    {
      Engine engine = target.Engine;
      void* engine_n    = engine.NativeReference;
      void* target_n    = target.NativeReference;
      GetTagsD invoke = Library.GetDelegateForInterfaceFunction<GetTagsD>( engine_n, target_n, IFACE, GET_TAGS );
      // A null pointer means no list was returned; otherwise the pointer is wrapped by
      // EngineObjectFactory.Create and cast to TagList.
      void* __ret = invoke( engine_n, target_n );
      if ( ( nint )__ret == 0 )
      {
        Library.GetError( engine_n );
      }
      return ( TagList )EngineObjectFactory.Create( engine, __ret );
    }

    /// <summary>
    /// The delegate shapes follow the native signatures; Cdecl sets the calling convention used for
    /// the native call.
    /// </summary>
    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    private unsafe delegate float GetDetectionSensitivityD(
      void*               engine,
      void*               target,
      int                 tagType
    );

    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    private unsafe delegate void* GetTagsD(
      void*               engine,
      void*               target
    );

    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    [return: MarshalAs( UnmanagedType.U1 )]
    private unsafe delegate bool SetDetectionSensitivityD(
      void*               engine,
      void*               target,
      int                 tagType,
      float               sensitivity
    );

  }
}
