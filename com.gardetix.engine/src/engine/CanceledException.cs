using System;

namespace com.gardetix.engine
{
    /*
      CanceledException is a runtime exception raised when an operation is canceled.
     */
    public sealed class CanceledException : Exception
    {
        /*
          Create a CanceledException.
         */
        public CanceledException()
            : base()
        {
        }

        /*
          Create a CanceledException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public CanceledException(string message)
            : base(message)
        {
        }

        /*
          Create a CanceledException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public CanceledException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a CanceledException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public CanceledException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
