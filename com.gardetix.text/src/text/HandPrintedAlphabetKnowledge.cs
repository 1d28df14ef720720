/*
 * Hand-printed kind of alphabet resource; beyond AlphabetKnowledge it only narrows Acquire's
 * return type and wraps a native reference internally.
 */
using com.gardetix.impl.engine;

using Engine = com.gardetix.engine.Engine;

namespace com.gardetix.text {
	public unsafe sealed class HandPrintedAlphabetKnowledge : AlphabetKnowledge
	{
		public new HandPrintedAlphabetKnowledge Acquire()
		{
			return (HandPrintedAlphabetKnowledge)base.Acquire();
		}
		internal HandPrintedAlphabetKnowledge(Engine engine, void * reference) : base(engine, reference)
		{
		}
	}
}
