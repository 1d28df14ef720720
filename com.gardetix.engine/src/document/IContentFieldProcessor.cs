/*
 * Declares an engine object that processes a field object, with or without a Progress.
 */
using com.gardetix.engine;

namespace com.gardetix.document
{
  public interface IContentFieldProcessor
    : IEngineObject
  {
    void Process (EngineObject field);

    void Process (EngineObject field, Progress progress);
  }
}
