/*
 * Provides a sealed exception type that adds no fields, properties or methods to Exception.
 */
namespace com.gardetix.impl.engine
{
    using System;

    public sealed class TypeNotConcreteException : Exception
    {
        public TypeNotConcreteException() : base() {}
        
        public TypeNotConcreteException(string message) : base(message) {}
        
        public TypeNotConcreteException(Exception cause) : base((String)null, cause) {}
        
        /// <summary>
        /// Keeps both a message and the inner cause, which callers can read through InnerException.
        /// </summary>
        public TypeNotConcreteException(string message, Exception cause) : base(message, cause) {}
    }
}
