/*
 * Cursive kind of alphabet resource; it adds only a typed Acquire and an internal constructor to
 * what AlphabetKnowledge provides.
 */
using com.gardetix.impl.engine;

using Engine = com.gardetix.engine.Engine;

namespace com.gardetix.text
{
	public unsafe sealed class CursiveAlphabetKnowledge : AlphabetKnowledge
	{
		public new CursiveAlphabetKnowledge Acquire()
		{
			return (CursiveAlphabetKnowledge)base.Acquire();
		}
		internal CursiveAlphabetKnowledge(Engine engine, void * reference) : base(engine, reference)
		{
		}
	}
}
