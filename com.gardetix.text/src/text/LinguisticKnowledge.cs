/*
 * Abstract base for linguistic resources such as Grammar; it adds nothing to Resource but a typed
 * Acquire.
 */
using com.gardetix.impl.text;

using Engine = com.gardetix.engine.Engine;

namespace com.gardetix.text
{
	public abstract unsafe class LinguisticKnowledge : Resource
	{
		public new LinguisticKnowledge Acquire()
		{
			return (LinguisticKnowledge)base.Acquire();
		}
		internal LinguisticKnowledge(Engine engine, void * reference) : base(engine, reference)
		{
		}
	}
}
