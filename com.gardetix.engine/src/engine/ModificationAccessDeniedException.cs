using System;

namespace com.gardetix.engine
{
    /*
       ModificationAccessDeniedException is a runtime exception raised when a modification is denied.
     */
    public sealed class ModificationAccessDeniedException : Exception
    {
        /*
          Create a ModificationAccessDeniedException.
         */
        public ModificationAccessDeniedException()
            : base()
        {
        }

        /*
          Create a ModificationAccessDeniedException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public ModificationAccessDeniedException(string message)
            : base(message)
        {
        }

        /*
          Create a ModificationAccessDeniedException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public ModificationAccessDeniedException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a ModificationAccessDeniedException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public ModificationAccessDeniedException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
