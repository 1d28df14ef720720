/*
 * Thin exception class; each constructor forwards to System.Exception, and the cause-only overload
 * passes a null message with the cause.
 */
namespace com.gardetix.text
{
   
   
   public sealed class RegexSubExpImbalanceException : System.Exception
   {
      public RegexSubExpImbalanceException() : base()
         {}
      
      public RegexSubExpImbalanceException(string message) : base(message)
         {}
      
      public RegexSubExpImbalanceException(System.Exception cause) : base(null, cause)
         {}
      
      public RegexSubExpImbalanceException(string message, System.Exception cause) : base(message, cause)
         {}
   }
}
