/*
 * Wraps a native archive object that other engine objects can be attached to and detached from.
 * Create makes the native object through Library.CreateObject and wraps it. Every attach member
 * forwards this archive to one static invoker. Name, version and the per-engine user limit come
 * from Resource.
 */
using System;

using com.gardetix.impl.engine;

using EngineObject = com.gardetix.engine.EngineObject;
using Engine = com.gardetix.engine.Engine;

namespace com.gardetix.text
{
	public unsafe sealed class Archive : Resource, com.gardetix.engine.IAttachTarget
	{
		public static Archive Create(Engine engine)
		{
			// Checked here because engine.NativeReference is read in the next call, so a null
			// engine fails with this message instead.
			if(null == engine)
			{
				throw new NullReferenceException("invalid parent engine: null is not allowed");
			}
			return new Archive(engine, Library.CreateObject(engine.NativeReference, 319));
		}
		public uint AttachedCount
		{
			get
			{
				return iAttachTargetInvoker.GetAttachedCount(this);
			}
		}
		public void Attach(EngineObject obj)
		{
			iAttachTargetInvoker.Attach(this, obj);
		}
		public void Detach(EngineObject obj)
		{
			iAttachTargetInvoker.Detach(this, obj);
		}
		public EngineObject GetAttachedAt(uint index)
		{
			return iAttachTargetInvoker.GetAttachedAt(this, index);
		}
		public new Archive Acquire()
		{
			return (Archive)base.Acquire();
		}
		internal Archive(Engine engine, void * reference) : base(engine, reference)
		{
		}
		static readonly IAttachTargetInvoker iAttachTargetInvoker = new IAttachTargetInvoker();
	}
}
