/*
 * Grammar kind of linguistic knowledge; it only narrows Acquire's return type and wraps a native
 * reference.
 */
using com.gardetix.impl.text;

using Engine = com.gardetix.engine.Engine;

namespace com.gardetix.text
{
	public unsafe sealed class Grammar : LinguisticKnowledge
	{
		public new Grammar Acquire()
		{
			return (Grammar)base.Acquire();
		}
		internal Grammar(Engine engine, void * reference) : base(engine, reference)
		{
		}
	}
}
