using System;

namespace com.gardetix.engine
{
    /*
      LimitExceededException is a runtime exception raised when a limit is exceeded.
     */
    public sealed class LimitExceededException : Exception
    {
        /*
          Create a LimitExceededException.
         */
        public LimitExceededException()
            : base()
        {
        }

        /*
          Create a LimitExceededException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public LimitExceededException(string message)
            : base(message)
        {
        }

        /*
          Create a LimitExceededException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public LimitExceededException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a LimitExceededException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public LimitExceededException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
