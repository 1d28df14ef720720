/*
 * Delegate that returns a float x value for point index i.
 */
namespace com.gardetix.engine
{
  public delegate float GetFloatX (uint i);
}
