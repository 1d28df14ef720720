/*
 * Registers the text module's engine object classes and exception classes with the shared
 * factories, keyed by numeric ids from VO_TEXT_T and VO_TEXT_ERR. The work sits in the static
 * constructor, which the runtime runs once, before the first access to a static member. Calling
 * the empty Initialize forces that to happen. The class cannot be instantiated from outside.
 */
namespace com.gardetix.impl.text
{
	using com.gardetix.engine;
	using com.gardetix.impl.engine;
	using com.gardetix.text;

	public sealed class ServiceInitializer
	{
		/// <summary>
		/// Has no body: its only effect is to trigger the static constructor on first call, and
		/// later calls do nothing.
		/// </summary>
		public static void  Initialize()
		{
		}

		/// <summary>
		/// Private, so the class serves only as a holder for its static constructor.
		/// </summary>
		private  ServiceInitializer()
		{
		}

		/// <summary>
		/// Runs once per application domain; each Register call pairs a native type id, cast to
		/// int, with the managed class that stands for it.
		/// </summary>
		static ServiceInitializer()
		{
			// The ids come from VO_TEXT_T, the same list ITagListInvoker relies on when it wraps
			// native pointers through EngineObjectFactory.Create.
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_HandwritingContext, typeof(HandwritingContext));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_Recognizer, typeof(Recognizer));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_StructuredInputRecognizer, typeof(StructuredInputRecognizer));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_DigitalTextMatcher, typeof(DigitalTextMatcher));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_Resource, typeof(Resource));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_AlphabetKnowledge, typeof(AlphabetKnowledge));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_CursiveAlphabetKnowledge, typeof(CursiveAlphabetKnowledge));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_HandPrintedAlphabetKnowledge, typeof(HandPrintedAlphabetKnowledge));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_IsolatedAlphabetKnowledge, typeof(IsolatedAlphabetKnowledge));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_LinguisticKnowledge, typeof(LinguisticKnowledge));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_LexicalUnit, typeof(LexicalUnit));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_Lexicon, typeof(Lexicon));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_Grammar, typeof(Grammar));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_SubsetKnowledge, typeof(SubsetKnowledge));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_Archive, typeof(Archive));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_WordIterator, typeof(WordIterator));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_RecognitionResult, typeof(RecognitionResult));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_CandidateIterator, typeof(CandidateIterator));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_SegmentIterator, typeof(SegmentIterator));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_DigitalInkTagger, typeof(DigitalInkTagger));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_TagList, typeof(TagList));
			EngineObjectFactory.Register((int) VO_TEXT_T.VO_TagIterator, typeof(TagIterator));
			// Native text error codes from VO_TEXT_ERR are paired with exception classes in
			// ExceptionFactory.
			ExceptionFactory.Register((int) VO_TEXT_ERR.VO_MISSING_ALPHABET_KNOWLEDGE, typeof(MissingAlphabetKnowledgeException));
			ExceptionFactory.Register((int) VO_TEXT_ERR.VO_MISSING_SOURCE, typeof(MissingSourceException));
			ExceptionFactory.Register((int) VO_TEXT_ERR.VO_CHAR_STROKE_LIMIT_EXCEEDED, typeof(CharStrokeLimitExceededException));
			ExceptionFactory.Register((int) VO_TEXT_ERR.VO_REGEX_SUBEXP_IMBALANCE, typeof(RegexSubExpImbalanceException));
			ExceptionFactory.Register((int) VO_TEXT_ERR.VO_REGEX_UNMATCHED_OPEN_SET, typeof(RegexUnmatchedOpenSetException));
			ExceptionFactory.Register((int) VO_TEXT_ERR.VO_REGEX_UNMATCHED_OPEN_REF, typeof(RegexUnmatchedOpenRefException));
			ExceptionFactory.Register((int) VO_TEXT_ERR.VO_REGEX_TRAILING_ESCAPE, typeof(RegexTrailingEscapeException));
			ExceptionFactory.Register((int) VO_TEXT_ERR.VO_REGEX_INVALID_CHARACTER, typeof(RegexInvalidCharacterException));
			ExceptionFactory.Register((int) VO_TEXT_ERR.VO_REGEX_INVALID_REFERENCE, typeof(RegexInvalidReferenceException));
			ExceptionFactory.Register((int) VO_TEXT_ERR.VO_REGEX_UNMATCHED_CLOSE_SET, typeof(RegexUnmatchedCloseSetException));
			ExceptionFactory.Register((int) VO_TEXT_ERR.VO_REGEX_UNMATCHED_CLOSE_REF, typeof(RegexUnmatchedCloseRefException));
			ExceptionFactory.Register((int) VO_TEXT_ERR.VO_REGEX_UNESCAPED_OPERATOR, typeof(RegexUnescapedOperatorException));
			ExceptionFactory.Register((int) VO_TEXT_ERR.VO_INPUT_LIMIT_EXCEEDED, typeof(InputLimitExceededException));
		}
	}
}
