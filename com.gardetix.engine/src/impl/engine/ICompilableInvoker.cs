using System;
using System.Runtime.InteropServices;
using com.gardetix.engine;

namespace com.gardetix.impl.engine
{
	public sealed class ICompilableInvoker
	{
		public ICompilableInvoker() { }

		public bool IsCompiled(EngineObject target)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			unsafe
			{
				void* engine         =  target.Engine.NativeReference;
				void* target_        =  target.NativeReference;
				ICompilableInvoker.IsCompiledD d =
					Library.GetDelegateForInterfaceFunction<ICompilableInvoker.IsCompiledD>(engine, target_, IFACE, IS_COMPILED);
				int result = d(engine, target_);
				if (result == -1)
					Library.GetError(engine);
				// The native result has three states. -1 means failure, 1 means compiled, and any
				// other value, such as 0, reads as false.
				return result == 1;
			}
		}

		public void Compile(EngineObject target, Progress progress)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			unsafe
			{
				void* engine         =  target.Engine.NativeReference;
				void* target_        =  target.NativeReference;
				ICompilableInvoker.CompileD d =
					Library.GetDelegateForInterfaceFunction<ICompilableInvoker.CompileD>(engine, target_, IFACE, COMPILE);
				// progress is not checked here and is passed on unchanged.
				if (!d(engine, target_, progress, null))
					Library.GetError(engine);
			}
		}

		public void Decompile(EngineObject target, Progress progress)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			unsafe
			{
				void* engine         =  target.Engine.NativeReference;
				void* target_        =  target.NativeReference;
				ICompilableInvoker.DecompileD d =
					Library.GetDelegateForInterfaceFunction<ICompilableInvoker.DecompileD>(engine, target_, IFACE, DECOMPILE);
				if (!d(engine, target_, progress, null))
					Library.GetError(engine);
			}
		}

		/// <summary>
		/// The return type is int rather than bool so that -1 can report failure separately from
		/// "not compiled".
		/// </summary>
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		unsafe delegate int IsCompiledD(void* engine, void* target);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		unsafe delegate bool CompileD(void* engine, void* target, Progress progress, void* param);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		unsafe delegate bool DecompileD(void* engine, void* target, Progress progress, void* param);

		private const int IFACE = 153;
		private const int IS_COMPILED = 0;
		private const int COMPILE = 1;
		private const int DECOMPILE = 2;
	}
}
