/*
 * Carries nothing beyond System.Exception; its constructors forward message and cause, and the
 * cause-only constructor passes a null message with the cause.
 */
namespace com.gardetix.text
{
   
   
   public sealed class RegexUnmatchedCloseRefException : System.Exception
   {
      public RegexUnmatchedCloseRefException() : base()
         {}
      
      public RegexUnmatchedCloseRefException(string message) : base(message)
         {}
      
      public RegexUnmatchedCloseRefException(System.Exception cause) : base(null, cause)
         {}
      
      public RegexUnmatchedCloseRefException(string message, System.Exception cause) : base(message, cause)
         {}
   }
}
