/*
 * Delegate that returns a short x value for point index i.
 */
namespace com.gardetix.engine
{
  public delegate short GetShortX (uint i);
}
