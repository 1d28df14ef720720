/*
 * Type property indexes for handwriting contexts: limit 0, count 1.
 */
namespace com.gardetix.impl.text
{
	public enum VO_HANDWRITINGCONTEXT_TPROP
	{
		VO_USER_HWCTX_LIMIT = 0,
		VO_USER_HWCTX_COUNT = 1
	}
}
