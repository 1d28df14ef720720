using System;

namespace com.gardetix.engine
{
    /*
       InvalidVersionException is a runtime exception raised by
       the Engine.Create() method whenever the native side is not compatible with this version.
     */
    public sealed class InvalidVersionException : Exception
    {
        /*
          Create a InvalidVersionException.
         */
        public InvalidVersionException()
            : base()
        {
        }

        /*
          Create a InvalidVersionException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public InvalidVersionException(string message)
            : base(message)
        {
        }

        /*
          Create a InvalidVersionException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public InvalidVersionException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a InvalidVersionException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public InvalidVersionException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
