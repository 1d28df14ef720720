/*
 * Creates and drives a native tagger that inherits the handwriting context's input source,
 * attachments and speed/quality setting. Sensitivities are read and written per TagType, Run
 * executes with or without a Progress, and Tags returns a TagList. Each member forwards this
 * object to a static invoker.
 */
using System;

using com.gardetix.impl.engine;
using com.gardetix.impl.text;

using Engine = com.gardetix.engine.Engine;
using Progress = com.gardetix.engine.Progress;

namespace com.gardetix.text
{
	public unsafe sealed class DigitalInkTagger : HandwritingContext, com.gardetix.engine.IRunnable
	{
		public static DigitalInkTagger Create(Engine engine)
		{
			if(null == engine)
			{
				throw new NullReferenceException("invalid parent engine: null is not allowed");
			}
			return new DigitalInkTagger(engine, com.gardetix.impl.engine.Library.CreateObject(engine.NativeReference, 324));
		}
		static readonly IDigitalInkTaggerInvoker iDigitalInkTaggerInvoker = new IDigitalInkTaggerInvoker();
		public float GetDetectionSensitivity(TagType type)
		{
			return iDigitalInkTaggerInvoker.GetDetectionSensitivity(this, type);
		}
		/// <summary>
		/// No range check happens here; the float goes straight to the invoker together with the
		/// tag type it applies to.
		/// </summary>
		public void SetDetectionSensitivity(TagType type, float sensitivity)
		{
			iDigitalInkTaggerInvoker.SetDetectionSensitivity(this, type, sensitivity);
		}
		public TagList Tags
		{
			get
			{
				return iDigitalInkTaggerInvoker.GetTags(this);
			}
		}
		static readonly IRunnableInvoker iRunnableInvoker = new IRunnableInvoker();
		/// <summary>
		/// Runs without progress reporting by passing a null Progress to the same invoker call the
		/// other overload uses.
		/// </summary>
		public void Run()
		{
			iRunnableInvoker.Run(this, (Progress)null);
		}
		public void Run(Progress progress)
		{
			iRunnableInvoker.Run(this, progress);
		}
		public new DigitalInkTagger Acquire()
		{
			return (DigitalInkTagger)base.Acquire();
		}
		internal DigitalInkTagger(Engine engine, void * reference) : base(engine, reference)
		{
		}
	}
}
