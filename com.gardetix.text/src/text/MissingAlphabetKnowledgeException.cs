/*
 * Exception with no fields of its own; its four constructors forward message and cause to
 * System.Exception, and the cause-only form passes a null message.
 */
namespace com.gardetix.text
{
   
   
   public sealed class MissingAlphabetKnowledgeException : System.Exception
   {
      public MissingAlphabetKnowledgeException() : base()
         {}
      
      public MissingAlphabetKnowledgeException(string message) : base(message)
         {}
      
      public MissingAlphabetKnowledgeException(System.Exception cause) : base(null, cause)
         {}
      
      public MissingAlphabetKnowledgeException(string message, System.Exception cause) : base(message, cause)
         {}
   }
}
