/*
 * Resource property ids for the name and the version.
 */
namespace com.gardetix.impl.text
{
	public enum VO_RESOURCE_PROP
	{
		VO_RESOURCE_NAME = 0x01330000,
		VO_RESOURCE_VERSION = 0x01330001
	}
}
