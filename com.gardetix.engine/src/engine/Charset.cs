/*
 * Wraps a native charset object. Create checks the engine and name, hands the name to the native
 * library as a zero-terminated UTF-8 buffer, and wraps the reference it gets back. The
 * default-character and Convert methods forward to one shared static invoker, with this object as
 * the target.
 */
using System.Text;
using com.gardetix.impl.engine;

namespace com.gardetix.engine {

public sealed class Charset : EngineObject {

  //{ ICharset invoker
  private static readonly ICharsetInvoker iCharsetInvoker = new ICharsetInvoker();
  //}

  public static unsafe Charset Create( Engine engine, string name ) {
    // A null engine, a null name and an empty name are all rejected before any native call, each
    // with NullReferenceException.
    if ( engine == null ) {
      throw new System.NullReferenceException( "invalid parent engine: null is not allowed" );
    }
    if ( name == null ) {
      throw new System.NullReferenceException( "invalid name: null is not allowed" );
    }
    if ( name.Length == 0 ) {
      throw new System.NullReferenceException( "invalid name: empty string is not allowed" );
    }
    // The appended NUL turns the UTF-8 bytes into a C string; "UTF-8", for example, becomes six
    // bytes.
    byte[] bytes = Encoding.UTF8.GetBytes( name + "\0" );
    // The byte array stays pinned only inside this block, so the native call must be done with the
    // pointer before the block ends.
    fixed ( byte *nameBytes = bytes ) {
      return new Charset( engine, Library.CreateObject( engine.NativeReference, 101, nameBytes, (uint)sizeof( byte* ) ) );
    }
  }
  
  public int GetDefaultCharacter() {
    return iCharsetInvoker.GetDefaultCharacter( this );
  }

  public void SetDefaultCharacter( char defaultCharacter ) {
    // The char is widened to an int in 0..65535, and that value goes through the code-point
    // overload.
    SetDefaultCharacter( defaultCharacter & 0xffff );
  }
  
  public void SetDefaultCharacter( int codePoint ) {
    iCharsetInvoker.SetDefaultCharacter( this, codePoint );
  }

  public byte[] Convert( Charset charset, byte[] str ) {
    return iCharsetInvoker.Convert( this, charset, str );
  }

  public new Charset Acquire() {
    return (Charset)base.Acquire();
  }
  
  internal unsafe Charset( Engine engine, void *reference ) : base( engine, reference ) {
  }
}

}
