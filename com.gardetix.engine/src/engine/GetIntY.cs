/*
 * Delegate that returns an int y value for point index i.
 */
namespace com.gardetix.engine
{
  public delegate int GetIntY (uint i);
}
