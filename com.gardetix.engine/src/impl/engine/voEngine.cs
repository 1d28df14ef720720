using System;
using System.Runtime.InteropServices;

namespace com.gardetix.impl.engine
{

	/// <summary>
	/// The sequential layout matches the native string record: a byte pointer followed by a
	/// native-sized length. The bytes need not end in a terminator, so byteCount is the only bound
	/// on reading them.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public unsafe struct voString {
		public byte* bytes;
		/// <summary>
		/// byteCount is a byte count, not a character count, and nuint follows the process pointer
		/// size.
		/// </summary>
		public nuint byteCount;
	}

	/// <summary>
	/// These values are 262144 (0x40000) plus 0, 1 and 2. Keep new property ids in that block so
	/// they stay apart from the type-property enums, which start at 0.
	/// </summary>
	public enum VO_ENGINEOBJECT_PROP { 

		/// <summary>A property shortcut for the number of user references to the object.</summary> 
		VO_USER_REFERENCE_COUNT = 262144, 

		/// <summary>A property shortcut for the number of attach references to the object.</summary> 
		VO_ATTACH_REFERENCE_COUNT = 262145, 

		/// <summary>A property shortcut for the current memory used by the object (byte count).</summary> 
		VO_MEMORY_USAGE = 262146 
	}

	/// <summary>
	/// There are no explicit values here, so VO_USER_OBJ_LIMIT is 0 and VO_USER_OBJ_COUNT is 1.
	/// Reordering the members changes the numbers passed to the engine.
	/// </summary>
	public enum VO_ENGINEOBJECT_TPROP 
	{ 
		/// <summary>
		/// Sets the upper limit of user object count for instances of the type.
		/// </summary>
		VO_USER_OBJ_LIMIT, 

		/// <summary>
		/// Gets the current count of user objects currently attached to the engine for instances of the type.
		/// </summary>
		VO_USER_OBJ_COUNT 
	}

	/// <summary>
	/// Interface ids 155 to 158, 161 and 162 are left out on purpose. Filling that gap with a new
	/// member would collide with ids the engine may assign.
	/// </summary>
	public enum VO_ENGINE_I { 

		/// <summary> A type implementing the Iterator interface. </summary> 
		VO_IIterator = 150, 

		/// <summary> A type implementing the Charset interface. </summary> 
		VO_ICharset = 151, 

		/// <summary> A type implementing the IAttachTarget interface (no op). </summary> 
		VO_IAttachTarget = 152, 

		/// <summary> A type implementing the ICompilable interface. </summary> 
		VO_ICompilable = 153, 

		/// <summary> A type implementing the IInput interface. </summary> 
		VO_IInput = 154, 

		/// <summary> A type implementing the IStructuredInput interface. </summary> 
		VO_IStructuredInput = 159, 

		/// <summary> A type implementing the IFloatStructuredInput interface. </summary> 
		VO_IFloatStructuredInput = 160, 

		/// <summary> A type implementing the IInputConsumer interface. </summary> 
		VO_IInputConsumer = 163, 

		/// <summary> A type implementing the IRunnable interface. </summary> 
		VO_IRunnable = 164, 

		/// <summary> A type implementing the IInkTransmitter interface. </summary> 
		VO_IInkTransmitter = 165, 

		/// <summary> A type implementing the IInputCharacter interface. </summary> 
		VO_IInputCharacter = 166, 
		
		/// <summary> A type implementing the IHistoryManager interface. </summary> 
		VO_IHistoryManager = 167, 
		
		/// <summary> A type implementing the IVersionable interface. </summary> 
		VO_IVersionable = 168, 
		
		/// <summary> The IUserObject interface. </summary> 
		VO_IUserObject = 169, 
	}
	/// <summary>
	/// VO_Input has no explicit value, so it takes 102 after VO_Charset. VO_FloatStructuredInput
	/// takes 108 after VO_StructuredInput. Inserting a member before either one shifts its number.
	/// </summary>
	public enum VO_ENGINE_T { 

		/// <summary> The Engine type. </summary> 
		VO_Engine = 0, 

		/// <summary> The EngineObject type. </summary> 
		VO_EngineObject = 4, 

		/// <summary> The Iterator type. </summary> 
		VO_Iterator = 8, 

		/// <summary> The Charset type. </summary> 
		VO_Charset = 101, 

		/// <summary> The Input type. </summary> 
		VO_Input, 

		/// <summary> The Structured Input type. </summary> 
		VO_StructuredInput = 107, 

		/// <summary> The Float Structured Input type. </summary> 
		VO_FloatStructuredInput, 

		/// <summary> The Input Character Concept type. </summary> 
		VO_InputCharacter = 111, 

		/// <summary> The History Manager type. </summary> 
		VO_HistoryManager = 112, 

		/// <summary> The User Object type. </summary> 
		VO_UserObject = 113 
	}

	public enum VO_ENGINE_TPROP { 

		/// <summary>
		/// Sets the upper limit of engine instance count for this type.
		/// </summary>
		VO_ENGINE_LIMIT, 

		/// <summary>
		/// Gets the current count of live engine instances for this type.
		/// </summary>
		VO_ENGINE_COUNT, 

		/// <summary>
		/// VO_MEM_STATS is pinned to 4, and VO_DEFAULT_CHARSET follows it as 5. Values 2 and 3 are
		/// unused.
		/// </summary>
		VO_MEM_STATS = 4, 

		VO_DEFAULT_CHARSET 
	}

	/// <summary>
	/// The upper byte is the category: 0x01 for argument errors, 0x02 for operation errors, 0x03
	/// for state errors and 0x04 for runtime errors. Subcodes sit in the lower bits. For example,
	/// 16842752 is 0x01010000, and unnumbered members count up by one from the last explicit value.
	/// </summary>
	public enum VO_ENGINE_ERR { 

		/// <summary> No error occurred. </summary> 
		VO_NO_ERROR = 0, 

		/// <summary> An invalid argument was passed to a function. </summary> 
		VO_INVALID_ARGUMENT = 16777216, 

		/// <summary> An unsupported operation or configuration was specified. </summary> 
		VO_INVALID_OPERATION = 33554432, 

		/// <summary> An unsupported operation or configuration was specified in an invalid state. </summary> 
		VO_INVALID_STATE = 50331648, 

		/// <summary> A run-time error happened by the application. For example, an I/O error or a wrong input file format. </summary> 
		VO_RUNTIME_ERROR = 67108864, 

		/// <summary> No such reference found given an identifier. </summary> 
		VO_NO_SUCH_REFERENCE = 16842752, 

		/// <summary> No such engine found given an engine. </summary> 
		VO_NO_SUCH_ENGINE, 

		/// <summary> No such object found given an engine and an object reference. </summary> 
		VO_NO_SUCH_OBJECT, 

		/// <summary> The library and compiled file versions are not compatible. </summary> 
		VO_INVALID_VERSION = 16908288, 

		/// <summary> Invalid or expired certificate. </summary> 
		VO_INVALID_CERTIFICATE, 

		/// <summary> The index is out of bounds. </summary> 
		VO_INDEX_OUT_OF_BOUNDS, 

		/// <summary> The object is invalid. </summary> 
		VO_INVALID_OBJECT, 

		/// <summary> The context is invalid. </summary> 
		VO_INVALID_OPTION, 

		/// <summary> The size is not suitable. </summary> 
		VO_INVALID_SIZE, 

		/// <summary>  The requested element does not exist. </summary> 
		VO_NO_SUCH_ELEMENT, 

		/// <summary> An invalid user buffer was provided. </summary> 
		VO_INVALID_USER_BUFFER = 16973824, 

		/// <summary> An invalid user callback was provided. </summary> 
		VO_INVALID_CALLBACK, 

		/// <summary> Specified type not found. </summary> 
		VO_NO_SUCH_TYPE = 17039360, 

		/// <summary> Cannot create instance of a non-concrete type. </summary> 
		VO_TYPE_NOT_CONCRETE, 

		/// <summary> Constructor not found for the specified type. </summary> 
		VO_NO_SUCH_CONSTRUCTOR, 

		/// <summary> Interface not found for the specified type. </summary> 
		VO_NO_SUCH_INTERFACE, 

		/// <summary> Property not found for the specified type. </summary> 
		VO_NO_SUCH_PROPERTY, 

		/// <summary> The specified type cannot be serialized. </summary> 
		VO_UNSUPPORTED_SERIALIZATION = 17039366, 

		/// <summary> The read only property cannot be set. </summary> 
		VO_READ_ONLY_PROPERTY = 17039365, 

		/// <summary>  Exceeded a limitation. For instance, the maximum count of engine instances. </summary> 
		VO_LIMIT_EXCEEDED = 50397184, 

		/// <summary>  The model is not taken into account yet. </summary> 
		VO_NOT_COMPILED = 50397185, 

		/// <summary> Cannot modify history manager: it is locked. </summary> 
		VO_MODIFICATION_ACCESS_DENIED = 50397186, 

		/// <summary> The unit's type does not match the open input. </summary> 
		VO_UNMATCHED_INPUT_UNIT = 50397187, 

		/// <summary> Not enough memory to process the last operation. </summary> 
		VO_OUT_OF_MEMORY = 67108865, 

		/// <summary> A file opening, reading or writing failure. </summary> 
		VO_IO_FAILURE, 

		/// <summary>  Unexpected end of file. </summary> 
		VO_PREMATURE_END_OF_DATA, 

		/// <summary> An internal error has occurred. </summary> 
		VO_INTERNAL_ERROR, 

		/// <summary> The phrase has been canceled by the user. </summary> 
		VO_CANCELED, 

		/// <summary> A file operation failure. </summary> 
		VO_NO_SUCH_FILE
	}

	/// <summary>
	/// VO_CHAR is 33554432 (0x02000000), and the others follow as 33554433 through 33554435.
	/// InputUnit copies these values by cast.
	/// </summary>
	public enum VO_INPUT_UNIT_TYPE {

		/// <summary> A character input unit. </summary> 
		VO_CHAR = 33554432, 

		/// <summary> A word input unit. </summary> 
		VO_WORD, 

		/// <summary> A single line text unit. </summary> 
		VO_SINGLE_LINE_TEXT, 

		/// <summary> A multiline text unit. </summary> 
		VO_MULTI_LINE_TEXT 
	}

	/// <summary>
	/// userParam is passed through untouched as an opaque pointer. onDestroy is a native function
	/// pointer, so the delegate behind it must stay alive for as long as the engine may call it.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	internal struct voUserObjectInitializer {
		public unsafe void* userParam;
		public IntPtr onDestroy;
	}

	/// <summary>
	/// All four counters are nuint and are laid out in this order. The native side fills the struct
	/// by position, so the fields must not be reordered.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct voMemoryStatistics {
		public nuint currentMemoryUsage;
		public nuint maximumMemoryUsage;
		public nuint currentAllocationCount;
		public nuint totalAllocationCount;
	}
}
