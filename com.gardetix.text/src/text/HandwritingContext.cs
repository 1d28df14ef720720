/*
 * Base for objects that consume handwriting input. It holds an input Source, accepts attached
 * engine objects and stores a speed/quality setting on the native object. It also offers
 * per-engine static reads and writes of a user limit and a user count. Instance members forward to
 * two static invokers, or read and write native properties by numeric key with a fixed byte size.
 * The static constructor creates the invokers and calls ServiceInitializer.Initialize. C# runs it
 * before any static member is used, so the user-limit methods always see it done.
 */
using Engine = com.gardetix.engine.Engine;
using EngineObject = com.gardetix.engine.EngineObject;
using Progress = com.gardetix.engine.Progress;

using System;

using com.gardetix.impl.document;
using com.gardetix.impl.engine;
using com.gardetix.impl.text;

namespace com.gardetix.text
{
	public unsafe abstract class HandwritingContext : EngineObject, com.gardetix.engine.IAttachTarget, com.gardetix.engine.IInputConsumer
	{
		public const int DEFAULT_USER_LIMIT = 128;
		static readonly IAttachTargetInvoker iAttachTargetInvoker;
		static readonly IInputConsumerInvoker iInputConsumerInvoker;
		/// <summary>
		/// The limit and the count share one type key and differ only in the index, 0 for the limit
		/// and 1 for the count; each is read as a 4-byte uint.
		/// </summary>
		public static uint GetUserLimit(Engine engine)
		{
			if(null == engine)
			{
				throw new NullReferenceException("invald engine: null is not allowed");
			}
			uint result;
			Library.GetTypeProperty(engine.NativeReference, 300, 0, &result, 4);
			return result;
		}
		public static void SetUserLimit(Engine engine, uint limit)
		{
			if(null == engine)
			{
				throw new NullReferenceException("invald engine: null is not allowed");
			}
			uint nativeValue = limit;
			Library.SetTypeProperty(engine.NativeReference, 300, 0, &nativeValue, 4);
		}
		public static void ResetUserLimit(Engine engine)
		{
			if(null == engine)
			{
				throw new NullReferenceException("invald engine: null is not allowed");
			}
			// Passes a null value pointer with the same key, index and size as SetUserLimit.
			Library.SetTypeProperty(engine.NativeReference, 300, 0, null, 4);
		}
		public static uint GetUserCount(Engine engine)
		{
			if(null == engine)
			{
				throw new NullReferenceException("invald engine: null is not allowed");
			}
			uint result;
			Library.GetTypeProperty(engine.NativeReference, 300, 1, &result, 4);
			return result;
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
		public SpeedQualityCompromise SpeedQualityCompromise
		{
			get
			{
				byte nativeResult;
				com.gardetix.impl.engine.Library.GetProperty(Engine.NativeReference, NativeReference, 19660800, &nativeResult, 1);
				return (SpeedQualityCompromise)nativeResult;
			}
			set
			{
				// The enum travels as one byte, so only its low 8 bits are stored and read back;
				// TextRecognizer uses the same key and size.
				byte nativeValue = (byte)value;
				com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19660800, &nativeValue, 1);
			}
		}
		public void ResetSpeedQualityCompromise()
		{
			com.gardetix.impl.engine.Library.SetProperty(Engine.NativeReference, NativeReference, 19660800, null, 1);
		}
		public void Clear(bool keepMemory)
		{
			iInputConsumerInvoker.Clear(this, keepMemory);
		}
		public com.gardetix.engine.IInput Source
		{
			get
			{
				return iInputConsumerInvoker.GetSource(this);
			}
			set
			{
				iInputConsumerInvoker.SetSource(this, value);
			}
		}
		public new HandwritingContext Acquire()
		{
			return (HandwritingContext)base.Acquire();
		}
		protected HandwritingContext(Engine engine, void * reference) : base(engine, reference)
		{
		}
		static HandwritingContext()
		{
			iAttachTargetInvoker = new IAttachTargetInvoker();
			iInputConsumerInvoker = new IInputConsumerInvoker();
			ServiceInitializer.Initialize();
		}
	}
}
