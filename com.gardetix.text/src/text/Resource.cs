/*
 * Base for named, versioned engine resources. Name and Version are native properties read and
 * written by numeric key: the name as a UTF-8 voString, the version as a 4-byte uint. Static
 * methods read and write a per-engine user limit and read the user count under one type key, using
 * index 0 and 1. The static constructor calls ServiceInitializer.Initialize before any static
 * member or instance is used.
 */
using System;
using System.Runtime.InteropServices;

using com.gardetix.impl.engine;

using Charset = com.gardetix.engine.Charset;
using Engine = com.gardetix.engine.Engine;
using EngineObject = com.gardetix.engine.EngineObject;
using InvalidObjectException = com.gardetix.engine.InvalidObjectException;
using System.Text.RegularExpressions;
using System.Text;
using com.gardetix.impl.text;

namespace com.gardetix.text
{
	public unsafe abstract class Resource : EngineObject
	{
		public const int DEFAULT_USER_LIMIT = 128;
		public static uint GetUserLimit(Engine engine)
		{
			if(null == engine)
			{
				throw new NullReferenceException("invald engine: null is not allowed");
			}
			uint result;
			Library.GetTypeProperty(engine.NativeReference, 307, 0, &result, 4);
			return result;
		}
		public static void SetUserLimit(Engine engine, uint limit)
		{
			if(null == engine)
			{
				throw new NullReferenceException("invald engine: null is not allowed");
			}
			uint nativeValue = limit;
			Library.SetTypeProperty(engine.NativeReference, 307, 0, &nativeValue, 4);
		}
		public static void ResetUserLimit(Engine engine)
		{
			if(null == engine)
			{
				throw new NullReferenceException("invald engine: null is not allowed");
			}
			Library.SetTypeProperty(engine.NativeReference, 307, 0, null, 4);
		}
		public static uint GetUserCount(Engine engine)
		{
			if(null == engine)
			{
				throw new NullReferenceException("invald engine: null is not allowed");
			}
			uint result;
			Library.GetTypeProperty(engine.NativeReference, 307, 1, &result, 4);
			return result;
		}
		public string Name
		{
			get
			{
				voString nativeResult = new voString();
				// The first call passes an empty voString to learn the byte count. Zero means no
				// name and returns null; otherwise the array is pinned and the same call is
				// repeated to fill it.
				Library.GetProperty(Engine.NativeReference, NativeReference, 20119552, &nativeResult, (uint)sizeof(voString));
				if(nativeResult.byteCount == (UIntPtr)(0u))
				{
					return null;
				}
				var dataArray = new byte[(int)(uint)nativeResult.byteCount];
				fixed(byte* dataPtr = dataArray)
				{
					// The array must stay pinned while the native call writes into it; the byte
					// count from the first call still sits in nativeResult and is reused as the
					// size.
					nativeResult.bytes = dataPtr;
					Library.GetProperty(Engine.NativeReference, NativeReference, 20119552, &nativeResult, (uint)sizeof(voString));
					return Encoding.UTF8.GetString(dataArray, 0, dataArray.Length);
				}
			}
			set
			{
				if(null == value)
				{
					throw new NullReferenceException("invalid name: null is not allowed");
				}
				int length = value.Length;
				// The regex admits only ASCII, so the 56-character limit is also a 56-byte limit
				// on the UTF-8 sent; its * also accepts an empty name.
				if(56 < length)
				{
					throw new ArgumentException("invalid name: must be a sequence of at most 56 characters");
				}
				Match matcher = NameMatcher.Match(value);
				if(!matcher.Success)
				{
					throw new ArgumentException( "invalid character in name: must be a sequence of at most 56 characters taken from among the following: ['a'...'z', 'A'...'Z', '0'...'9', '_', '+', '/', '-', '.']");
				}
				voString nativeValue = new voString();
				var dataArray = Encoding.UTF8.GetBytes(value);
				fixed(byte* dataPtr = dataArray)
				{
					nativeValue.bytes = dataPtr;
					nativeValue.byteCount = (UIntPtr)(ulong)dataArray.Length;
					// The voString points into the pinned array only for this call, and byteCount
					// is the UTF-8 length, e.g. 5 for "latin".
					Library.SetProperty(Engine.NativeReference, NativeReference, 20119552, &nativeValue, (uint)sizeof(voString));
				}
			}
		}
		public com.gardetix.engine.Version Version
		{
			get
			{
				uint nativeValue;
				Library.GetProperty(Engine.NativeReference, NativeReference, 20119553, &nativeValue, 4);
				return new com.gardetix.engine.Version(nativeValue);
			}
			set
			{
				uint nativeValue = value.Value;
				Library.SetProperty(Engine.NativeReference, NativeReference, 20119553, &nativeValue, 4);
			}
		}
		public new Resource Acquire()
		{
			return (Resource)base.Acquire();
		}
		protected Resource(Engine engine, void * reference) : base(engine, reference)
		{
		}
		static Resource()
		{
			ServiceInitializer.Initialize();
		}
		static readonly Regex NameMatcher = new Regex("^[a-zA-Z0-9_\\+\\/\\-\\.]*$");
	}
}
