/*
 * Adds no members beyond constructors that forward message and cause to System.Exception, passing
 * a null message when only a cause is given.
 */
namespace com.gardetix.text
{
   
   
   public sealed class RegexInvalidReferenceException : System.Exception
   {
      public RegexInvalidReferenceException() : base()
         {}
      
      public RegexInvalidReferenceException(string message) : base(message)
         {}
      
      public RegexInvalidReferenceException(System.Exception cause) : base(null, cause)
         {}
      
      public RegexInvalidReferenceException(string message, System.Exception cause) : base(message, cause)
         {}
   }
}
