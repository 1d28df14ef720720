using System;

namespace com.gardetix.engine
{
    /*
       PrematureEndOfDataException is a runtime exception raised when the data stream is empty
       or when end of data comes before the entire input has been processed.
     */
    public sealed class PrematureEndOfDataException : Exception
    {
        /*
          Create a PrematureEndOfDataException.
         */
        public PrematureEndOfDataException()
            : base()
        {
        }

        /*
          Create a PrematureEndOfDataException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public PrematureEndOfDataException(string message)
            : base(message)
        {
        }

        /*
          Create a PrematureEndOfDataException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public PrematureEndOfDataException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a PrematureEndOfDataException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public PrematureEndOfDataException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
