/*
 * Lexicon property ids for word count and maximum word length.
 */
namespace com.gardetix.impl.text
{
	public enum VO_LEX_PROP
	{
		VO_WORD_COUNT = 0x013B0000,
		VO_MAX_WORD_LENGTH = 0x013B0001
	}
}
