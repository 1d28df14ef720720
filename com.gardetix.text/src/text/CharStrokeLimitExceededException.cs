/*
 * Exception type with the four standard constructors; the cause-only form passes a null message,
 * so .NET supplies its default message text.
 */
using System;

namespace com.gardetix.text
{
	public sealed class CharStrokeLimitExceededException : Exception
	{
		public CharStrokeLimitExceededException() : base()
		{
		}
		public CharStrokeLimitExceededException(String message) : base(message)
		{
		}
		public CharStrokeLimitExceededException(Exception cause) : base((String)null, cause)
		{
		}
		public CharStrokeLimitExceededException(String message, Exception cause) : base(message, cause)
		{
		}
	}
}
