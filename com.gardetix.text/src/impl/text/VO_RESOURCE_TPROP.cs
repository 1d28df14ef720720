/*
 * Type property indexes for resources: limit 0, count 1.
 */
namespace com.gardetix.impl.text
{
	public enum VO_RESOURCE_TPROP
	{
		VO_USER_RES_LIMIT = 0,
		VO_USER_RES_COUNT = 1
	}
}
