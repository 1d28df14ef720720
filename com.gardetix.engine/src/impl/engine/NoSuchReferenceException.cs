/*
 * Declares a sealed exception whose four constructors mirror those of System.Exception.
 */
namespace com.gardetix.impl.engine
{
    using System;

    public sealed class NoSuchReferenceException : Exception
    {
        public NoSuchReferenceException() : base() {}

        /// <summary>
        /// Sets only the message, so InnerException stays null.
        /// </summary>
        public NoSuchReferenceException(string message) : base(message) {}

        public NoSuchReferenceException(Exception cause) : base((String)null, cause) {}

        public NoSuchReferenceException(string message, Exception cause) : base(message, cause) {}
    }
}
