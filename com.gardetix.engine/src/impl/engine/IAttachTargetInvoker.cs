#define ENABLE_CHECK_STATE
using System;
using System.Runtime.InteropServices;
using com.gardetix.engine;

namespace com.gardetix.impl.engine
{
	public sealed class IAttachTargetInvoker
	{
		public IAttachTargetInvoker() { }

		public void Attach(EngineObject target, EngineObject obj)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			if (obj == null)
				throw new NullReferenceException("invalid object: null is not allowed");
			Engine engine = target.Engine;
#if ENABLE_CHECK_STATE
			if ((object)engine != (object)obj.Engine)
                throw new InvalidObjectException("invalid object: parent engine mismatch");
#endif
			unsafe
			{
				void* engine_        =  engine.NativeReference;
				void* target_        =  target.NativeReference;
                void* obj_           =  obj.NativeReference;
				IAttachTargetInvoker.AttachD d =
					Library.GetDelegateForInterfaceFunction<IAttachTargetInvoker.AttachD>(engine_, target_, IFACE, ATTACH);
				if (!d(engine_, target_, obj_))
					Library.GetError(engine_);
			}
		}

		public void Detach(EngineObject target, EngineObject obj)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			if (obj == null)
				throw new NullReferenceException("invalid object: null is not allowed");
			Engine engine = target.Engine;
#if ENABLE_CHECK_STATE
			if ((object)engine != (object)obj.Engine)
                throw new InvalidObjectException("invalid object: parent engine mismatch");
#endif
			unsafe
			{
				void* engine_        =  engine.NativeReference;
				void* target_        =  target.NativeReference;
                void* obj_           =  obj.NativeReference;
				IAttachTargetInvoker.DetachD d =
					Library.GetDelegateForInterfaceFunction<IAttachTargetInvoker.DetachD>(engine_, target_, IFACE, DETACH);
				if (!d(engine_, target_, obj_))
					Library.GetError(engine_);
			}
		}

		public uint GetAttachedCount(EngineObject target)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			unsafe
			{
				void* engine_         =  target.Engine.NativeReference;
				void* target_         =  target.NativeReference;
				IAttachTargetInvoker.GetAttachedCountD d =
					Library.GetDelegateForInterfaceFunction<IAttachTargetInvoker.GetAttachedCountD>(engine_, target_, IFACE, GET_ATTACHED_COUNT);
				int count = d(engine_, target_);
				if (count == -1)
					Library.GetError(engine_);
				return (uint) count;
			}
		}

		public EngineObject GetAttachedAt(EngineObject target, uint index)
		{
			if (target == null)
				throw new NullReferenceException("invalid target: null is not allowed");
			Engine engine = target.Engine;
			unsafe
			{
				void* engine_          =  engine.NativeReference;
				void* target_          =  target.NativeReference;
				IAttachTargetInvoker.GetAttachedAtD d =
					Library.GetDelegateForInterfaceFunction<IAttachTargetInvoker.GetAttachedAtD>(engine_, target_, IFACE, GET_ATTACHED_AT);
				void* obj = d(engine_, target_, index);
				if (obj == null)
					Library.GetError(engine_);
				return EngineObjectFactory.Create(engine, obj);
			}
		}

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		internal unsafe delegate bool AttachD(void* engine, void* target, void* obj);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		internal unsafe delegate bool DetachD(void* engine, void* target, void* obj);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		unsafe delegate int GetAttachedCountD(void* engine, void* target);

		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		unsafe delegate void* GetAttachedAtD(void* engine, void* target, uint index);

		private const int IFACE = 152;
		private const int ATTACH = 0;
		private const int DETACH = 1;
		private const int GET_ATTACHED_COUNT = 2;
		private const int GET_ATTACHED_AT = 3;
	}
}
