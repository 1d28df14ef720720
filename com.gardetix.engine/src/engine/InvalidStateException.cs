using System;

namespace com.gardetix.engine
{
    /*
      InvalidStateException is a runtime exception raised when
      a method invocation can not be performed when the object is in this particular state.
     */
    public sealed class InvalidStateException : Exception
    {
        /*
          Create a InvalidStateException.
         */
        public InvalidStateException()
            : base()
        {
        }

        /*
          Create a InvalidStateException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public InvalidStateException(string message)
            : base(message)
        {
        }

        /*
          Create a InvalidStateException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public InvalidStateException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a InvalidStateException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public InvalidStateException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
