/*
 * Holds one on/off switch stored as a byte, which gives a fixed one-byte field.
 */
using com.gardetix.engine;


namespace com.gardetix.impl.text
{
  public struct voLexiconInitializer
  {
    public byte enableWordRetrieval;
  }
}
