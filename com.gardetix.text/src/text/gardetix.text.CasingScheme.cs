/*
 * Three casing choices, implicitly numbered 0, 1 and 2 in declaration order.
 */
using com.gardetix.engine;
using com.gardetix.impl;


namespace com.gardetix.text
{
  public enum CasingScheme
  {
    STRICT_CASE,
    LEGACY_CASE,
    LAX_CASE,
  }
}
