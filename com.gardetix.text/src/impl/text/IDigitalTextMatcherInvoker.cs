/*
 * Asks a native matcher object whether a given string matches. The text comes either as a .NET
 * string encoded to UTF-8 or as raw bytes in a charset the caller picks. Both overloads reject
 * null and empty input, pin the bytes and describe them in a voString. They read the native int
 * result as -1 for failure, 1 for a match, and anything else as no match.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

using com.gardetix.engine;
using com.gardetix.impl.engine;

namespace com.gardetix.impl.text
{

  public sealed class IDigitalTextMatcherInvoker
  {

    private const int IFACE = 358;

    private const int MATCHES = 0;

    public IDigitalTextMatcherInvoker()
    {
    }

    public unsafe bool Matches( EngineObject target, string str )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid target: null is not allowed" );
      }
      if ( str == null )
      {
        throw new System.NullReferenceException( "invalid string: null is not allowed" );
      }
      if ( str.Length == 0 )
      {
        throw new System.ArgumentException( "invalid string: empty string is not allowed" );
      }
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      MatchesD invoke = Library.GetDelegateForInterfaceFunction<MatchesD>( engine, @object, IFACE, MATCHES );
      voString __in_str;
      __in_str = default(voString);
      // byteCount is the UTF-8 byte length, not the character count: "é" has Length 1 but encodes
      // to 2 bytes, so byteCount is 2.
      byte[]       __buf_import_str   = System.Text.Encoding.UTF8.GetBytes( str );
      // Pinning keeps the encoded bytes at a fixed address for the whole native call.
      fixed ( byte* __pbuf_import_str = __buf_import_str )
      {
        __in_str.bytes = __pbuf_import_str;
        __in_str.byteCount = ( nuint )__buf_import_str.Length;
        int __ret = invoke( engine, @object, null, &__in_str );
        if ( __ret == -1 )
        {
          Library.GetError( engine );
        }
        return __ret == 1;
      }
    }

    public unsafe bool Matches( EngineObject target, Charset charset, byte[] str )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid target: null is not allowed" );
      }
      if ( charset == null )
      {
        throw new System.NullReferenceException( "invalid charset: null is not allowed" );
      }
      if ( str == null )
      {
        throw new System.NullReferenceException( "invalid string: null is not allowed" );
      }
      if ( str.Length == 0 )
      {
        throw new System.ArgumentException( "invalid string: empty string is not allowed" );
      }
      // The target and charset are checked together before the charset's native reference is
      // passed along; the byte array is pinned as given, without re-encoding.
      Library.CheckEngine( target, charset );
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      void* native_charset = charset.NativeReference;
      MatchesD invoke = Library.GetDelegateForInterfaceFunction<MatchesD>( engine, @object, IFACE, MATCHES );
      voString __in_str;
      __in_str = default(voString);
      fixed ( byte* __pbuf_import_str = str )
      {
        __in_str.bytes = __pbuf_import_str;
        __in_str.byteCount = ( nuint )str.Length;
        int __ret = invoke( engine, @object, native_charset, &__in_str );
        if ( __ret == -1 )
        {
          Library.GetError( engine );
        }
        return __ret == 1;
      }
    }

    /// <summary>
    /// The string overload passes a null charset pointer.
    /// </summary>
    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    private unsafe delegate int MatchesD(
      void*               engine,
      void*               target,
      void*               charset,
      voString*           str
    );

  }
}
