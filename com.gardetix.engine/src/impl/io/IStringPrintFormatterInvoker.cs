/*
 * Calls the two functions of a native string print formatter interface on any EngineObject. Each
 * method looks up a function pointer by interface id and slot through Library, then calls it with
 * the native engine and object references. Clear hands a false result to Library.GetError.
 * ToString copies the zero-terminated UTF-8 buffer it gets back into a .NET string.
 */
using System;
using System.Runtime.InteropServices;
using com.gardetix.engine;
using com.gardetix.impl.engine;

namespace com.gardetix.impl.io {

public class IStringPrintFormatterInvoker {

  //{ IStringPrintFormatter interface
  private const int IFACE = 216;

  private const int CLEAR      =  0;
  private const int TO_STRING  =  1;
  //}

  //{ IStringPrintFormatter interface: Function pointer delegate types
  [return: MarshalAs( UnmanagedType.U1 )]
  [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
  private unsafe delegate bool ClearD( void *engine, void *target );

  [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
  private unsafe delegate byte *ToStringD( void *engine, void *target );
  //}

  public unsafe void Clear( EngineObject target ) {
    if ( target == null ) {
      throw new NullReferenceException( "invalid target: null is not allowed" );
    }
    void *engine    = target.Engine.NativeReference;
    void *reference = target.NativeReference;
    ClearD f = Library.GetDelegateForInterfaceFunction<ClearD>( engine, reference, IFACE, CLEAR );
    bool   b = f( engine, reference );
    if ( !b ) {
      Library.GetError( engine );
    }
  }

  public unsafe string ToString( EngineObject target ) {
    if ( target == null ) {
      throw new NullReferenceException( "invalid target: null is not allowed" );
    }
    void *engine    = target.Engine.NativeReference;
    void *reference = target.NativeReference;
    ToStringD f = Library.GetDelegateForInterfaceFunction<ToStringD>( engine, reference, IFACE, TO_STRING );
    byte *b     = f( engine, reference );
    // A null pointer comes back as a null string, not an empty one.
    if ( b == null ) {
      return null;
    }
    // Counts the bytes up to the terminating zero, so "ab" followed by NUL gives n = 2. The bytes
    // are then copied before decoding, and the native buffer is not kept.
    int n = 0;
    while ( b[n] != 0 ) {
      ++n;
    }
    byte[] bytes = new byte[n];
    for ( int i = 0; i < n; ++i ) {
      bytes[i] = b[i];
    }
    return System.Text.Encoding.UTF8.GetString( bytes, 0, n );
  }
}

}
