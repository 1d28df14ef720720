/*
 * Supplies a sealed exception type with the four usual Exception constructors and nothing else.
 */
namespace com.gardetix.impl.engine
{
    using System;

    public sealed class NoSuchConstructorException : Exception
    {
        public NoSuchConstructorException() : base() {}

        public NoSuchConstructorException(string message) : base(message) {}

        /// <summary>
        /// Only the inner exception is kept; no message is set, so Message falls back to default
        /// text.
        /// </summary>
        public NoSuchConstructorException(Exception cause) : base((String)null, cause) {}

        public NoSuchConstructorException(string message, Exception cause) : base(message, cause) {}
    }
}
