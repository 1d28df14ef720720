/*
 * Wraps three native functions of one engine interface, each taking a frequency weight: defining a
 * named regular expression, defining the main regular expression, and importing a vocabulary under
 * a name. Every public method validates its arguments in managed code first, then resolves the
 * native function from the engine and target handles through
 * Library.GetDelegateForInterfaceFunction. It then packs the text into voString structs over
 * pinned byte buffers and invokes the function. String overloads encode to UTF-8 and pass a null
 * charset handle; byte-array overloads pass the caller's bytes unchanged along with the supplied
 * Charset's handle. A false return from native code leads to Library.GetError on the engine
 * handle.
 */
namespace com.gardetix.impl.text
{
	using com.gardetix.impl.engine;

	using System;
	using System.Runtime.InteropServices;
	using System.Text;

	/// <summary>
	/// Holds only constants, so instances carry no state; each call asks Library for its delegate
	/// using the target it is given.
	/// </summary>
	public sealed class ILexicalUnitInvoker
	{
		/// <summary>
		/// Interface identifier passed to every delegate lookup in this class, alongside a slot
		/// index.
		/// </summary>
		private const int IFACE = 350;

		/// <summary>
		/// Slot indices within interface IFACE: 0 for DefineRegex, 1 for DefineMainRegex, 2 for
		/// ImportVocabulary. The methods pass these values as literals, so the literals and the
		/// constants must stay in agreement.
		/// </summary>
		private const int DEFINE_REGEX = 0;

		private const int DEFINE_MAIN_REGEX = 1;

		private const int IMPORT_VOCABULARY = 2;

		/// <summary>
		/// Text overload: name and regex are UTF-8 encoded here, and the native side receives a
		/// null charset. All argument checks throw before any engine or target handle is read.
		/// </summary>
		public unsafe void DefineRegex(com.gardetix.engine.EngineObject target, string name, string regex,
			float frequency)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid target: null is not allowed");
			}
			if (name == null)
			{
				throw new System.NullReferenceException("invalid name: null is not allowed");
			}
			// Emptiness is checked on the char count; a non-empty .NET string always encodes to at
			// least one UTF-8 byte, so the voString passed below is never zero-length.
			if (name.Length == 0)
			{
				throw new System.ArgumentException("invalid name: empty string is not allowed");
			}
			if (regex == null)
			{
				throw new System.NullReferenceException("invalid regular expression: null is not allowed");
			}
			if (regex.Length == 0)
			{
				throw new System.ArgumentException("invalid regular expression: empty string is not allowed");
			}
			// NaN needs its own test because every comparison with NaN is false, so the range test
			// below would let it through.
			if (float.IsNaN(frequency))
			{
				throw new System.ArgumentException("invalid frequency: NaN is not allowed");
			}
			if (float.IsInfinity(frequency))
			{
				throw new System.ArgumentException("invalid frequency: infinitely large magnitude is not allowed");
			}
			// Bounds are inclusive: -1.0f, 0.5f and 1.0f pass, while 1.0001f and -2f are rejected.
			if (frequency < -1f || frequency > 1f)
			{
				throw new System.ArgumentException("invalid frequency: must lie in the -1.0f ... 1.0f range");
			}
			void* engine = target.Engine.NativeReference;
			void* nativeReference = target.NativeReference;
			// Resolves slot 0 of interface IFACE for this engine and target; the DefineRegexD
			// signature fixes the native argument order as engine, target, charset, name, regex,
			// frequency.
			ILexicalUnitInvoker.DefineRegexD defineRegex = Library.GetDelegateForInterfaceFunction<ILexicalUnitInvoker.DefineRegexD>(engine, nativeReference, ILexicalUnitInvoker.IFACE, 0);
			// Both structs start zeroed; their pointer fields are only filled inside the fixed
			// blocks, because the pointers are valid only while the arrays are pinned.
			voString vostring;
			vostring = default(voString);
			voString vostring2;
			vostring2 = default(voString);
			Encoding uTF = UTF8Encoding.UTF8;
			// byteCount below is the encoded length, not the char count; for example "café" is 4
			// chars but 5 UTF-8 bytes.
			byte[] bytes = uTF.GetBytes(name);
			Encoding uTF2 = UTF8Encoding.UTF8;
			byte[] bytes2 = uTF2.GetBytes(regex);
			// Pinning keeps the garbage collector from moving the arrays while native code reads
			// through the pointers, so the native call must stay inside both fixed blocks.
			fixed (byte* ptr = bytes)
			{
				fixed (byte* ptr2 = bytes2)
				{
					vostring.bytes = ptr;
					vostring.byteCount = (UIntPtr)((ulong)bytes.Length);
					vostring2.bytes = ptr2;
					vostring2.byteCount = (UIntPtr)((ulong)bytes2.Length);
					bool flag = defineRegex(engine, nativeReference, null, &vostring, &vostring2, frequency);
					// Only a false return counts as failure; on true the native function reports
					// nothing further and the method simply ends.
					if (!flag)
					{
						Library.GetError(engine);
					}
				}
			}
		}

		/// <summary>
		/// Byte overload: name and regex go to native code exactly as given, with no managed
		/// encoding or decoding, next to the charset handle. Emptiness is checked on byte length.
		/// </summary>
		public unsafe void DefineRegex(com.gardetix.engine.EngineObject target, com.gardetix.engine.Charset charset, byte[] name, byte[] regex,
			float frequency)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid target: null is not allowed");
			}
			if (charset == null)
			{
				throw new System.NullReferenceException("invalid charset: null is not allowed");
			}
			if (name == null)
			{
				throw new System.NullReferenceException("invalid name: null is not allowed");
			}
			if (name.Length == 0)
			{
				throw new System.ArgumentException("invalid name: empty string is not allowed");
			}
			if (regex == null)
			{
				throw new System.NullReferenceException("invalid regular expression: null is not allowed");
			}
			if (regex.Length == 0)
			{
				throw new System.ArgumentException("invalid regular expression: empty string is not allowed");
			}
			if (float.IsNaN(frequency))
			{
				throw new System.ArgumentException("invalid frequency: NaN is not allowed");
			}
			if (float.IsInfinity(frequency))
			{
				throw new System.ArgumentException("invalid frequency: infinitely large magnitude is not allowed");
			}
			if (frequency < -1f || frequency > 1f)
			{
				throw new System.ArgumentException("invalid frequency: must lie in the -1.0f ... 1.0f range");
			}
			// Runs after every value check and before any native handle is read, taking the target
			// and the charset together.
			Library.CheckEngine(target, charset);
			void* engine = target.Engine.NativeReference;
			void* nativeReference = target.NativeReference;
			void* nativeReference2 = charset.NativeReference;
			ILexicalUnitInvoker.DefineRegexD defineRegex = Library.GetDelegateForInterfaceFunction<ILexicalUnitInvoker.DefineRegexD>(engine, nativeReference, ILexicalUnitInvoker.IFACE, 0);
			voString vostring;
			vostring = default(voString);
			voString vostring2;
			vostring2 = default(voString);
			// name and regex are known to be non-empty here, so fixed yields non-null pointers;
			// fixed over an empty array would yield null.
			fixed (byte* ptr = name)
			{
				fixed (byte* ptr2 = regex)
				{
					vostring.bytes = ptr;
					vostring.byteCount = (UIntPtr)((ulong)name.Length);
					vostring2.bytes = ptr2;
					vostring2.byteCount = (UIntPtr)((ulong)regex.Length);
					// Same native slot as the text overload; the only difference in the call is
					// the charset handle in third position.
					bool flag = defineRegex(engine, nativeReference, nativeReference2, &vostring, &vostring2, frequency);
					if (!flag)
					{
						Library.GetError(engine);
					}
				}
			}
		}

		/// <summary>
		/// Same flow as the text DefineRegex, but with a single regex and no name, through slot 1
		/// and DefineMainRegexD.
		/// </summary>
		public unsafe void DefineMainRegex(com.gardetix.engine.EngineObject target, string regex,
			float frequency)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid target: null is not allowed");
			}
			if (regex == null)
			{
				throw new System.NullReferenceException("invalid regular expression: null is not allowed");
			}
			if (regex.Length == 0)
			{
				throw new System.ArgumentException("invalid regular expression: empty string is not allowed");
			}
			if (float.IsNaN(frequency))
			{
				throw new System.ArgumentException("invalid frequency: NaN is not allowed");
			}
			if (float.IsInfinity(frequency))
			{
				throw new System.ArgumentException("invalid frequency: infinitely large magnitude is not allowed");
			}
			if (frequency < -1f || frequency > 1f)
			{
				throw new System.ArgumentException("invalid frequency: must lie in the -1.0f ... 1.0f range");
			}
			void* engine = target.Engine.NativeReference;
			void* nativeReference = target.NativeReference;
			ILexicalUnitInvoker.DefineMainRegexD defineMainRegex = Library.GetDelegateForInterfaceFunction<ILexicalUnitInvoker.DefineMainRegexD>(engine, nativeReference, ILexicalUnitInvoker.IFACE, 1);
			voString vostring;
			vostring = default(voString);
			Encoding uTF = UTF8Encoding.UTF8;
			// As in DefineRegex, the count handed over is the UTF-8 byte length of regex, not its
			// char count.
			byte[] bytes = uTF.GetBytes(regex);
			fixed (byte* ptr = bytes)
			{
				vostring.bytes = ptr;
				vostring.byteCount = (UIntPtr)((ulong)bytes.Length);
				bool flag = defineMainRegex(engine, nativeReference, null, &vostring, frequency);
				if (!flag)
				{
					Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// Byte-array form of DefineMainRegex: validates the charset, passes it with the target to
		/// CheckEngine, and sends the raw regex bytes with the charset handle.
		/// </summary>
		public unsafe void DefineMainRegex(com.gardetix.engine.EngineObject target, com.gardetix.engine.Charset charset, byte[] regex,
			float frequency)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid target: null is not allowed");
			}
			if (charset == null)
			{
				throw new System.NullReferenceException("invalid charset: null is not allowed");
			}
			if (regex == null)
			{
				throw new System.NullReferenceException("invalid regular expression: null is not allowed");
			}
			if (regex.Length == 0)
			{
				throw new System.ArgumentException("invalid regular expression: empty string is not allowed");
			}
			if (float.IsNaN(frequency))
			{
				throw new System.ArgumentException("invalid frequency: NaN is not allowed");
			}
			if (float.IsInfinity(frequency))
			{
				throw new System.ArgumentException("invalid frequency: infinitely large magnitude is not allowed");
			}
			if (frequency < -1f || frequency > 1f)
			{
				throw new System.ArgumentException("invalid frequency: must lie in the -1.0f ... 1.0f range");
			}
			Library.CheckEngine(target, charset);
			void* engine = target.Engine.NativeReference;
			void* nativeReference = target.NativeReference;
			void* nativeReference2 = charset.NativeReference;
			ILexicalUnitInvoker.DefineMainRegexD defineMainRegex = Library.GetDelegateForInterfaceFunction<ILexicalUnitInvoker.DefineMainRegexD>(engine, nativeReference, ILexicalUnitInvoker.IFACE, 1);
			voString vostring;
			vostring = default(voString);
			fixed (byte* ptr = regex)
			{
				vostring.bytes = ptr;
				vostring.byteCount = (UIntPtr)((ulong)regex.Length);
				bool flag = defineMainRegex(engine, nativeReference, nativeReference2, &vostring, frequency);
				if (!flag)
				{
					Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// Registers a Vocabulary object under a UTF-8 name. The second payload is the vocabulary's
		/// native handle rather than text, and the vocabulary goes through CheckEngine with the
		/// target before its handle is read.
		/// </summary>
		public unsafe void ImportVocabulary(com.gardetix.engine.EngineObject target, string name, com.gardetix.text.Vocabulary vocabulary,
			float frequency)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid target: null is not allowed");
			}
			if (name == null)
			{
				throw new System.NullReferenceException("invalid regular expression: null is not allowed");
			}
			if (name.Length == 0)
			{
				throw new System.ArgumentException("invalid regular expression: empty string is not allowed");
			}
			if (vocabulary == null)
			{
				throw new System.NullReferenceException("invalid vocabulary: null is not allowed");
			}
			if (float.IsNaN(frequency))
			{
				throw new System.ArgumentException("invalid frequency: NaN is not allowed");
			}
			if (float.IsInfinity(frequency))
			{
				throw new System.ArgumentException("invalid frequency: infinitely large magnitude is not allowed");
			}
			if (frequency < -1f || frequency > 1f)
			{
				throw new System.ArgumentException("invalid frequency: must lie in the -1.0f ... 1.0f range");
			}
			Library.CheckEngine(target, vocabulary);
			void* engine = target.Engine.NativeReference;
			void* nativeReference = target.NativeReference;
			void* nativeReference2 = vocabulary.NativeReference;
			ILexicalUnitInvoker.ImportVocabularyD importVocabulary = Library.GetDelegateForInterfaceFunction<ILexicalUnitInvoker.ImportVocabularyD>(engine, nativeReference, ILexicalUnitInvoker.IFACE, 2);
			voString vostring;
			vostring = default(voString);
			Encoding uTF = UTF8Encoding.UTF8;
			byte[] bytes = uTF.GetBytes(name);
			fixed (byte* ptr = bytes)
			{
				vostring.bytes = ptr;
				vostring.byteCount = (UIntPtr)((ulong)bytes.Length);
				// Argument order follows ImportVocabularyD: engine, target, null charset, name,
				// vocabulary handle, frequency.
				bool flag = importVocabulary(engine, nativeReference, null, &vostring, nativeReference2, frequency);
				if (!flag)
				{
					Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// Byte-array form: the charset and then the vocabulary go through CheckEngine with the
		/// target, and their handles fill the third and fifth native arguments.
		/// </summary>
		public unsafe void ImportVocabulary(com.gardetix.engine.EngineObject target, com.gardetix.engine.Charset charset, byte[] name, com.gardetix.text.Vocabulary vocabulary,
			float frequency)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid target: null is not allowed");
			}
			if (charset == null)
			{
				throw new System.NullReferenceException("invalid charset: null is not allowed");
			}
			if (name == null)
			{
				throw new System.NullReferenceException("invalid regular expression: null is not allowed");
			}
			if (name.Length == 0)
			{
				throw new System.ArgumentException("invalid regular expression: empty string is not allowed");
			}
			if (vocabulary == null)
			{
				throw new System.NullReferenceException("invalid vocabulary: null is not allowed");
			}
			if (float.IsNaN(frequency))
			{
				throw new System.ArgumentException("invalid frequency: NaN is not allowed");
			}
			if (float.IsInfinity(frequency))
			{
				throw new System.ArgumentException("invalid frequency: infinitely large magnitude is not allowed");
			}
			if (frequency < -1f || frequency > 1f)
			{
				throw new System.ArgumentException("invalid frequency: must lie in the -1.0f ... 1.0f range");
			}
			Library.CheckEngine(target, charset);
			Library.CheckEngine(target, vocabulary);
			void* engine = target.Engine.NativeReference;
			void* nativeReference = target.NativeReference;
			void* nativeReference2 = charset.NativeReference;
			void* nativeReference3 = vocabulary.NativeReference;
			ILexicalUnitInvoker.ImportVocabularyD importVocabulary = Library.GetDelegateForInterfaceFunction<ILexicalUnitInvoker.ImportVocabularyD>(engine, nativeReference, ILexicalUnitInvoker.IFACE, 2);
			voString vostring;
			vostring = default(voString);
			fixed (byte* ptr = name)
			{
				vostring.bytes = ptr;
				vostring.byteCount = (UIntPtr)((ulong)name.Length);
				bool flag = importVocabulary(engine, nativeReference, nativeReference2, &vostring, nativeReference3, frequency);
				if (!flag)
				{
					Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// Cdecl delegates matching the native signatures. MarshalAs U1 reads the bool return as a
		/// single byte, where default bool marshaling would read a 4-byte value.
		/// </summary>
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		private unsafe delegate bool DefineMainRegexD(void* engine, void* target, void* charset, voString* regex,
			float frequency);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		private unsafe delegate bool DefineRegexD(void* engine, void* target, void* charset, voString* name,
			voString* regex, float frequency);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		private unsafe delegate bool ImportVocabularyD(void* engine, void* target, void* charset, voString* name,
			void* vocabulary, float frequency);
	}
}
