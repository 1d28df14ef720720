/*
 * Exposes an alphabet resource's symbols by index, either as a .NET string or as bytes in a chosen
 * Charset, by forwarding each call with this object to one shared static invoker. The cursive and
 * hand-printed kinds derive from it.
 */
using com.gardetix.impl.engine;
using com.gardetix.impl.text;

using Engine = com.gardetix.engine.Engine;
using Charset = com.gardetix.engine.Charset;

namespace com.gardetix.text
{
	public abstract unsafe class AlphabetKnowledge : Resource, IAlphabet
	{
		public uint SymbolCount
		{
			get
			{
				return iAlphabetInvoker.GetSymbolCount(this);
			}
		}
		public string GetSymbolAt(uint index)
		{
			return iAlphabetInvoker.GetSymbolAt(this, index);
		}
		/// <summary>
		/// Same index as the string overload, but the symbol comes back as raw bytes encoded in the
		/// given charset.
		/// </summary>
		public byte[] GetSymbolAt(uint index, Charset charset)
		{
			return iAlphabetInvoker.GetSymbolAt(this, index, charset);
		}
		public new AlphabetKnowledge Acquire()
		{
			return (AlphabetKnowledge)base.Acquire();
		}
		internal AlphabetKnowledge(Engine engine, void * reference) : base(engine, reference)
		{
		}
		static readonly IAlphabetInvoker iAlphabetInvoker = new IAlphabetInvoker();
	}
}
