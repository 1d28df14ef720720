using System;

namespace com.gardetix.engine
{
    /*
      RuntimeErrorException is a runtime exception raised when a functional error occurred.
     */
    public sealed class RuntimeErrorException : Exception
    {
        /*
          Create a RuntimeErrorException.
         */
        public RuntimeErrorException()
            : base()
        {
        }

        /*
          Create a RuntimeErrorException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public RuntimeErrorException(string message)
            : base(message)
        {
        }

        /*
          Create a RuntimeErrorException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public RuntimeErrorException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a RuntimeErrorException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public RuntimeErrorException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
