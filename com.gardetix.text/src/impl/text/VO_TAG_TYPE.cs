/*
 * Tag kinds numbered 0 through 12 as native ints; -1 is not among them, which lets
 * ITagIteratorInvoker.GetType use it to mark failure.
 */
namespace com.gardetix.impl.text
{
	public enum VO_TAG_TYPE
	{
		VO_TAG_TEXT_LINE = 0,
		VO_TAG_TEXT_BLOCK = 1,
		VO_TAG_CORRECTION_BLOCK = 2,
		VO_TAG_ERASURE = 3,
		VO_TAG_ERASED_TEXT = 4,
		VO_TAG_STRIKETHROUGH = 5,
		VO_TAG_DOUBLE_STRIKETHROUGH = 6,
		VO_TAG_CROSS_OUT = 7,
		VO_TAG_SCRATCH_OUT = 8,
		VO_TAG_INSERTED_TEXT = 9,
		VO_TAG_MISSING_PEN_LIFT = 10,
		VO_TAG_EMPHASIZED_CHARACTER = 11,
		VO_TAG_TEXT_COLUMN = 12
	}
}
