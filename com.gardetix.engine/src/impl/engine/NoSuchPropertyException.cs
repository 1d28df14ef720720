/*
 * Defines a sealed exception type; sealing stops subclassing, so a catch on it matches only this
 * exact type.
 */
namespace com.gardetix.impl.engine
{
    using System;

    public sealed class NoSuchPropertyException : Exception
    {
        public NoSuchPropertyException() : base() {}

        public NoSuchPropertyException(string message) : base(message) {}

        /// <summary>
        /// Wraps a cause while passing a null message to the base.
        /// </summary>
        public NoSuchPropertyException(Exception cause) : base((String)null, cause) {}

        public NoSuchPropertyException(string message, Exception cause) : base(message, cause) {}
    }
}
