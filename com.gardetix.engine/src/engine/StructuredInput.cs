/*
 * Abstract base for structured inputs. On top of Input it adds input-unit bracketing and text
 * strings, forwarding each call to a shared static invoker with this object as the target.
 * StartInputUnit and EndInputUnit each take the InputUnit. AddString accepts either a .NET string
 * or bytes together with the Charset that encodes them.
 */
using com.gardetix.impl.engine;

namespace com.gardetix.engine {
public abstract class StructuredInput : Input, IStructuredInput {
  
  //{ IStructuredInput invoker
  private static readonly IStructuredInputInvoker iStructuredInputInvoker = new IStructuredInputInvoker();
  //}

  public void StartInputUnit( InputUnit unit ) {
    iStructuredInputInvoker.StartInputUnit( this, unit );
  }

  public void EndInputUnit( InputUnit unit ) {
    iStructuredInputInvoker.EndInputUnit( this, unit );
  }

  public void AddString( string text ) {
    iStructuredInputInvoker.AddString( this, text );
  }

  public void AddString( Charset charset, byte[] text ) {
    iStructuredInputInvoker.AddString( this, charset, text );
  }

  public new StructuredInput Acquire() {
    return (StructuredInput)base.Acquire();
  }

  internal unsafe StructuredInput( Engine engine, void *reference ) : base( engine, reference ) {
  }

}

}
