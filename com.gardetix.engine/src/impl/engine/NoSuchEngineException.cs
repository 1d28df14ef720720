/*
 * Defines a sealed Exception subclass adding no state, so callers can tell it apart only by its
 * type.
 */
namespace com.gardetix.impl.engine
{
    using System;

    public sealed class NoSuchEngineException : Exception
    {
        public NoSuchEngineException() : base() {}

        public NoSuchEngineException(string message) : base(message) {}

        public NoSuchEngineException(Exception cause) : base((String)null, cause) {}

        /// <summary>
        /// Both the message and the inner exception go unchanged to the base constructor.
        /// </summary>
        public NoSuchEngineException(string message, Exception cause) : base(message, cause) {}
    }
}
