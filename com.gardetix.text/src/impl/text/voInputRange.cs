/*
 * Unmanaged array of range elements, given as a raw pointer and its element count.
 */
using com.gardetix.engine;


namespace com.gardetix.impl.text
{
  public unsafe struct voInputRange
  {
    public voInputRangeElement* elements;
    public uint count;
  };
}
