/*
 * Accentuation scheme values: strict is 0, lax is 1.
 */
namespace com.gardetix.impl.text
{
	public enum VO_ACCENTUATION_SCHEME
	{
		VO_STRICT_ACCENTUATION = 0,
		VO_LAX_ACCENTUATION = 1
	}
}
