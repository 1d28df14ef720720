/*
 * Bridges managed callers to two native functions of one engine interface: reading how many
 * symbols a native object holds, and fetching one symbol by index. Each call looks up a native
 * function pointer from the engine and object references plus an interface number and slot,
 * invokes it, and passes any failure to Library.GetError. Symbol text is read in two passes: the
 * first learns its byte size, the second fills a pinned managed buffer.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

using com.gardetix.engine;
using com.gardetix.impl.engine;

namespace com.gardetix.impl.text
{

  public sealed class IAlphabetInvoker
  {

    /// <summary>
    /// Interface number handed to Library.GetDelegateForInterfaceFunction; the GET_ constants below
    /// choose the function slot within it.
    /// </summary>
    private const int IFACE = 400;

    private const int GET_SYMBOL_COUNT = 0;
    private const int GET_SYMBOL_AT    = 1;

    public IAlphabetInvoker()
    {
    }

    public unsafe uint GetSymbolCount( EngineObject target )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid target: null is not allowed" );
      }
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      GetSymbolCountD invoke = Library.GetDelegateForInterfaceFunction<GetSymbolCountD>( engine, @object, IFACE, GET_SYMBOL_COUNT );
      int __ret = invoke( engine, @object );
      // The native side signals failure with -1; any other value is cast to uint and returned.
      if ( __ret == -1 )
      {
        Library.GetError( engine );
      }
      return ( uint )__ret;
    }

    public unsafe string GetSymbolAt( EngineObject target, uint index )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid target: null is not allowed" );
      }
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      GetSymbolAtD invoke = Library.GetDelegateForInterfaceFunction<GetSymbolAtD>( engine, @object, IFACE, GET_SYMBOL_AT );
      voString __out_str;
      __out_str = default(voString);
      // First pass: the zeroed voString carries no buffer, and the native call fills in byteCount;
      // this overload passes a null charset.
      bool __ret = invoke( engine, @object, index, null, &__out_str );
      if ( !__ret )
      {
        Library.GetError( engine );
      }
      byte[] __buf_str = new byte[( uint )__out_str.byteCount];
      // The array is pinned so its address stays valid while the native function writes through
      // __out_str.bytes; for a reported byteCount of 3, a 3-byte array receives the symbol and is
      // then decoded as UTF-8.
      fixed ( byte* __pbuf_str = __buf_str )
      {
        __out_str.bytes = __pbuf_str;
        __ret = invoke( engine, @object, index, null, &__out_str );
        if ( !__ret )
        {
          Library.GetError( engine );
        }
        return System.Text.Encoding.UTF8.GetString( __buf_str, 0, __buf_str.Length );
      }
    }

    public unsafe byte[] GetSymbolAt( EngineObject target, uint index, Charset charset )
    {
      if ( target == null )
      {
        throw new System.NullReferenceException( "invalid target: null is not allowed" );
      }
      if ( charset == null )
      {
        throw new System.NullReferenceException( "invalid charset: null is not allowed" );
      }
      Library.CheckEngine( target, charset );
      void* engine = target.Engine.NativeReference;
      void* @object = target.NativeReference;
      void* native_charset = charset.NativeReference;
      GetSymbolAtD invoke = Library.GetDelegateForInterfaceFunction<GetSymbolAtD>( engine, @object, IFACE, GET_SYMBOL_AT );
      voString __out_str;
      __out_str = default(voString);
      bool __ret = invoke( engine, @object, index, native_charset, &__out_str );
      if ( !__ret )
      {
        Library.GetError( engine );
      }
      // Same two-pass read as the string overload, but the bytes stay in the requested charset and
      // are returned undecoded.
      byte[] __buf_str = new byte[( uint )__out_str.byteCount];
      fixed ( byte* __pbuf_str = __buf_str )
      {
        __out_str.bytes = __pbuf_str;
        __ret = invoke( engine, @object, index, native_charset, &__out_str );
        if ( !__ret )
        {
          Library.GetError( engine );
        }
        return __buf_str;
      }
    }

    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    [return: MarshalAs( UnmanagedType.U1 )]
    private unsafe delegate bool GetSymbolAtD(
      void*               engine,
      void*               target,
      uint                index,
      void*               charset,
      voString*           str
    );

    [UnmanagedFunctionPointer( CallingConvention.Cdecl )]
    private unsafe delegate int GetSymbolCountD(
      void*               engine,
      void*               target
    );

  }
}
