/*
 * Two ends of a scale: 0 for speed, 0xFF (255) for quality.
 */
namespace com.gardetix.impl.text
{
	public enum VO_SPEED_QUALITY_COMPROMISE
	{
		VO_MAXIMIZE_SPEED = 0,
		VO_MAXIMIZE_QUALITY = 0xFF
	}
}
