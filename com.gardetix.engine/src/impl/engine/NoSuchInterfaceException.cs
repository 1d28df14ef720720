/*
 * Holds a sealed exception type; each constructor hands its arguments directly to Exception.
 */
namespace com.gardetix.impl.engine
{
    using System;

    public sealed class NoSuchInterfaceException : Exception
    {
        public NoSuchInterfaceException() : base() {}

        public NoSuchInterfaceException(string message) : base(message) {}

        /// <summary>
        /// The cast gives null a type so the two-argument (string, Exception) base constructor is
        /// called.
        /// </summary>
        public NoSuchInterfaceException(Exception cause) : base((String)null, cause) {}

        public NoSuchInterfaceException(string message, Exception cause) : base(message, cause) {}
    }
}
