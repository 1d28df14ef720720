using System;

namespace com.gardetix.engine
{
    /*
      InternalErrorException is a runtime exception raised when an internal error occurred.
     */
    public sealed class InternalErrorException : Exception
    {
        /*
          Create a InternalErrorException.
         */
        public InternalErrorException()
            : base()
        {
        }

        /*
          Create a InternalErrorException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public InternalErrorException(string message)
            : base(message)
        {
        }

        /*
          Create a InternalErrorException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public InternalErrorException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a InternalErrorException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public InternalErrorException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
