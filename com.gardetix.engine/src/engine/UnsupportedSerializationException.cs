using System;

namespace com.gardetix.engine
{
    /*
       UnsupportedSerializationException is a runtime exception raised when serialization is unsupported.
     */
    public sealed class UnsupportedSerializationException : Exception
    {
        /*
          Create a UnsupportedSerializationException.
         */
        public UnsupportedSerializationException()
            : base()
        {
        }

        /*
          Create a UnsupportedSerializationException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public UnsupportedSerializationException(string message)
            : base(message)
        {
        }

        /*
          Create a UnsupportedSerializationException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public UnsupportedSerializationException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a UnsupportedSerializationException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public UnsupportedSerializationException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
