/*
 * Delegate that returns a short y value for point index i.
 */
namespace com.gardetix.engine
{
  public delegate short GetShortY (uint i);
}
