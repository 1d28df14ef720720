/*
 * Picks strict or lax accent handling; members take values 0 and 1 implicitly.
 */
using com.gardetix.engine;
using com.gardetix.impl;


namespace com.gardetix.text
{
  public enum AccentuationScheme
  {
    STRICT_ACCENTUATION,
    LAX_ACCENTUATION,
  }
}
