/*
 * Native interface ids; the invokers' IFACE constants use 352, 353, 404 and 405 from this list to
 * look up native functions.
 */
namespace com.gardetix.impl.text
{
	public enum VO_TEXT_I
	{
		VO_ILexicalUnit = 350,
		VO_ILexicon = 351,
		VO_ISubsetKnowledge = 352,
		VO_IWordIterator = 353,
		VO_IRecognitionResult = 354,
		VO_ICandidateIterator = 355,
		VO_ISegmentIterator = 356,
		VO_IDigitalTextMatcher = 358,
		VO_IAlphabet = 400,
		VO_IRecognitionResultProvider = 401,
		VO_IDigitalInkTagger = 403,
		VO_ITagList = 404,
		VO_ITagIterator = 405
	}
}
