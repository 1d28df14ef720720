/*
 * Bit flags for a candidate that combine with bitwise OR, so OMITTED|PARTIAL equals 0x81.
 */
using System;

using com.gardetix.engine;
using com.gardetix.impl;


namespace com.gardetix.text
{
  [Flags]
  public enum CandidateFlags
  {
    NONE = 0x0,
    OMITTED = 0x1,
    SUPERFLUOUS = 0x2,
    SUBSTITUTED = 0x4,
    UNKNOWN = 0x8,
    ERASED = 0x10,
    EMPHASIZED = 0x20,
    OUT_OF_LEXICON = 0x40,
    PARTIAL = 0x80,
  }
}
