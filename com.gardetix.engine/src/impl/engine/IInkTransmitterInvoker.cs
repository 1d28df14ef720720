/*
 * Wraps the native functions of one engine interface so managed code can emit ink to an input
 * receiver and read stroke counts, point counts and per-stroke X and Y coordinates as floats.
 * Every method follows the same path: it rejects null arguments, takes the native pointers of the
 * target's engine and of the target, looks up a function by this class's interface number plus a
 * per-method slot, calls it, and passes any failure result to Library.GetError. No state is kept
 * between calls.
 */
using System;
using System.Runtime.InteropServices;

namespace com.gardetix.impl.engine
{
public sealed class IInkTransmitterInvoker {

    /// <summary>
    /// Interface number used in every function lookup in this class; each method pairs it with its
    /// own slot constant.
    /// </summary>
    private const int IFACE = 165;

    public IInkTransmitterInvoker() 
	{
    }

	/// <summary>
	/// Slot constants run 0 to 4 in the order the methods appear; each must match the native
	/// function table position.
	/// </summary>
	private const int EMIT = 0;
	/// <summary>
	/// Cdecl matches the native calling convention, and the U1 return marshals the native one-byte
	/// boolean result.
	/// </summary>
	[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
	[return: MarshalAs(UnmanagedType.U1)]
	unsafe private delegate bool EmitD(void* engine, void* target, void* receiver);
	unsafe public void Emit(com.gardetix.engine.EngineObject target, com.gardetix.engine.IInput receiver) 
	{
		// The explicit check stops the method before target.Engine is dereferenced.
		if (target == null) {
			throw new System.NullReferenceException("invalid target: null is not allowed");
		}
		if (receiver == null) {
			throw new System.NullReferenceException("invalid receiver: null is not allowed");
		}
		// The engine pointer comes from the target, and every native call receives it first.
		void* engine = target.Engine.NativeReference;
		void* native_target = target.NativeReference;
		void* native_receiver = receiver.NativeReference;
		// The delegate is looked up again on every call rather than cached.
		EmitD deleg = Library.GetDelegateForInterfaceFunction<EmitD>(engine, native_target, IFACE, EMIT);

		bool __RETVAL__ = deleg(engine, native_target, native_receiver);
		if (!(__RETVAL__)) {
			Library.GetError(engine);
		}
	}

	private const int GET_STROKE_COUNT = 1;
	[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
	unsafe private delegate int GetStrokeCountD(void* engine, void* target);
	unsafe public int GetStrokeCount(com.gardetix.engine.EngineObject target) 
	{
		if (target == null) {
			throw new System.NullReferenceException("invalid target: null is not allowed");
		}
		void* engine = target.Engine.NativeReference;
		void* native_target = target.NativeReference;
		GetStrokeCountD deleg = Library.GetDelegateForInterfaceFunction<GetStrokeCountD>(engine, native_target, IFACE, GET_STROKE_COUNT);

		int __RETVAL__ = deleg(engine, native_target);
		// A result of -1 signals failure; any other value is returned unchanged as the count.
		if (__RETVAL__ == -1) {
			Library.GetError(engine);
		}
		return __RETVAL__;
	}

	private const int GET_POINT_COUNT = 2;
	[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
	unsafe private delegate int GetPointCountD(void* engine, void* target, int strokeIndex);
	unsafe public int GetPointCount(com.gardetix.engine.EngineObject target, int strokeIndex) 
	{
		if (target == null) {
			throw new System.NullReferenceException("invalid target: null is not allowed");
		}
		void* engine = target.Engine.NativeReference;
		void* native_target = target.NativeReference;
		GetPointCountD deleg = Library.GetDelegateForInterfaceFunction<GetPointCountD>(engine, native_target, IFACE, GET_POINT_COUNT);

		int __RETVAL__ = deleg(engine, native_target, strokeIndex);
		if (__RETVAL__ == -1) {
			Library.GetError(engine);
		}
		return __RETVAL__;
	}

	private const int GET_X_VALUES_AS_FLOAT = 3;
	[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
	[return: MarshalAs(UnmanagedType.U1)]
	unsafe private delegate bool GetXValuesAsFloatD(void* engine, void* target, int strokeIndex, int valueOffset, int valueCount, float* values);
	unsafe public float[] GetXValuesAsFloat(com.gardetix.engine.EngineObject target, int strokeIndex, int valueOffset, int valueCount) 
	{
		if (target == null) {
			throw new System.NullReferenceException("invalid target: null is not allowed");
		}
		void* engine = target.Engine.NativeReference;
		void* native_target = target.NativeReference;
		GetXValuesAsFloatD deleg = Library.GetDelegateForInterfaceFunction<GetXValuesAsFloatD>(engine, native_target, IFACE, GET_X_VALUES_AS_FLOAT);

		// The array gets exactly valueCount entries for native code to fill. A negative valueCount
		// makes the allocation throw OverflowException, and valueCount 0 gives an empty array
		// whose fixed pointer is null.
		float[] values = new float[valueCount];
		// Pinning keeps the garbage collector from moving the array while native code writes
		// through the pointer.
		fixed (float* native_values = values)
		{
			bool __RETVAL__ = deleg(engine, native_target, strokeIndex, valueOffset, valueCount, native_values);
			if (!(__RETVAL__)) {
				Library.GetError(engine);
			}
			// The pin is released when control leaves the fixed block, so the caller gets an
			// ordinary unpinned array.
			return values;
		}
	}

	private const int GET_Y_VALUES_AS_FLOAT = 4;
	[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
	[return: MarshalAs(UnmanagedType.U1)]
	unsafe private delegate bool GetYValuesAsFloatD(void* engine, void* target, int strokeIndex, int valueOffset, int valueCount, float* values);
	/// <summary>
	/// Identical to GetXValuesAsFloat except that it calls slot 4 instead of slot 3.
	/// </summary>
	unsafe public float[] GetYValuesAsFloat(com.gardetix.engine.EngineObject target, int strokeIndex, int valueOffset, int valueCount) 
	{
		if (target == null) {
			throw new System.NullReferenceException("invalid target: null is not allowed");
		}
		void* engine = target.Engine.NativeReference;
		void* native_target = target.NativeReference;
		GetYValuesAsFloatD deleg = Library.GetDelegateForInterfaceFunction<GetYValuesAsFloatD>(engine, native_target, IFACE, GET_Y_VALUES_AS_FLOAT);

		float[] values = new float[valueCount];
		fixed (float* native_values = values)
		{
			bool __RETVAL__ = deleg(engine, native_target, strokeIndex, valueOffset, valueCount, native_values);
			if (!(__RETVAL__)) {
				Library.GetError(engine);
			}
			return values;
		}
	}
} // class IInkTransmitterInvoker

} // namespace
