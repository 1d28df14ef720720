/*
 * Exception type whose four constructors forward to System.Exception; the one taking only a cause
 * passes a null message along with it.
 */
namespace com.gardetix.text
{
   
   
   public sealed class RegexUnescapedOperatorException : System.Exception
   {
      public RegexUnescapedOperatorException() : base()
         {}
      
      public RegexUnescapedOperatorException(string message) : base(message)
         {}
      
      public RegexUnescapedOperatorException(System.Exception cause) : base(null, cause)
         {}
      
      public RegexUnescapedOperatorException(string message, System.Exception cause) : base(message, cause)
         {}
   }
}
