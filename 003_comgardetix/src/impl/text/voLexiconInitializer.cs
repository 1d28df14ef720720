using com.gardetix.engine;
using com.gardetix.engine.prototype;


namespace com.gardetix.impl.text
{
  public struct voLexiconInitializer
  {
    /// <summary>
    /// Byte flag rather than bool, keeping a fixed one-byte layout.
    /// </summary>
    public byte enableWordRetrieval;
  }
}
