using System.Runtime.InteropServices;

namespace com.gardetix.impl.io
{
	/// <summary>
	/// The members are implicitly numbered 0, 1 and 2. The initializer passes this value as an int,
	/// so the order is part of the native contract.
	/// </summary>
	public enum voEolType {
		UNIX,
		WINDOWS,
		MAC
	}

	[StructLayout(LayoutKind.Sequential)]
	public unsafe struct voStringPrintFormatterInitializer {
		public void* charset;
		public int eolType;
	}

	public enum VO_IO_I
	{

		/// <summary> A type implementing the IFileSystem interface. </summary> 
		VO_IFileSystem = 210, 

		/// <summary> A type implementing the IFileStream interface. </summary> 
		VO_IFileStream, 

		/// <summary> A type implementing the IMediaManager interface. </summary> 
		VO_IMediaManager, 

		/// <summary> A type implementing the IMediaHandler interface. </summary> 
		VO_IMediaHandler, 

		/// <summary> A type implementing the IMediaHandlerIterator interface. </summary> 
		VO_IMediaHandlerIterator, 

		/// <summary> The IPrintFormatter interface. </summary> 
		VO_IPrintFormatter, 

		/// <summary>
		/// Numbered implicitly, this comes to 216, the id after VO_IPrintFormatter at 215.
		/// </summary>
		VO_IStringPrintFormatter 
	}
	/// <summary>
	/// The type ids 200 to 206 are assigned in declaration order, so inserting a member renumbers
	/// every member after it.
	/// </summary>
	public enum VO_IO_T
	{

		/// <summary> The FileSystem type. </summary> 
		VO_FileSystem = 200, 

		/// <summary> The FileStream type. </summary> 
		VO_FileStream, 

		/// <summary> The MediaManager type. </summary> 
		VO_MediaManager, 

		/// <summary> The MediaHandler type. </summary> 
		VO_MediaHandler, 

		/// <summary> The MediaHandlerIterator type. </summary> 
		VO_MediaHandlerIterator, 

		/// <summary> The PrintFormatter type. </summary> 
		VO_PrintFormatter, 

		/// <summary> The StringPrintFormatter type, implements the IStringPrinter interface. </summary> 
		VO_StringPrintFormatter 
	}
}
