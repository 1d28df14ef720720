/*
 * Delegate that returns a float y value for point index i.
 */
namespace com.gardetix.engine
{
  public delegate float GetFloatY (uint i);
}
