namespace com.gardetix.engine
{
  /// <summary>
  /// Object whose compiled state can be built or dropped, optionally reporting progress.
  /// </summary>
  public interface ICompilable
    : IEngineObject
  {
    bool Compiled { get; }

    void Compile ();

    void Compile (Progress progress);

    void Decompile ();

    void Decompile (Progress progress);
  }
}
