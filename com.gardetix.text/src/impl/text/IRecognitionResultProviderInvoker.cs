/*
 * Gets recognition results from a native engine object through interface 401. Each method checks
 * the target, reads the engine and target native pointers, looks up the function at slot 0 or 1,
 * and calls it. A null return goes to Library.GetError. Any other pointer is wrapped by
 * EngineObjectFactory.Create, using the target's engine, and cast to RecognitionResult.
 */
namespace com.gardetix.impl.text
{
	using com.gardetix.impl.engine;

	using System;
	using System.Runtime.InteropServices;

	/// <summary>
	/// Forwards calls on objects that provide recognition results, through interface 401.
	/// </summary>
	public sealed class IRecognitionResultProviderInvoker
	{
		/// <summary>
		/// IFACE picks the native interface. The slot constants name the function indexes, but the
		/// lookups pass the literals 0 and 1 directly.
		/// </summary>
		private const int IFACE = 401;

		private const int GET_RESULT = 0;

		private const int GET_RESULT_EX = 1;

		public unsafe com.gardetix.text.RecognitionResult GetResult(com.gardetix.engine.EngineObject target)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid target: null is not allowed");
			}
			com.gardetix.engine.Engine engine = target.Engine;
			void* nativeReference = engine.NativeReference;
			void* nativeReference2 = target.NativeReference;
			// The function pointer is looked up again on every call, using both the engine and
			// target pointers.
			IRecognitionResultProviderInvoker.GetResultD getResult = Library.GetDelegateForInterfaceFunction<IRecognitionResultProviderInvoker.GetResultD>(nativeReference, nativeReference2, IRecognitionResultProviderInvoker.IFACE, 0);
			void* ptr = getResult(nativeReference, nativeReference2);
			// A null result pointer signals failure and sends the engine error to
			// Library.GetError.
			if (ptr == null)
			{
				Library.GetError(nativeReference);
			}
			// The cast assumes the factory builds a RecognitionResult for this pointer; any other
			// type would raise InvalidCastException.
			return (com.gardetix.text.RecognitionResult)EngineObjectFactory.Create(engine, ptr);
		}

		/// <summary>
		/// Slot 1 takes an added flag, marshalled as a one-byte bool to match the native signature.
		/// </summary>
		public unsafe com.gardetix.text.RecognitionResult GetResultEx(com.gardetix.engine.EngineObject target, bool enablePartialMatches)
		{
			if (target == null)
			{
				throw new System.NullReferenceException("invalid target: null is not allowed");
			}
			com.gardetix.engine.Engine engine = target.Engine;
			void* nativeReference = engine.NativeReference;
			void* nativeReference2 = target.NativeReference;
			IRecognitionResultProviderInvoker.GetResultExD getResultEx = Library.GetDelegateForInterfaceFunction<IRecognitionResultProviderInvoker.GetResultExD>(nativeReference, nativeReference2, IRecognitionResultProviderInvoker.IFACE, 1);
			// The flag is passed as the third argument, after the engine and target pointers.
			void* ptr = getResultEx(nativeReference, nativeReference2, enablePartialMatches);
			if (ptr == null)
			{
				Library.GetError(nativeReference);
			}
			return (com.gardetix.text.RecognitionResult)EngineObjectFactory.Create(engine, ptr);
		}

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate void* GetResultD(void* engine, void* target);

		/// <summary>
		/// The parameter order and types must match the native slot-1 signature, or the call reads
		/// wrong arguments.
		/// </summary>
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		private unsafe delegate void* GetResultExD(void* engine, void* target, [MarshalAs(UnmanagedType.U1)] bool enablePartialMatches);
	}
}
