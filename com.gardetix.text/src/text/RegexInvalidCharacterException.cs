/*
 * Exception type with four forwarding constructors; the cause-only one passes a null message to
 * System.Exception along with the cause.
 */
namespace com.gardetix.text
{
   
   
   public sealed class RegexInvalidCharacterException : System.Exception
   {
      public RegexInvalidCharacterException() : base()
         {}
      
      public RegexInvalidCharacterException(string message) : base(message)
         {}
      
      public RegexInvalidCharacterException(System.Exception cause) : base(null, cause)
         {}
      
      public RegexInvalidCharacterException(string message, System.Exception cause) : base(message, cause)
         {}
   }
}
