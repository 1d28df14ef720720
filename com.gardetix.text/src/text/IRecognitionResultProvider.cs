/*
 * Produces a recognition result, and one overload chooses whether partial matches are enabled.
 */
using System;

using com.gardetix.engine;
using com.gardetix.impl;


namespace com.gardetix.text
{
  public interface IRecognitionResultProvider : IEngineObject, IDisposable
  {
    RecognitionResult GetResult();
    RecognitionResult GetResult(bool enablePartialMatches);

  }
}
