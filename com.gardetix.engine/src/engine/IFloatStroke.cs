/*
 * Declares a stroke whose point coordinates are read as floats by index.
 */
namespace com.gardetix.engine
{
  public interface IFloatStroke
    : IStroke
  {
    float GetX (int i);

    float GetY (int i);
  }
}
