/*
 * Declares an engine object that holds attached objects: a count, lookup by index, attach and
 * detach.
 */
namespace com.gardetix.engine
{
  public interface IAttachTarget
    : IEngineObject
  {
    uint AttachedCount { get; }

    EngineObject GetAttachedAt (uint index);

    void Attach (EngineObject obj);

    void Detach (EngineObject obj);
  }
}
