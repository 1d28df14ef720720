/*
 * Casing scheme values: strict is 0, legacy 1, lax 2.
 */
namespace com.gardetix.impl.text
{
	public enum VO_CASING_SCHEME
	{
		VO_STRICT_CASE = 0,
		VO_LEGACY_CASE = 1,
		VO_LAX_CASE = 2
	}
}
