/*
 * Declares a sealed exception that carries only what System.Exception already stores.
 */
namespace com.gardetix.impl.engine
{
    using System;

    public sealed class NoSuchObjectException : Exception
    {
        /// <summary>
        /// Leaves both message and inner exception unset, so Message returns the default text.
        /// </summary>
        public NoSuchObjectException() : base() {}

        public NoSuchObjectException(string message) : base(message) {}

        public NoSuchObjectException(Exception cause) : base((String)null, cause) {}

        public NoSuchObjectException(string message, Exception cause) : base(message, cause) {}
    }
}
