/*
 * Exception type with the four standard constructors; passing only a cause leaves the message
 * null, so .NET's default text is used.
 */
using System;

namespace com.gardetix.text
{
	public sealed class InputLimitExceededException : Exception
	{
		public InputLimitExceededException() : base()
		{
		}
		public InputLimitExceededException(String message) : base(message)
		{
		}
		public InputLimitExceededException(Exception cause) : base((String)null, cause)
		{
		}
		public InputLimitExceededException(String message, Exception cause) : base(message, cause)
		{
		}
	}
}
