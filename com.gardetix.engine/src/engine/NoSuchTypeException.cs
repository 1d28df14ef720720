/*
 * Declares a sealed exception whose constructors only forward their arguments to System.Exception.
 */
namespace com.gardetix.engine
{
    using System;

    public sealed class NoSuchTypeException : Exception
    {
        public NoSuchTypeException() : base() {}

        public NoSuchTypeException(string message) : base(message) {}

        /// <summary>
        /// The message is null, so Message reports the framework's default text for this type.
        /// </summary>
        public NoSuchTypeException(Exception cause) : base((String)null, cause) {}

        public NoSuchTypeException(string message, Exception cause) : base(message, cause) {}
    }
}
