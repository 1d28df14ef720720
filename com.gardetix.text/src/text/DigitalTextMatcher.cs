/*
 * Tests strings against a native matcher object that other engine objects can be attached to.
 * Create wraps a freshly made native object. Matches takes either a .NET string or bytes with
 * their Charset. Both forms, like the attach members, forward this matcher to static invokers. It
 * derives from EngineObject directly, so it has no Resource name or version.
 */
using System;

using com.gardetix.impl.engine;
using com.gardetix.impl.text;

using EngineObject = com.gardetix.engine.EngineObject;
using Engine = com.gardetix.engine.Engine;
using Charset = com.gardetix.engine.Charset;

namespace com.gardetix.text
{
	public unsafe sealed class DigitalTextMatcher : EngineObject, com.gardetix.engine.IAttachTarget
	{
		public static DigitalTextMatcher Create(Engine engine)
		{
			if(null == engine)
			{
				throw new NullReferenceException("invalid parent engine: null is not allowed");
			}
			return new DigitalTextMatcher(engine, com.gardetix.impl.engine.Library.CreateObject(engine.NativeReference, 306));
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
		public bool Matches(string str)
		{
			return iDigitalTextMatcherInvoker.Matches(this, str);
		}
		/// <summary>
		/// The charset comes first here and tells the invoker how the byte array is encoded.
		/// </summary>
		public bool Matches(Charset charset, byte[] str)
		{
			return iDigitalTextMatcherInvoker.Matches(this, charset, str);
		}
		public new DigitalTextMatcher Acquire()
		{
			return (DigitalTextMatcher)base.Acquire();
		}
		internal DigitalTextMatcher(Engine engine, void * reference) : base(engine, reference)
		{
		}
		static readonly IAttachTargetInvoker iAttachTargetInvoker = new IAttachTargetInvoker();
		static readonly IDigitalTextMatcherInvoker iDigitalTextMatcherInvoker = new IDigitalTextMatcherInvoker();
	}
}
