using System;

namespace com.gardetix.engine
{
    /*
       InvalidCertificateException is a runtime exception raised
       whenever the Engine can not be created from the given certificate.
     */
    public sealed class InvalidCertificateException : Exception
    {
        /*
          Create a InvalidCertificateException.
         */
        public InvalidCertificateException()
            : base()
        {
        }

        /*
          Create a InvalidCertificateException.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.
         */
        public InvalidCertificateException(string message)
            : base(message)
        {
        }

        /*
          Create a InvalidCertificateException.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public InvalidCertificateException(Exception cause)
            : base(null, cause)
        {
        }

        /*
          Create a InvalidCertificateException with the specified detail message and cause.

          param message The detail message.
                        The detail message is saved for later retrieval by the Message property.

          param cause The cause. A null value is permitted, and indicates that the cause is nonexistent or unknown.
         */
        public InvalidCertificateException(string message, Exception cause)
            : base(message, cause)
        {
        }
    }
}
