/*
 * Declares a callback that receives one string item through OnCompletion.
 */
namespace com.gardetix.configurationmanager
{
  public interface IStringListHandler
  {
    void OnCompletion (string item);
  }
}
