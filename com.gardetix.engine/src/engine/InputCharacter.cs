/*
 * Wraps a native input character built from alternates, each a candidate with a probability.
 * Alternates come either as .NET strings or as raw bytes paired with a Charset. Clear is forwarded
 * to the native object like the other calls. FloatStructuredInput.AddCharacter takes this type.
 */
using com.gardetix.impl.engine;

namespace com.gardetix.engine {

public sealed class InputCharacter : EngineObject {
  
  //{ IInputCharacter invoker
  private static readonly IInputCharacterInvoker iInputCharacterInvoker = new IInputCharacterInvoker();
  //}
  
  public static unsafe InputCharacter Create( Engine engine ) {
    if ( engine == null ) {
      throw new System.NullReferenceException( "invalid parent engine: null is not allowed" );
    }
    return new InputCharacter( engine, Library.CreateObject( engine.NativeReference, 111 ) );
  }

  public void Clear() {
    iInputCharacterInvoker.Clear( this );
  }

  public void AddAlternate( string alternate, float probability ) {
    iInputCharacterInvoker.AddAlternate( this, alternate, probability );
  }
  
  /// <summary>
  /// The bytes travel with the Charset that describes their encoding, so this wrapper does no
  /// conversion.
  /// </summary>
  public void AddAlternate( Charset charset, byte[] alternate, float probability ) {
    iInputCharacterInvoker.AddAlternate( this, charset, alternate, probability );
  }

  public new InputCharacter Acquire() {
    return (InputCharacter)base.Acquire();
  }

  internal unsafe InputCharacter( Engine engine, void *reference ) : base( engine, reference ) {
  }
}

}
