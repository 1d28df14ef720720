using System;

namespace com.gardetix.engine
{
    /*
       NoSuchElementException is a runtime exception raised when an element is not present.
     */
    public sealed class NoSuchElementException : Exception
    {
        /*
          Create a NoSuchElementException.
         */
        public NoSuchElementException()
            : base()
        {
        }

        /*
          Create a NoSuchElementException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public NoSuchElementException(string message)
            : base(message)
        {
        }

        /*
          Create a NoSuchElementException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public NoSuchElementException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a NoSuchElementException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public NoSuchElementException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
