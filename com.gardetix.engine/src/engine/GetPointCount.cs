/*
 * Delegate that takes no arguments and returns a point count as an unsigned integer.
 */
namespace com.gardetix.engine
{
  public delegate uint GetPointCount ();
}
