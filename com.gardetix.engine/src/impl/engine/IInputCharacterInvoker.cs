/*
 * Feeds candidate characters into a native input object. Clear resets it, and AddAlternate adds
 * one candidate string with a probability. The string overload encodes to UTF-8 and sends no
 * charset. The byte overload sends the caller's bytes under an explicit charset after checking it
 * belongs to the same engine. Both overloads apply the same validation before any native call.
 */
using System;
using System.Runtime.InteropServices;
using com.gardetix.engine;

namespace com.gardetix.impl.engine
{
	public sealed class IInputCharacterInvoker
	{
		public IInputCharacterInvoker() { }

		public void Clear(EngineObject target)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			unsafe
			{
				void* engine        =  target.Engine.NativeReference;
				void* target_        =  target.NativeReference;
				IInputCharacterInvoker.ClearD d =
					Library.GetDelegateForInterfaceFunction<IInputCharacterInvoker.ClearD>(engine, target_, IFACE, CLEAR);
				if (!d(engine, target_))
					Library.GetError(engine);
			}
		}

		/// <summary>
		/// Empty strings are rejected before anything is encoded or sent.
		/// </summary>
		public void AddAlternate(EngineObject target, string alternate, float probability)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			if (alternate == null)
				throw new NullReferenceException("invalid word: null is not allowed");
			if (alternate.Length == 0)
				throw new ArgumentException("invalid word: empty string is not allowed");
			// The checks run in order: NaN, then infinity, then the range. 0.5 passes, while 1.2
			// or -0.1 fail the range test. Both ends, 0 and 1, are accepted.
			if (float.IsNaN(probability))
				throw new ArgumentException("invalid probability: NaN is not allowed");
			if (float.IsInfinity(probability))
				throw new ArgumentException("invalid probability: infinitely large magnitude is not allowed");
			if (probability < 0.0f || probability > 1.0f)
				throw new ArgumentException("invalid probability: must lie in the -1.0f ... 1.0f range");
			unsafe
			{
				void* engine        =  target.Engine.NativeReference;
				void* target_        =  target.NativeReference;
				IInputCharacterInvoker.AddAlternateD d =
					Library.GetDelegateForInterfaceFunction<IInputCharacterInvoker.AddAlternateD>(engine, target_, IFACE, ADD_ALTERNATE);

				voString str = new voString();
				// Text is always sent as UTF-8 here, which is why the charset argument below is
				// null.
				byte[] alternate_ = System.Text.Encoding.UTF8.GetBytes(alternate);
				fixed (byte* bb = alternate_)
				{
					str.bytes = bb;
					str.byteCount = (UIntPtr)alternate_.Length;

					if (!d(engine, target_, null, &str, probability))
						Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// The bytes are passed as is, interpreted under the given charset.
		/// </summary>
		public void AddAlternate(EngineObject target, Charset charset, byte[] alternate, float probability)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			if (charset == null)
				throw new NullReferenceException("invalid charset: null is not allowed");
			if (alternate == null)
				throw new NullReferenceException("invalid word: null is not allowed");
			if (alternate.Length == 0)
				throw new ArgumentException("invalid word: empty string is not allowed");
			if (float.IsNaN(probability))
				throw new ArgumentException("invalid probability: NaN is not allowed");
			if (float.IsInfinity(probability))
				throw new ArgumentException("invalid probability: infinitely large magnitude is not allowed");
			if (probability < 0.0f || probability > 1.0f)
				throw new ArgumentException("invalid probability: must lie in the -1.0f ... 1.0f range");
			// CheckEngine runs after the argument checks and before any native reference is read.
			Library.CheckEngine(target, charset);
			unsafe
			{
				void* engine        =  target.Engine.NativeReference;
				void* target_        =  target.NativeReference;
				void* charset_       =  charset.NativeReference;
				IInputCharacterInvoker.AddAlternateD d =
					Library.GetDelegateForInterfaceFunction<IInputCharacterInvoker.AddAlternateD>(engine, target_, IFACE, ADD_ALTERNATE);

				voString str = new voString();
				// Pinning keeps the byte array fixed in memory for the duration of the native
				// call.
				fixed (byte* bb = alternate)
				{
					str.bytes = bb;
					str.byteCount = (UIntPtr)alternate.Length;

					if (!d(engine, target_, charset_, &str, probability))
						Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// A null charset tells the native side nothing about the encoding. The string overload
		/// relies on this when it sends UTF-8.
		/// </summary>
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		internal unsafe delegate bool AddAlternateD(void* engine, void* target, void* charset, voString* str, float probability);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		internal unsafe delegate bool ClearD(void* engine, void* target);

		private const int IFACE = 166;
		private const int CLEAR = 0;
		private const int ADD_ALTERNATE = 1;
	}
}
