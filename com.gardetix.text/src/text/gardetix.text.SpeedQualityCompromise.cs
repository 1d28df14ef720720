/*
 * Only the two extremes, 0 and 0xff, have names in this enum.
 */
using com.gardetix.engine;
using com.gardetix.impl;


namespace com.gardetix.text
{
  public enum SpeedQualityCompromise
  {
    MAXIMIZE_SPEED = 0x0,
    MAXIMIZE_QUALITY = 0xff,
  }
}
