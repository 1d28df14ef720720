/*
 * Walks recognition candidates as an engine Iterator. For the candidate it reads the label,
 * normalized and resemblance scores, flags, spelling distortion ratio, segments and source
 * linguistic knowledge. Every getter forwards this iterator to one static invoker on each read,
 * and the wrapper caches nothing.
 */
using Engine = com.gardetix.engine.Engine;
using Iterator = com.gardetix.engine.Iterator;
using Charset = com.gardetix.engine.Charset;

using System;

using com.gardetix.impl.text;

namespace com.gardetix.text
{
	public unsafe class CandidateIterator : Iterator
	{
		public string GetLabel()
		{
			return iCandidateIteratorInvoker.GetLabel(this);
		}
		/// <summary>
		/// Same label as GetLabel(), returned as raw bytes encoded in the given charset instead of
		/// a .NET string.
		/// </summary>
		public byte[] GetLabel(Charset charset)
		{
			return iCandidateIteratorInvoker.GetLabel(this, charset);
		}
		public float NormalizedRecognitionScore
		{
			get
			{
				return iCandidateIteratorInvoker.GetNormalizedRecognitionScore(this);
			}
		}
		public SegmentIterator Segments
		{
			get
			{
				return iCandidateIteratorInvoker.GetSegments(this);
			}
		}
		public float ResemblanceScore
		{
			get
			{
				return iCandidateIteratorInvoker.GetResemblanceScore(this);
			}
		}
		public CandidateFlags Flags
		{
			get
			{
				return iCandidateIteratorInvoker.GetFlags(this);
			}
		}
		public float SpellingDistortionRatio
		{
			get
			{
				return iCandidateIteratorInvoker.GetSpellingDistortionRatio(this);
			}
		}
		public LinguisticKnowledge SourceLinguisticKnowledge
		{
			get
			{
				return iCandidateIteratorInvoker.GetSourceLinguisticKnowledge(this);
			}
		}
		public string SourceLinguisticKnowledgeName
		{
			get
			{
				return iCandidateIteratorInvoker.GetSourceLinguisticKnowledgeName(this);
			}
		}
		public uint SelectedTransliterationCandidateIndex
		{
			get
			{
				return iCandidateIteratorInvoker.GetSelectedTransliterationCandidateIndex(this);
			}
		}
		/// <summary>
		/// Returns another CandidateIterator, so transliteration candidates are read with the same
		/// members as this one. SelectedTransliterationCandidateIndex is read from this iterator,
		/// not from the returned one.
		/// </summary>
		public CandidateIterator TransliterationCandidates
		{
			get
			{
				return iCandidateIteratorInvoker.GetTransliterationCandidates(this);
			}
		}
		public new CandidateIterator Acquire()
		{
			return (CandidateIterator)base.Acquire();
		}
		internal CandidateIterator(Engine engine, void * reference) : base(engine, reference)
		{
		}
		static readonly ICandidateIteratorInvoker iCandidateIteratorInvoker = new ICandidateIteratorInvoker();
	}
}
