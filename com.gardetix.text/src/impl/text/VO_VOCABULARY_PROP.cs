/*
 * Vocabulary property ids; the values are spaced, and 0x01390002 is not listed.
 */
namespace com.gardetix.impl.text
{
	public enum VO_VOCABULARY_PROP
	{
		VO_FREQUENCY_SCALE = 0x01390000,
		VO_RESERVED_RECOGNITION_PATHS = 0x01390001,
		VO_RECOGNITION_PATH_LIMIT = 0x01390003,
		VO_CASING_SCHEME = 0x01390004,
		VO_ACCENTUATION_SCHEME = 0x01390005
	}
}
