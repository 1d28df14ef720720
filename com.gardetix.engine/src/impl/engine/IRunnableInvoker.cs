/*
 * Runs the native operation behind one interface, handing the managed Progress object straight to
 * native code. The function is found by interface number and slot, and a false result is passed to
 * Library.GetError.
 */
using System;
using System.Runtime.InteropServices;

namespace com.gardetix.impl.engine
{
public sealed class IRunnableInvoker {

    private const int IFACE = 164;

    public IRunnableInvoker() 
	{
    }

	private const int RUN = 0;
	[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
	[return: MarshalAs(UnmanagedType.U1)]
	unsafe private delegate bool RunD(void* engine, void* target, com.gardetix.engine.Progress progress, void* param);
	unsafe public void Run(com.gardetix.engine.EngineObject target, com.gardetix.engine.Progress progress) 
	{
		if (target == null) {
			throw new System.NullReferenceException("invalid target: null is not allowed");
		}
		void* engine = target.Engine.NativeReference;
		void* native_target = target.NativeReference;
		RunD deleg = Library.GetDelegateForInterfaceFunction<RunD>(engine, native_target, IFACE, RUN);

		// The param slot always receives null in this call.
		bool __RETVAL__ = deleg(engine, native_target, progress, null);
		if (!(__RETVAL__)) {
			Library.GetError(engine);
		}
	}
} // class IRunnableInvoker

} // namespace
