/*
 * Plain exception type whose constructors only forward to System.Exception; the cause-only
 * constructor leaves the message null.
 */
namespace com.gardetix.text
{
   
   
   public sealed class MissingSourceException : System.Exception
   {
      public MissingSourceException() : base()
         {}
      
      public MissingSourceException(string message) : base(message)
         {}
      
      public MissingSourceException(System.Exception cause) : base(null, cause)
         {}
      
      public MissingSourceException(string message, System.Exception cause) : base(message, cause)
         {}
   }
}
