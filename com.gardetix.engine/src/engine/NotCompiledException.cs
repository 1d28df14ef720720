using System;

namespace com.gardetix.engine
{
    /*
      NotCompiledException is a runtime exception raised when a method is used but the lexicon is not compiled.
     */
    public sealed class NotCompiledException : Exception
    {
        /*
          Create a NotCompiledException.
         */
        public NotCompiledException()
            : base()
        {
        }

        /*
          Create a NotCompiledException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public NotCompiledException(string message)
            : base(message)
        {
        }

        /*
          Create a NotCompiledException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public NotCompiledException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a NotCompiledException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public NotCompiledException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
