/*
 * Renders any EngineObject as text through a native string print formatter. The formatter is
 * created with a null charset and the platform's line-ending style. Each ToString call runs Clear,
 * PrintObject and the formatter's ToString, in that order, on this one native object.
 */
using com.gardetix.engine;
using com.gardetix.impl.engine;

namespace com.gardetix.impl.io {
public class ToStringHelper : EngineObject {
  
  public static unsafe ToStringHelper Create( Engine engine ) {
    void *parent = engine.NativeReference;
    voStringPrintFormatterInitializer initializer = new voStringPrintFormatterInitializer();
    initializer.charset = null;
    // Windows line ends are chosen when Environment.NewLine is "\r\n", and Unix line ends
    // otherwise.
    initializer.eolType = (int)( System.Environment.NewLine == "\r\n" ? voEolType.WINDOWS : voEolType.UNIX );
    void *reference = Library.CreateObject( parent, 206, &initializer, (uint)sizeof( voStringPrintFormatterInitializer ) );
    // A null reference means the native creation failed, and the engine's error is fetched before
    // wrapping.
    if ( reference == null ) {
      Library.GetError( parent );
    }
    return new ToStringHelper( engine, reference );
  }

  private static IPrintFormatterInvoker      iPrintFormatterInvoker      = new IPrintFormatterInvoker();
  private static IStringPrintFormatterInvoker iStringPrintFormatterInvoker = new IStringPrintFormatterInvoker();

  public string ToString( EngineObject o ) {
    iStringPrintFormatterInvoker.Clear( this );
    iPrintFormatterInvoker.PrintObject( this, o );
    return iStringPrintFormatterInvoker.ToString ( this );
  }

  internal unsafe ToStringHelper( Engine engine, void *reference ) : base( engine, reference ) {
  }
  
}

}
