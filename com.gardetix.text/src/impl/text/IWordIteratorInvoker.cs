/*
 * Reads the word at a native word iterator's position, either as a .NET string decoded from UTF-8
 * or as raw bytes in a given charset. Both overloads call the same native function twice. The
 * first call, with an empty voString, learns the byte count; the second passes a pinned buffer of
 * that size to receive the bytes.
 */
namespace com.gardetix.impl.text
{
	using System;
	using System.Runtime.InteropServices;

	using com.gardetix.engine;
	using com.gardetix.text;
	using com.gardetix.impl.engine;

	public sealed class IWordIteratorInvoker : IIteratorInvoker
	{
		/// <summary>
		/// Equals VO_TEXT_I.VO_IWordIterator.
		/// </summary>
		private const int IFACE = 353;
		private const int GET = 2;

		public IWordIteratorInvoker()
		{
		}

		public unsafe string Get(EngineObject /*in*/ target)
		{
			if ((target == null)) {
				throw new NullReferenceException("invalid target: null is not allowed");
			}
			void* engine = target.Engine.NativeReference;
			void* pTarget = target.NativeReference;
			GetD engine_IWordIterator_get = Library.GetDelegateForInterfaceFunction<GetD>(engine, pTarget, IFACE, GET);
			// Zero-initialized, so bytes is null on the first call and only byteCount comes back.
			voString __str = new voString();
			bool retVal = engine_IWordIterator_get(engine, pTarget, null, &__str);
			if (!retVal) {
				Library.GetError(engine);
			}
			// byteCount sizes the buffer, so a 5-byte word gets a 5-byte array for the second call
			// to fill; the count passes through uint.
			byte[] _str__NATIVE_ = new byte[(uint) (__str.byteCount)];
			fixed (byte* pStr = _str__NATIVE_) {
				__str.bytes = pStr;
				retVal = engine_IWordIterator_get(engine, pTarget, null, &__str);
				if (!retVal) {
					Library.GetError(engine);
				}
				// The whole buffer is decoded, so no terminator byte is expected in it.
				return System.Text.Encoding.UTF8.GetString(_str__NATIVE_, 0, _str__NATIVE_.Length);
			}
		}

		/// <summary>
		/// Returns the bytes as native code wrote them in the given charset, with no decoding.
		/// </summary>
		public unsafe byte[] Get(EngineObject /*in*/ target, Charset /*in*/ charset)
		{
			if ((target == null)) {
				throw new NullReferenceException("invalid target: null is not allowed");
			}
			if ((charset == null)) {
				throw new NullReferenceException("invalid charset: null is not allowed");
			}
			Library.CheckEngine((IEngineObject) target, (IEngineObject) charset);
			void* engine = target.Engine.NativeReference;
			void* pTarget = target.NativeReference;
			void* pCharset = ((EngineObject) charset).NativeReference;
			GetD engine_IWordIterator_get = Library.GetDelegateForInterfaceFunction<GetD>(engine, pTarget, IFACE, GET);
			voString __str = new voString();
			bool retVal = engine_IWordIterator_get(engine, pTarget, pCharset, &__str);
			if (!retVal) {
				Library.GetError(engine);
			}
			byte[] _str__NATIVE_ = new byte[(uint) (__str.byteCount)];
			fixed (byte* pStr = _str__NATIVE_) {
				__str.bytes = pStr;
				retVal = engine_IWordIterator_get(engine, pTarget, pCharset, &__str);
				if (!retVal) {
					Library.GetError(engine);
				}
				return _str__NATIVE_;
			}
		}

		[return: MarshalAs(UnmanagedType.U1)]
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate bool GetD(void* /*in*/ engine, void* /*in*/ target, void* /*in*/ charset, voString* /*out*/ str);

	}
}
