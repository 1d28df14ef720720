/*
 * Wraps two native functions of one engine interface: adding a word to the target, and fetching an
 * iterator over its words. AddWord follows the same steps as the lexical-unit calls: validate,
 * resolve the slot, pin a voString, call, and route a false result to Library.GetError. It has a
 * UTF-8 string overload that passes a null charset and a byte-array overload that passes a Charset
 * handle. GetWords receives a native object pointer, which EngineObjectFactory wraps as a
 * WordIterator.
 */
namespace com.gardetix.impl.text
{
	using com.gardetix.impl.engine;

	using System;
	using System.Runtime.InteropServices;
	using System.Text;

	public sealed class ILexiconInvoker
	{
		private const int IFACE = 351;

		/// <summary>
		/// Slot indices within IFACE; AddWord passes the literal 0 and GetWords the literal 1, so
		/// these must stay in step with those literals.
		/// </summary>
		private const int ADD_WORD = 0;

		private const int GET_WORDS = 1;

		public unsafe void AddWord(com.gardetix.engine.EngineObject target, string word)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid target: null is not allowed");
			}
			if (word == null)
			{
				throw new System.NullReferenceException("invalid word: null is not allowed");
			}
			if (word.Length == 0)
			{
				throw new System.ArgumentException("invalid word: empty string is not allowed");
			}
			void* engine = target.Engine.NativeReference;
			void* nativeReference = target.NativeReference;
			ILexiconInvoker.AddWordD addWord = Library.GetDelegateForInterfaceFunction<ILexiconInvoker.AddWordD>(engine, nativeReference, ILexiconInvoker.IFACE, 0);
			voString vostring;
			vostring = default(voString);
			Encoding uTF = UTF8Encoding.UTF8;
			// The voString count is the UTF-8 byte length, so a word such as "naïve" gives 6 bytes
			// for 5 chars.
			byte[] bytes = uTF.GetBytes(word);
			fixed (byte* ptr = bytes)
			{
				vostring.bytes = ptr;
				vostring.byteCount = (UIntPtr)((ulong)bytes.Length);
				bool flag = addWord(engine, nativeReference, null, &vostring);
				if (!flag)
				{
					Library.GetError(engine);
				}
			}
		}

		public unsafe void AddWord(com.gardetix.engine.EngineObject target, com.gardetix.engine.Charset charset, byte[] word)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid target: null is not allowed");
			}
			if (charset == null)
			{
				throw new System.NullReferenceException("invalid charset: null is not allowed");
			}
			if (word == null)
			{
				throw new System.NullReferenceException("invalid word: null is not allowed");
			}
			if (word.Length == 0)
			{
				throw new System.ArgumentException("invalid word: empty string is not allowed");
			}
			Library.CheckEngine(target, charset);
			void* engine = target.Engine.NativeReference;
			void* nativeReference = target.NativeReference;
			void* nativeReference2 = charset.NativeReference;
			ILexiconInvoker.AddWordD addWord = Library.GetDelegateForInterfaceFunction<ILexiconInvoker.AddWordD>(engine, nativeReference, ILexiconInvoker.IFACE, 0);
			voString vostring;
			vostring = default(voString);
			// word is known to be non-empty, so the pinned pointer is non-null.
			fixed (byte* ptr = word)
			{
				vostring.bytes = ptr;
				vostring.byteCount = (UIntPtr)((ulong)word.Length);
				bool flag = addWord(engine, nativeReference, nativeReference2, &vostring);
				if (!flag)
				{
					Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// A null pointer from native code is the failure signal passed to Library.GetError. A
		/// returned pointer is wrapped by EngineObjectFactory.Create together with the managed
		/// engine, and the cast throws InvalidCastException if the wrapper is not a WordIterator.
		/// </summary>
		public unsafe com.gardetix.text.WordIterator GetWords(com.gardetix.engine.EngineObject target)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid target: null is not allowed");
			}
			com.gardetix.engine.Engine engine = target.Engine;
			void* nativeReference = engine.NativeReference;
			void* nativeReference2 = target.NativeReference;
			ILexiconInvoker.GetWordsD getWords = Library.GetDelegateForInterfaceFunction<ILexiconInvoker.GetWordsD>(nativeReference, nativeReference2, ILexiconInvoker.IFACE, 1);
			void* ptr = getWords(nativeReference, nativeReference2);
			if (ptr == null)
			{
				Library.GetError(nativeReference);
			}
			return (com.gardetix.text.WordIterator)EngineObjectFactory.Create(engine, ptr);
		}

		/// <summary>
		/// AddWordD reports status as a one-byte bool, while GetWordsD returns an object pointer
		/// with no separate status flag.
		/// </summary>
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		private unsafe delegate bool AddWordD(void* engine, void* target, void* charset, voString* str);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate void* GetWordsD(void* engine, void* target);
	}
}
