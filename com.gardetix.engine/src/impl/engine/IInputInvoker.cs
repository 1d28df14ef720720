/*
 * Wraps the native call that clears an input object, optionally keeping its memory. The class is
 * not sealed so that the structured input invoker inherits Clear.
 */
using System;
using System.Runtime.InteropServices;
using com.gardetix.engine;

namespace com.gardetix.impl.engine
{
	public class IInputInvoker
	{
		public IInputInvoker() { }

		public void Clear(EngineObject target, bool keepMemory)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			unsafe
			{
				void* engine = target.Engine.NativeReference;
				void* holder = target.NativeReference;
				IInputInvoker.ClearD d =
					Library.GetDelegateForInterfaceFunction<IInputInvoker.ClearD>(engine, holder, IFACE, CLEAR);
				if (!d(engine, holder, keepMemory))
					Library.GetError(engine);
			}
		}

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		unsafe delegate bool ClearD(void* engine, void* target, [MarshalAs(UnmanagedType.U1)] bool keepMemory);	

		private const int IFACE = 154;
		private const int CLEAR = 0;
	}
}
