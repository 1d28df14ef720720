/*
 * Three 16-bit indices that locate one item by unit, component and item position.
 */
using com.gardetix.engine;


namespace com.gardetix.impl.text
{
  public struct voInputItemLocator
  {
    public short unitIndex;
    public short componentIndex;
    public short itemIndex;
  };
}
