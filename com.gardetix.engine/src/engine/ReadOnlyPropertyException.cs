using System;

namespace com.gardetix.engine
{
    /*
      ReadOnlyPropertyException is a runtime exception raised whenever
      the specified key references a read only property.
     */
    public sealed class ReadOnlyPropertyException : Exception
    {
        /*
          Create a ReadOnlyPropertyException.
         */
        public ReadOnlyPropertyException()
            : base()
        {
        }

        /*
          Create a ReadOnlyPropertyException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public ReadOnlyPropertyException(string message)
            : base(message)
        {
        }

        /*
          Create a ReadOnlyPropertyException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public ReadOnlyPropertyException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a ReadOnlyPropertyException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public ReadOnlyPropertyException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
