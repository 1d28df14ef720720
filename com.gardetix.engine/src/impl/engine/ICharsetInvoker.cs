/*
 * Wraps three native charset functions of an engine object: reading its default character, setting
 * it, and converting bytes into the object's own encoding. Each method resolves the native
 * function by interface and function index through Library.GetDelegateForInterfaceFunction. It
 * then calls that function with the engine and target references and passes any failure to
 * Library.GetError.
 */
using System;
using System.Runtime.InteropServices;
using com.gardetix.engine;

namespace com.gardetix.impl.engine
{
	public sealed class ICharsetInvoker
	{
		public ICharsetInvoker() { }

		public int GetDefaultCharacter(EngineObject target)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			unsafe
			{
				void*    engine       =  target.Engine.NativeReference;
				void*    target_      =  target.NativeReference;
				ICharsetInvoker.GetDefaultCharacterD d =
					Library.GetDelegateForInterfaceFunction<ICharsetInvoker.GetDefaultCharacterD>(engine, target_, IFACE, GET_DEFAULT_CHARACTER);
				int result = d(engine, target_);
				// -1 is the failure marker for this call, so that value alone triggers the error
				// lookup.
				if (result == -1)
					Library.GetError(engine);
				return result;
			}
		}

		public void SetDefaultCharacter(EngineObject target, int codePoint)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			unsafe
			{
				void*    engine       =  target.Engine.NativeReference;
				void*    target_      =  target.NativeReference;
				ICharsetInvoker.SetDefaultCharacterD d =
					Library.GetDelegateForInterfaceFunction<ICharsetInvoker.SetDefaultCharacterD>(engine, target_, IFACE, SET_DEFAULT_CHARACTER);
				if (!d(engine, target_, codePoint))
					Library.GetError(engine);
			}
		}

		public byte[] Convert(EngineObject target, Charset charset, byte[] str)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			if (charset == null)
				throw new NullReferenceException("invalid charset: null is not allowed");
			if (str == null)
				throw new NullReferenceException("invalid string: null is not allowed");
			// Both objects go to CheckEngine before any native reference is taken from them.
			Library.CheckEngine(target, charset);
			unsafe
			{
				void*            engine      =  target.Engine.NativeReference;
				void*            target_      =  target.NativeReference;
				void*            charset_     =  charset.NativeReference;
				ICharsetInvoker.ConvertD  d =
					Library.GetDelegateForInterfaceFunction<ICharsetInvoker.ConvertD>(engine, target_, IFACE, CONVERT);
				
				// Pinning keeps the input bytes at a fixed address while both native calls below
				// read them.
				fixed (byte* bb = str)
				{
					// Conversion takes two passes. The first call gets dst with no buffer, and
					// only the byte count it reports is used.
					voString src = new voString();
					src.bytes = bb;
					src.byteCount = (UIntPtr)str.Length;
					voString dst = new voString();
					if (!d(engine, charset_, &src, target_, &dst))
						Library.GetError(engine);
					// The array is sized from the reported count. If the first pass reports 12, a
					// 12-byte array is pinned and the second call fills it.
					byte[] array = new byte[(uint) dst.byteCount];
					fixed (byte*           b  =  array)
					{
						unsafe
						{
							dst.bytes = b;
							if (!d(engine, charset_, &src, target_, &dst))
								Library.GetError(engine);
							return array;
						}
					}
				}
			}
		}

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		unsafe delegate int GetDefaultCharacterD(void* engine, void* target);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		unsafe delegate bool SetDefaultCharacterD(void* engine, void* target, int defaultCharacter);

		/// <summary>
		/// The argument order is: input charset, input string, then the target as output charset,
		/// then the output buffer.
		/// </summary>
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		unsafe delegate bool ConvertD(void* engine, void* inCharset, voString* inString, void* outCharset, void* outString);

		private const int IFACE = 151;
		private const int GET_DEFAULT_CHARACTER = 0;
		private const int SET_DEFAULT_CHARACTER = 1;
		private const int CONVERT = 2;
	}
}
