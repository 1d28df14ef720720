/*
 * Constructors only forward message and cause to System.Exception; the cause-only one passes null
 * as the message, and there are no other members.
 */
namespace com.gardetix.text
{
   
   
   public sealed class RegexUnmatchedOpenSetException : System.Exception
   {
      public RegexUnmatchedOpenSetException() : base()
         {}
      
      public RegexUnmatchedOpenSetException(string message) : base(message)
         {}
      
      public RegexUnmatchedOpenSetException(System.Exception cause) : base(null, cause)
         {}
      
      public RegexUnmatchedOpenSetException(string message, System.Exception cause) : base(message, cause)
         {}
   }
}
