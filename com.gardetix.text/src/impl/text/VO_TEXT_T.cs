/*
 * Native type ids of text engine objects; ServiceInitializer casts most of them to int and
 * registers a managed class for each with EngineObjectFactory. The ids are not contiguous: 302,
 * 305 and 316 are absent.
 */
namespace com.gardetix.impl.text
{
	public enum VO_TEXT_T
	{
		VO_HandwritingContext = 300,
		VO_Recognizer = 301,
		VO_StructuredInputRecognizer = 303,
		VO_TextRecognizer = 304,
		VO_DigitalTextMatcher = 306,
		VO_Resource = 307,
		VO_AlphabetKnowledge = 308,
		VO_CursiveAlphabetKnowledge = 309,
		VO_HandPrintedAlphabetKnowledge = 310,
		VO_IsolatedAlphabetKnowledge = 311,
		VO_LinguisticKnowledge = 312,
		VO_Vocabulary = 313,
		VO_LexicalUnit = 314,
		VO_Lexicon = 315,
		VO_Grammar = 317,
		VO_SubsetKnowledge = 318,
		VO_Archive = 319,
		VO_WordIterator = 320,
		VO_RecognitionResult = 321,
		VO_CandidateIterator = 322,
		VO_SegmentIterator = 323,
		VO_DigitalInkTagger = 324,
		VO_TagList = 325,
		VO_TagIterator = 326
	}
}
