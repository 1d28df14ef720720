/*
 * Exception type that adds no members; each constructor forwards to System.Exception, with a null
 * message for the cause-only overload.
 */
namespace com.gardetix.text
{
   
   
   public sealed class RegexUnmatchedOpenRefException : System.Exception
   {
      public RegexUnmatchedOpenRefException() : base()
         {}
      
      public RegexUnmatchedOpenRefException(string message) : base(message)
         {}
      
      public RegexUnmatchedOpenRefException(System.Exception cause) : base(null, cause)
         {}
      
      public RegexUnmatchedOpenRefException(string message, System.Exception cause) : base(message, cause)
         {}
   }
}
