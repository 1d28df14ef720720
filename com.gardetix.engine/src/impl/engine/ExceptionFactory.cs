/*
 * Builds exceptions from integer error codes using a static code-to-type table that Register
 * fills. Each Create overload instantiates the registered type through Activator with a matching
 * constructor argument list. An unregistered code gives a plain Exception whose message carries
 * the code.
 */
using System;
using System.Collections.Generic;

namespace com.gardetix.impl.engine
{
	public sealed class ExceptionFactory
	{
		public static Exception Create(int code)
		{
			Type clazz;
			if (registry.TryGetValue(code, out clazz))
				return Activator.CreateInstance(clazz) as Exception;
			return new Exception("Unknown exception with code " + code);
		}

		public static Exception Create(int code, string message)
		{
			Type clazz;
			if (registry.TryGetValue(code, out clazz))
				return Activator.CreateInstance(clazz, new object[]{message}) as Exception;
			// For example, code 12 with message "bad" gives "Unknown exception with code 12 -
			// bad".
			return new Exception("Unknown exception with code " + code + " - " + message);
		}

		internal static Exception Create(int code, Exception cause)
		{
			Type clazz;
			if (registry.TryGetValue(code, out clazz))
				return Activator.CreateInstance(clazz, new object[]{null, cause}) as Exception;
			return new Exception("Unknown exception with code " + code, cause);
		}

		internal static Exception Create(int code, string message, Exception cause)
		{
			Type clazz;
			if (registry.TryGetValue(code, out clazz))
				return Activator.CreateInstance(clazz, new object[]{message, cause}) as Exception;
			return new Exception("Unknown exception with code " + code + " - " + message, cause);
		}

		public static void Register(int code, Type type)
		{
			if (type == null)
				throw new NullReferenceException("invalid type: null it not allowed");
			if (!typeof(Exception).IsAssignableFrom(type))
				throw new ArgumentException("invalid type: only derived types of Exception are allowed");
			// Registering the same code again replaces the earlier type.
			registry[code] = type;
		}

		private const int INITIAL_SIZE = 64;
		private static readonly Dictionary<int, Type> registry = new Dictionary<int, Type>(INITIAL_SIZE);

		private ExceptionFactory() { /* utility class */ }
	}
}
