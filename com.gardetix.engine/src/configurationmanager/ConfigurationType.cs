/*
 * Enumerates configuration kinds with fixed integer values, from UNTYPED at 0 to ANALYZER at 5.
 */
namespace com.gardetix.configurationmanager
{
  public enum ConfigurationType
  {
    UNTYPED = 0,  TEXT = 1,  SHAPE = 2,  MATH = 3,  MUSIC = 4,  ANALYZER = 5
  }
}
