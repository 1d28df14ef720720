/*
 * Property id for a handwriting context, held as a native int.
 */
namespace com.gardetix.impl.text
{
	public enum VO_HANDWRITINGCONTEXT_PROP
	{
		VO_SPEED_QUALITY_COMPROMISE = 0x012C0000
	}
}
