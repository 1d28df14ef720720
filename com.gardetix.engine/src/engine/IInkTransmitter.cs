/*
 * Declares an engine object that emits its ink to an IInput receiver and exposes its strokes and
 * their coordinates as floats.
 */
namespace com.gardetix.engine
{
  public interface IInkTransmitter
    : IEngineObject
  {
    void Emit (IInput receiver);

    int GetStrokeCount ();

    int GetPointCount (int strokeIndex);

    float[] GetXValuesAsFloat (int strokeIndex, int valueOffset, int valueCount);

    float[] GetYValuesAsFloat (int strokeIndex, int valueOffset, int valueCount);
  }
}
