/*
 * Exposes how many symbols an alphabet has and returns a symbol by index.
 */
using System;

using com.gardetix.engine;
using com.gardetix.impl;
using com.gardetix.impl.text;


namespace com.gardetix.text
{
  public interface IAlphabet : IEngineObject, IDisposable
  {
    uint SymbolCount
    {
      get;
    }
    string GetSymbolAt(uint index);
    /// <summary>
    /// Returns the same symbol as bytes encoded in the given charset.
    /// </summary>
    byte[] GetSymbolAt(uint index, Charset charset);

  }
}
