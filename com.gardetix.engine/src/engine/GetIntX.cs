/*
 * Delegate that returns an int x value for point index i.
 */
namespace com.gardetix.engine
{
  public delegate int GetIntX (uint i);
}
