/*
 * Declares a disposable object tied to an Engine that exposes a raw native pointer.
 */
using System;

namespace com.gardetix.engine
{
  public unsafe interface IEngineObject
    : IDisposable
  {
    Engine Engine { get; }

    void* NativeReference { get; }
  }
}
