/*
 * Wraps the two native iterator functions: testing for the end and advancing. Both look up their
 * function by this class's interface number and a slot, then pass failure to Library.GetError.
 * IsAtEnd reads a three-way integer instead of a marshalled boolean.
 */
using System;
using System.Runtime.InteropServices;

namespace com.gardetix.impl.engine
{
public class IIteratorInvoker {

    private const int IFACE = 150;

    public IIteratorInvoker() 
	{
    }

	private const int IS_AT_END = 0;
	[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
	unsafe private delegate int IsAtEndD(void* engine, void* target);
	unsafe public bool IsAtEnd(com.gardetix.engine.EngineObject target) 
	{
		if (target == null) {
			throw new System.NullReferenceException("invalid target: null is not allowed");
		}
		void* engine = target.Engine.NativeReference;
		void* native_target = target.NativeReference;
		IsAtEndD deleg = Library.GetDelegateForInterfaceFunction<IsAtEndD>(engine, native_target, IFACE, IS_AT_END);

		// Only -1 signals an error, so the result cannot be a plain boolean.
		int __RETVAL__ = deleg(engine, native_target);
		if (__RETVAL__ == -1) {
			Library.GetError(engine);
		}
		// For example, 1 gives true and 0 gives false, and -1 also gives false once
		// Library.GetError has been called.
		return __RETVAL__ == 1;
	}

	private const int NEXT = 1;
	[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
	[return: MarshalAs(UnmanagedType.U1)]
	unsafe private delegate bool NextD(void* engine, void* target);
	unsafe public void Next(com.gardetix.engine.EngineObject target) 
	{
		if (target == null) {
			throw new System.NullReferenceException("invalid target: null is not allowed");
		}
		void* engine = target.Engine.NativeReference;
		void* native_target = target.NativeReference;
		NextD deleg = Library.GetDelegateForInterfaceFunction<NextD>(engine, native_target, IFACE, NEXT);

		bool __RETVAL__ = deleg(engine, native_target);
		if (!(__RETVAL__)) {
			Library.GetError(engine);
		}
	}
} // class IIteratorInvoker

} // namespace
