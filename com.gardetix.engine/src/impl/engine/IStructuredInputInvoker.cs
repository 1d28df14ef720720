/*
 * Adds structured input to a native input object. Start and end calls mark input units, and
 * AddString supplies text between them. It inherits Clear from IInputInvoker. Each call resolves
 * its native function by index and sends failures to Library.GetError. The string overload of
 * AddString encodes to UTF-8 with a null charset. The byte overload passes raw bytes with an
 * explicit charset after an engine check.
 */
using System;
using System.Runtime.InteropServices;
using com.gardetix.engine;

namespace com.gardetix.impl.engine
{
	public class IStructuredInputInvoker : IInputInvoker
	{
		public IStructuredInputInvoker() { }

		public void StartInputUnit(EngineObject target, InputUnit unit)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			unsafe
			{
				void* engine        =  target.Engine.NativeReference;
				void* target_        =  target.NativeReference;
				IStructuredInputInvoker.StartInputUnitD d =
					Library.GetDelegateForInterfaceFunction<IStructuredInputInvoker.StartInputUnitD>(engine, target_, IFACE, START_INPUT_UNIT);
				// The InputUnit enum crosses to native code as its int value. EndInputUnit does
				// the same.
				if (!d(engine, target_, (int) unit))
					Library.GetError(engine);
			}
		}

		public void EndInputUnit(EngineObject target, InputUnit unit)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			unsafe
			{
				void* engine        =  target.Engine.NativeReference;
				void* target_        =  target.NativeReference;
				IStructuredInputInvoker.EndInputUnitD d =
					Library.GetDelegateForInterfaceFunction<IStructuredInputInvoker.EndInputUnitD>(engine, target_, IFACE, END_INPUT_UNIT);
				if (!d(engine, target_, (int) unit))
					Library.GetError(engine);
			}
		}

		public void AddString(EngineObject target, string text)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			if (text == null)
				throw new NullReferenceException("invalid text: null is not allowed");
			// Null and empty text are both rejected before any native work.
			if (text.Length == 0)
				throw new ArgumentException("invalid text: empty string is not allowed");
			unsafe
			{
				void* engine        =  target.Engine.NativeReference;
				void* target_        =  target.NativeReference;
				IStructuredInputInvoker.AddStringD d =
					Library.GetDelegateForInterfaceFunction<IStructuredInputInvoker.AddStringD>(engine, target_, IFACE, ADD_STRING);
				
				voString str = new voString();
				// Encoding to UTF-8 is paired with the null charset passed in the call below.
				byte[] text_ = System.Text.Encoding.UTF8.GetBytes(text);
				fixed (byte* bb = text_)
				{
					str.bytes = bb;
					str.byteCount = (UIntPtr)text_.Length;

					// A null charset marks the bytes as this method's own UTF-8 encoding.
					if (!d(engine, target_, null, &str))
						Library.GetError(engine);
				}
			}
		}

		public void AddString(EngineObject target, Charset charset, byte[] text)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			if (charset == null)
				throw new NullReferenceException("invalid charset: null is not allowed");
			if (text == null)
				throw new NullReferenceException("invalid text: null is not allowed");
			if (text.Length == 0)
				throw new ArgumentException("invalid text: empty string is not allowed");
			// CheckEngine runs after the argument checks and before any native reference is read.
			Library.CheckEngine(target, charset);
			unsafe
			{
				void* engine        =  target.Engine.NativeReference;
				void* target_        =  target.NativeReference;
				void* charset_       =  charset.NativeReference;
				IStructuredInputInvoker.AddStringD d =
					Library.GetDelegateForInterfaceFunction<IStructuredInputInvoker.AddStringD>(engine, target_, IFACE, ADD_STRING);

				voString str = new voString();
				// The caller's array is pinned directly, with no copy, while the native call reads
				// it.
				fixed (byte* bb = text)
				{
					str.bytes = bb;
					str.byteCount = (UIntPtr)text.Length;

					if (!d(engine, target_, charset_, &str))
						Library.GetError(engine);
				}
			}
		}

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		unsafe delegate bool StartInputUnitD(void* engine, void* target, int type);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		unsafe delegate bool EndInputUnitD(void* engine, void* target, int type);

		/// <summary>
		/// The text reaches native code as a voString pointer holding the pinned bytes and their
		/// length.
		/// </summary>
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		unsafe delegate bool AddStringD(void* engine, void* target, void* charset, voString* str);

		private const int IFACE = 159;
		private const int START_INPUT_UNIT = 1;
		private const int END_INPUT_UNIT = 2;
		private const int ADD_STRING = 3;
	}
}
