/*
 * Forwards character-subset operations on an engine object to native functions of the engine. Each
 * public method checks its arguments and reads the native pointers of the engine and the target.
 * It then looks up the native function by interface id and function index through
 * Library.GetDelegateForInterfaceFunction, and calls it. Text reaches native code as a voString
 * that points into a pinned byte array. That array holds either the UTF-8 bytes of a .NET string,
 * sent with a null charset, or the caller's bytes together with a Charset's native pointer. A
 * false result from native code is passed to Library.GetError with the engine pointer.
 */
namespace com.gardetix.impl.text
{
	using System;
	using System.Runtime.InteropServices;

	using com.gardetix.engine;
	using com.gardetix.text;
	using com.gardetix.impl.engine;

	/// <summary>
	/// Holds no state, so every call works only from its arguments and one instance can serve any
	/// number of targets.
	/// </summary>
	public sealed class ISubsetKnowledgeInvoker
	{
		/// <summary>
		/// Interface id of the native functions; it equals VO_TEXT_I.VO_ISubsetKnowledge.
		/// </summary>
		private const int IFACE = 352;
		/// <summary>
		/// Function indexes within that interface, one per native operation; each delegate type
		/// below must match the signature of the function at its index.
		/// </summary>
		private const int DISABLE_ALL_CHARACTERS = 0;
		private const int ENABLE_ALL_CHARACTERS = 1;
		private const int DISABLE_CHARACTERS = 2;
		private const int ENABLE_CHARACTERS = 3;
		private const int DISABLE_CHARACTER = 4;
		private const int ENABLE_CHARACTER = 5;

		public ISubsetKnowledgeInvoker()
		{
		}

		/// <summary>
		/// Asks native code to disable every character of the target; there is no character
		/// argument, so only the target is checked.
		/// </summary>
		public unsafe void DisableAllCharacters(EngineObject /*in*/ target)
		{
			// The check runs before target.Engine is read, so a null target gets this message
			// rather than a failure inside the property access.
			if ((target == null)) {
				throw new NullReferenceException("invalid target: null is not allowed");
			}
			// Native pointers are read afresh on every call and never cached in this class.
			void* engine = target.Engine.NativeReference;
			void* pTarget = target.NativeReference;
			// The delegate is looked up on every call from the engine pointer, the target pointer,
			// the interface id and the function index.
			DisableAllCharactersD engine_ISubsetKnowledge_disableAllCharacters = Library.GetDelegateForInterfaceFunction<DisableAllCharactersD>(engine, pTarget, IFACE, DISABLE_ALL_CHARACTERS);
			bool retVal = engine_ISubsetKnowledge_disableAllCharacters(engine, pTarget);
			// Native code signals failure by returning false; the error is then looked up on the
			// engine, not on the target.
			if (!retVal) {
				Library.GetError(engine);
			}
		}

		/// <summary>
		/// Same steps as DisableAllCharacters, with the enable-all index.
		/// </summary>
		public unsafe void EnableAllCharacters(EngineObject /*in*/ target)
		{
			if ((target == null)) {
				throw new NullReferenceException("invalid target: null is not allowed");
			}
			void* engine = target.Engine.NativeReference;
			void* pTarget = target.NativeReference;
			EnableAllCharactersD engine_ISubsetKnowledge_enableAllCharacters = Library.GetDelegateForInterfaceFunction<EnableAllCharactersD>(engine, pTarget, IFACE, ENABLE_ALL_CHARACTERS);
			bool retVal = engine_ISubsetKnowledge_enableAllCharacters(engine, pTarget);
			if (!retVal) {
				Library.GetError(engine);
			}
		}

		/// <summary>
		/// Disables the characters of a .NET string, which are sent as UTF-8 bytes together with a
		/// null charset pointer.
		/// </summary>
		public unsafe void DisableCharacters(EngineObject /*in*/ target, string /*in*/ characters)
		{
			if ((target == null)) {
				throw new NullReferenceException("invalid target: null is not allowed");
			}
			if ((characters == null)) {
				throw new NullReferenceException("invalid characters: null is not allowed");
			}
			// This counts UTF-16 chars, so any string that passes encodes to at least one UTF-8
			// byte.
			if ((characters.Length == 0)) {
				throw new ArgumentException("invalid characters: empty string is not allowed");
			}
			void* engine = target.Engine.NativeReference;
			void* pTarget = target.NativeReference;
			DisableCharactersD engine_ISubsetKnowledge_disableCharacters = Library.GetDelegateForInterfaceFunction<DisableCharactersD>(engine, pTarget, IFACE, DISABLE_CHARACTERS);
			// Starts zeroed and is filled only inside the fixed block below.
			voString __str = new voString();
			// UTF-8 width varies: "aé" has Length 2 but encodes to 3 bytes, so byteCount becomes
			// 3.
			byte[] characters__NATIVE_ = System.Text.Encoding.UTF8.GetBytes(characters);
			// Pinning stops the array from moving while native code reads it through __str.bytes;
			// the pointer is valid only inside this block, so the native call has to stay here.
			fixed (byte* pCharacters = characters__NATIVE_) {
				__str.bytes = pCharacters;
				__str.byteCount = (UIntPtr) characters__NATIVE_.Length;
				// The string overload passes null where the byte overload passes a charset
				// pointer.
				bool retVal = engine_ISubsetKnowledge_disableCharacters(engine, pTarget, null, &__str);
				if (!retVal) {
					Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// Byte overload: the caller's bytes are sent unchanged along with the charset's native
		/// pointer, with no conversion on this side.
		/// </summary>
		public unsafe void DisableCharacters(EngineObject /*in*/ target, Charset /*in*/ charset, byte[] /*in*/ characters)
		{
			if ((target == null)) {
				throw new NullReferenceException("invalid target: null is not allowed");
			}
			if ((charset == null)) {
				throw new NullReferenceException("invalid charset: null is not allowed");
			}
			if ((characters == null)) {
				throw new NullReferenceException("invalid characters: null is not allowed");
			}
			// Here the empty check is on the byte count, although the message says string.
			if ((characters.Length == 0)) {
				throw new ArgumentException("invalid characters: empty string is not allowed");
			}
			// Target and charset are both handed to Library.CheckEngine before any native pointer
			// is read.
			Library.CheckEngine((IEngineObject) target, (IEngineObject) charset);
			void* engine = target.Engine.NativeReference;
			void* pTarget = target.NativeReference;
			// The charset's native pointer is read through a cast to EngineObject.
			void* pCharset = ((EngineObject) charset).NativeReference;
			DisableCharactersD engine_ISubsetKnowledge_disableCharacters = Library.GetDelegateForInterfaceFunction<DisableCharactersD>(engine, pTarget, IFACE, DISABLE_CHARACTERS);
			voString __str = new voString();
			fixed (byte* pCharacters = characters) {
				__str.bytes = pCharacters;
				// byteCount is the whole array length, so every byte is passed; a three-byte array
				// gives 3.
				__str.byteCount = (UIntPtr) characters.Length;
				bool retVal = engine_ISubsetKnowledge_disableCharacters(engine, pTarget, pCharset, &__str);
				if (!retVal) {
					Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// Mirror of the string DisableCharacters with the enable index; the same UTF-8 and pinning
		/// rules hold.
		/// </summary>
		public unsafe void EnableCharacters(EngineObject /*in*/ target, string /*in*/ characters)
		{
			if ((target == null)) {
				throw new NullReferenceException("invalid target: null is not allowed");
			}
			if ((characters == null)) {
				throw new NullReferenceException("invalid characters: null is not allowed");
			}
			if ((characters.Length == 0)) {
				throw new ArgumentException("invalid characters: empty string is not allowed");
			}
			void* engine = target.Engine.NativeReference;
			void* pTarget = target.NativeReference;
			EnableCharactersD engine_ISubsetKnowledge_enableCharacters = Library.GetDelegateForInterfaceFunction<EnableCharactersD>(engine, pTarget, IFACE, ENABLE_CHARACTERS);
			voString __str = new voString();
			byte[] characters__NATIVE_ = System.Text.Encoding.UTF8.GetBytes(characters);
			fixed (byte* pCharacters = characters__NATIVE_) {
				__str.bytes = pCharacters;
				__str.byteCount = (UIntPtr) characters__NATIVE_.Length;
				bool retVal = engine_ISubsetKnowledge_enableCharacters(engine, pTarget, null, &__str);
				if (!retVal) {
					Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// Mirror of the byte DisableCharacters with the enable index.
		/// </summary>
		public unsafe void EnableCharacters(EngineObject /*in*/ target, Charset /*in*/ charset, byte[] /*in*/ characters)
		{
			if ((target == null)) {
				throw new NullReferenceException("invalid target: null is not allowed");
			}
			if ((charset == null)) {
				throw new NullReferenceException("invalid charset: null is not allowed");
			}
			if ((characters == null)) {
				throw new NullReferenceException("invalid characters: null is not allowed");
			}
			if ((characters.Length == 0)) {
				throw new ArgumentException("invalid characters: empty string is not allowed");
			}
			Library.CheckEngine((IEngineObject) target, (IEngineObject) charset);
			void* engine = target.Engine.NativeReference;
			void* pTarget = target.NativeReference;
			void* pCharset = ((EngineObject) charset).NativeReference;
			EnableCharactersD engine_ISubsetKnowledge_enableCharacters = Library.GetDelegateForInterfaceFunction<EnableCharactersD>(engine, pTarget, IFACE, ENABLE_CHARACTERS);
			voString __str = new voString();
			fixed (byte* pCharacters = characters) {
				__str.bytes = pCharacters;
				__str.byteCount = (UIntPtr) characters.Length;
				bool retVal = engine_ISubsetKnowledge_enableCharacters(engine, pTarget, pCharset, &__str);
				if (!retVal) {
					Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// Single-character variant: same checks and encoding as DisableCharacters, but it calls
		/// the disable-one index. Only an empty string is rejected, so the string may hold several
		/// UTF-16 chars; a surrogate pair such as an emoji has Length 2 and becomes 4 UTF-8 bytes.
		/// </summary>
		public unsafe void DisableCharacter(EngineObject /*in*/ target, string /*in*/ character)
		{
			if ((target == null)) {
				throw new NullReferenceException("invalid target: null is not allowed");
			}
			if ((character == null)) {
				throw new NullReferenceException("invalid character: null is not allowed");
			}
			if ((character.Length == 0)) {
				throw new ArgumentException("invalid character: empty string is not allowed");
			}
			void* engine = target.Engine.NativeReference;
			void* pTarget = target.NativeReference;
			DisableCharacterD engine_ISubsetKnowledge_disableCharacter = Library.GetDelegateForInterfaceFunction<DisableCharacterD>(engine, pTarget, IFACE, DISABLE_CHARACTER);
			voString __str = new voString();
			byte[] character__NATIVE_ = System.Text.Encoding.UTF8.GetBytes(character);
			fixed (byte* pCharacter = character__NATIVE_) {
				__str.bytes = pCharacter;
				__str.byteCount = (UIntPtr) character__NATIVE_.Length;
				bool retVal = engine_ISubsetKnowledge_disableCharacter(engine, pTarget, null, &__str);
				if (!retVal) {
					Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// Byte variant for one character in the given charset; no check is made on the bytes
		/// beyond their being non-empty.
		/// </summary>
		public unsafe void DisableCharacter(EngineObject /*in*/ target, Charset /*in*/ charset, byte[] /*in*/ character)
		{
			if ((target == null)) {
				throw new NullReferenceException("invalid target: null is not allowed");
			}
			if ((charset == null)) {
				throw new NullReferenceException("invalid charset: null is not allowed");
			}
			if ((character == null)) {
				throw new NullReferenceException("invalid character: null is not allowed");
			}
			if ((character.Length == 0)) {
				throw new ArgumentException("invalid character: empty string is not allowed");
			}
			Library.CheckEngine((IEngineObject) target, (IEngineObject) charset);
			void* engine = target.Engine.NativeReference;
			void* pTarget = target.NativeReference;
			void* pCharset = ((EngineObject) charset).NativeReference;
			DisableCharacterD engine_ISubsetKnowledge_disableCharacter = Library.GetDelegateForInterfaceFunction<DisableCharacterD>(engine, pTarget, IFACE, DISABLE_CHARACTER);
			voString __str = new voString();
			fixed (byte* pCharacter = character) {
				__str.bytes = pCharacter;
				__str.byteCount = (UIntPtr) character.Length;
				bool retVal = engine_ISubsetKnowledge_disableCharacter(engine, pTarget, pCharset, &__str);
				if (!retVal) {
					Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// Enable counterpart of the string DisableCharacter.
		/// </summary>
		public unsafe void EnableCharacter(EngineObject /*in*/ target, string /*in*/ character)
		{
			if ((target == null)) {
				throw new NullReferenceException("invalid target: null is not allowed");
			}
			if ((character == null)) {
				throw new NullReferenceException("invalid character: null is not allowed");
			}
			if ((character.Length == 0)) {
				throw new ArgumentException("invalid character: empty string is not allowed");
			}
			void* engine = target.Engine.NativeReference;
			void* pTarget = target.NativeReference;
			EnableCharacterD engine_ISubsetKnowledge_enableCharacter = Library.GetDelegateForInterfaceFunction<EnableCharacterD>(engine, pTarget, IFACE, ENABLE_CHARACTER);
			voString __str = new voString();
			byte[] character__NATIVE_ = System.Text.Encoding.UTF8.GetBytes(character);
			fixed (byte* pCharacter = character__NATIVE_) {
				__str.bytes = pCharacter;
				__str.byteCount = (UIntPtr) character__NATIVE_.Length;
				bool retVal = engine_ISubsetKnowledge_enableCharacter(engine, pTarget, null, &__str);
				if (!retVal) {
					Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// Enable counterpart of the byte DisableCharacter.
		/// </summary>
		public unsafe void EnableCharacter(EngineObject /*in*/ target, Charset /*in*/ charset, byte[] /*in*/ character)
		{
			if ((target == null)) {
				throw new NullReferenceException("invalid target: null is not allowed");
			}
			if ((charset == null)) {
				throw new NullReferenceException("invalid charset: null is not allowed");
			}
			if ((character == null)) {
				throw new NullReferenceException("invalid character: null is not allowed");
			}
			if ((character.Length == 0)) {
				throw new ArgumentException("invalid character: empty string is not allowed");
			}
			Library.CheckEngine((IEngineObject) target, (IEngineObject) charset);
			void* engine = target.Engine.NativeReference;
			void* pTarget = target.NativeReference;
			void* pCharset = ((EngineObject) charset).NativeReference;
			EnableCharacterD engine_ISubsetKnowledge_enableCharacter = Library.GetDelegateForInterfaceFunction<EnableCharacterD>(engine, pTarget, IFACE, ENABLE_CHARACTER);
			voString __str = new voString();
			fixed (byte* pCharacter = character) {
				__str.bytes = pCharacter;
				__str.byteCount = (UIntPtr) character.Length;
				bool retVal = engine_ISubsetKnowledge_enableCharacter(engine, pTarget, pCharset, &__str);
				if (!retVal) {
					Library.GetError(engine);
				}
			}
		}

		/// <summary>
		/// All native signatures use the Cdecl convention and return a one-byte boolean through
		/// MarshalAs U1, so a native byte of 0 reads as false.
		/// </summary>
		[return: MarshalAs(UnmanagedType.U1)]
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate bool DisableAllCharactersD(void* /*in*/ engine, void* /*in*/ target);

		/// <summary>
		/// The four character delegates share one shape: engine, target, a charset pointer that the
		/// string overloads set to null, and a pointer to a voString.
		/// </summary>
		[return: MarshalAs(UnmanagedType.U1)]
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate bool DisableCharacterD(void* /*in*/ engine, void* /*in*/ target, void* /*in*/ charset, voString* /*in*/ str);

		[return: MarshalAs(UnmanagedType.U1)]
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate bool DisableCharactersD(void* /*in*/ engine, void* /*in*/ target, void* /*in*/ charset, voString* /*in*/ str);

		[return: MarshalAs(UnmanagedType.U1)]
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate bool EnableAllCharactersD(void* /*in*/ engine, void* /*in*/ target);

		[return: MarshalAs(UnmanagedType.U1)]
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate bool EnableCharacterD(void* /*in*/ engine, void* /*in*/ target, void* /*in*/ charset, voString* /*in*/ str);

		[return: MarshalAs(UnmanagedType.U1)]
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate bool EnableCharactersD(void* /*in*/ engine, void* /*in*/ target, void* /*in*/ charset, voString* /*in*/ str);

	}
}
