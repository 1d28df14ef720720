/*
 * Wraps the native input-consumer interface: clearing the target, attaching or detaching a source
 * input, and reading the current source back. Each method checks the target for null, finds the
 * native function by interface number and slot, and passes a failure result to Library.GetError.
 * GetSource turns the returned native pointer back into a managed IInput through
 * EngineObjectFactory, using the target's engine.
 */
using System;
using System.Runtime.InteropServices;

namespace com.gardetix.impl.engine
{
public sealed class IInputConsumerInvoker {

    private const int IFACE = 163;

    public IInputConsumerInvoker() 
	{
    }

	private const int CLEAR = 0;
	/// <summary>
	/// keepMemory crosses as a single byte, and the return value is marshalled the same way.
	/// </summary>
	[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
	[return: MarshalAs(UnmanagedType.U1)]
	unsafe private delegate bool ClearD(void* engine, void* target, [MarshalAs(UnmanagedType.U1)] bool keepMemory);
	unsafe public void Clear(com.gardetix.engine.EngineObject target, bool keepMemory) 
	{
		if (target == null) {
			throw new System.NullReferenceException("invalid target: null is not allowed");
		}
		void* engine = target.Engine.NativeReference;
		void* native_target = target.NativeReference;
		ClearD deleg = Library.GetDelegateForInterfaceFunction<ClearD>(engine, native_target, IFACE, CLEAR);

		bool __RETVAL__ = deleg(engine, native_target, keepMemory);
		if (!(__RETVAL__)) {
			Library.GetError(engine);
		}
	}

	private const int SET_SOURCE = 1;
	[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
	[return: MarshalAs(UnmanagedType.U1)]
	unsafe private delegate bool SetSourceD(void* engine, void* target, void* source);
	unsafe public void SetSource(com.gardetix.engine.EngineObject target, com.gardetix.engine.IInput source) 
	{
		if (target == null) {
			throw new System.NullReferenceException("invalid target: null is not allowed");
		}
		void* engine = target.Engine.NativeReference;
		void* native_target = target.NativeReference;
		// A null source is allowed and passes a null pointer, which detaches the current source.
		void* native_source = null;
		if (source != null) {
			// Only a non-null source is checked against the target's engine before its native
			// pointer is used.
			Library.CheckEngine(target, source);
			native_source = source.NativeReference;
		}
		SetSourceD deleg = Library.GetDelegateForInterfaceFunction<SetSourceD>(engine, native_target, IFACE, SET_SOURCE);

		bool __RETVAL__ = deleg(engine, native_target, native_source);
		if (!(__RETVAL__)) {
			Library.GetError(engine);
		}
	}

	private const int GET_SOURCE = 2;
	[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
	unsafe private delegate void* GetSourceD(void* engine, void* target);
	unsafe public com.gardetix.engine.IInput GetSource(com.gardetix.engine.EngineObject target) 
	{
		if (target == null) {
			throw new System.NullReferenceException("invalid target: null is not allowed");
		}
		// The managed Engine is kept because EngineObjectFactory.Create needs it to wrap the
		// result.
		com.gardetix.engine.Engine engine = target.Engine;
		void* native_engine = engine.NativeReference;
		void* native_target = target.NativeReference;
		GetSourceD deleg = Library.GetDelegateForInterfaceFunction<GetSourceD>(native_engine, native_target, IFACE, GET_SOURCE);

		void* __RETVAL__ = deleg(native_engine, native_target);
		// INVALID_REFERENCE marks failure, while null means that no source is set.
		if (__RETVAL__ == Library.INVALID_REFERENCE) {
			Library.GetError(native_engine);
		}
		if (__RETVAL__ == null) {
			return null;
		}
		// The factory's object is cast to IInput, so the wrapped native object must be an input.
		return (com.gardetix.engine.IInput)EngineObjectFactory.Create(engine, __RETVAL__);
	}
} // class IInputConsumerInvoker

} // namespace
