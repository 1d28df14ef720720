using System;

namespace com.gardetix.engine
{
    /*
      InvalidObjectException is a runtime exception raised when the object provided as an argument is not valid.
     */
    public sealed class InvalidObjectException : Exception
    {
        /*
          Create a InvalidObjectException.
         */
        public InvalidObjectException()
            : base()
        {
        }

        /*
          Create a InvalidObjectException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public InvalidObjectException(string message)
            : base(message)
        {
        }

        /*
          Create a InvalidObjectException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public InvalidObjectException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a InvalidObjectException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public InvalidObjectException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
