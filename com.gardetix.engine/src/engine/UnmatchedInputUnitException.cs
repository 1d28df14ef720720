using System;

namespace com.gardetix.engine
{
    /*
      UnmatchedInputUnitException is a runtime exception raised when a path is incompatible with the provided input units.
     */
    public sealed class UnmatchedInputUnitException : Exception
    {
        /*
          Create a UnmatchedInputUnitException.
         */
        public UnmatchedInputUnitException()
            : base()
        {
        }

        /*
          Create a UnmatchedInputUnitException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public UnmatchedInputUnitException(string message)
            : base(message)
        {
        }

        /*
          Create a UnmatchedInputUnitException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public UnmatchedInputUnitException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a UnmatchedInputUnitException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public UnmatchedInputUnitException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
