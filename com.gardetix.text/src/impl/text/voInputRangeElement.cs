/*
 * A span of input marked by the locators of its first and last item.
 */
using com.gardetix.engine;


namespace com.gardetix.impl.text
{
  public struct voInputRangeElement
  {
    public voInputItemLocator first;
    public voInputItemLocator last;
  };
}
