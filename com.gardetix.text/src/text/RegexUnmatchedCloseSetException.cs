/*
 * Thin exception class with forwarding constructors; when only a cause is supplied, it passes a
 * null message to System.Exception along with it.
 */
namespace com.gardetix.text
{
   
   
   public sealed class RegexUnmatchedCloseSetException : System.Exception
   {
      public RegexUnmatchedCloseSetException() : base()
         {}
      
      public RegexUnmatchedCloseSetException(string message) : base(message)
         {}
      
      public RegexUnmatchedCloseSetException(System.Exception cause) : base(null, cause)
         {}
      
      public RegexUnmatchedCloseSetException(string message, System.Exception cause) : base(message, cause)
         {}
   }
}
