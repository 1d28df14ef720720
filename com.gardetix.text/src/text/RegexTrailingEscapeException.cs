/*
 * Holds no data of its own; its constructors forward message and cause to System.Exception, with
 * null as the message for the cause-only form.
 */
namespace com.gardetix.text
{
   
   
   public sealed class RegexTrailingEscapeException : System.Exception
   {
      public RegexTrailingEscapeException() : base()
         {}
      
      public RegexTrailingEscapeException(string message) : base(message)
         {}
      
      public RegexTrailingEscapeException(System.Exception cause) : base(null, cause)
         {}
      
      public RegexTrailingEscapeException(string message, System.Exception cause) : base(message, cause)
         {}
   }
}
