/*
 * Wraps the native gardetix library for the managed engine classes. Each public method calls one
 * gx* entry point and checks that call's own failure signal: a null pointer, false, or -1. On
 * failure it calls GetError, which reads the pending code and message and throws the exception
 * registered for that code. The static constructor fills EngineObjectFactory with wrapper classes
 * for five engine types and ExceptionFactory with an exception type for each error code; C# runs
 * it before any Library member is first used, so both maps are filled before the first native call
 * made through this class. Managed arrays are pinned with fixed only for the length of one call.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using com.gardetix.engine;

namespace com.gardetix.impl.engine
{
	/// <summary>
	/// Callback through which the native side hands each string of a list to the managed caller.
	/// Returning true asks for the next item.
	/// </summary>
	[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
	[return: MarshalAs(UnmanagedType.U1)]
	public unsafe delegate bool voStringListCallback(void* engine, void* charset, voString* item, void* userParam);

	/// <summary>Type ids under the names Engine.cs uses (VO_ENGINE_T).</summary>
	public static class TYPE
	{
		public const int Engine = (int)VO_ENGINE_T.VO_Engine;
	}

	/// <summary>Engine type properties under the names Engine.cs uses (VO_ENGINE_TPROP).</summary>
	public static class PROPERTY
	{
		public const int LIMIT = (int)VO_ENGINE_TPROP.VO_ENGINE_LIMIT;
		/// <summary>
		/// ALIVE_COUNT is backed by the enum member VO_ENGINE_COUNT and MEMORY_STATISTICS by
		/// VO_MEM_STATS, so search by the enum names when tracing these values.
		/// </summary>
		public const int ALIVE_COUNT = (int)VO_ENGINE_TPROP.VO_ENGINE_COUNT;
		public const int MEMORY_STATISTICS = (int)VO_ENGINE_TPROP.VO_MEM_STATS;
	}

	/// <summary>
	/// The bridge to the native engine library. Every native call that reports a failure is
	/// followed by GetError, which turns the engine's error code into the exception that
	/// ExceptionFactory holds for it.
	/// </summary>
	public static unsafe class Library
	{
		/// <summary>
		/// The library name used by every DllImport below; the runtime maps it to the platform's
		/// file name for the native library.
		/// </summary>
		private const string NATIVE = "gardetix";

		/// <summary>A failure marker distinct from null, which means "no object".</summary>
		public static readonly void* INVALID_REFERENCE = (void*)-1;

		static Library()
		{
			// Only the engine's own types are registered here. Other assemblies register their
			// own, as ServiceInitializer does for the configuration manager types.
			EngineObjectFactory.Register((int)VO_ENGINE_T.VO_Charset, typeof(Charset));
			EngineObjectFactory.Register((int)VO_ENGINE_T.VO_FloatStructuredInput, typeof(FloatStructuredInput));
			EngineObjectFactory.Register((int)VO_ENGINE_T.VO_InputCharacter, typeof(InputCharacter));
			EngineObjectFactory.Register((int)VO_ENGINE_T.VO_HistoryManager, typeof(HistoryManager));
			EngineObjectFactory.Register((int)VO_ENGINE_T.VO_UserObject, typeof(UserObject));
			// GetError passes the native error code to ExceptionFactory.Create, which builds the
			// exception type registered here for that code.
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_INVALID_STATE, typeof(InvalidStateException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_RUNTIME_ERROR, typeof(RuntimeErrorException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_NO_SUCH_REFERENCE, typeof(NoSuchReferenceException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_NO_SUCH_ENGINE, typeof(NoSuchEngineException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_NO_SUCH_OBJECT, typeof(NoSuchObjectException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_INVALID_VERSION, typeof(InvalidVersionException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_INVALID_CERTIFICATE, typeof(InvalidCertificateException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_INVALID_OBJECT, typeof(InvalidObjectException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_NO_SUCH_ELEMENT, typeof(NoSuchElementException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_NO_SUCH_TYPE, typeof(NoSuchTypeException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_TYPE_NOT_CONCRETE, typeof(TypeNotConcreteException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_NO_SUCH_CONSTRUCTOR, typeof(NoSuchConstructorException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_NO_SUCH_INTERFACE, typeof(NoSuchInterfaceException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_NO_SUCH_PROPERTY, typeof(NoSuchPropertyException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_UNSUPPORTED_SERIALIZATION, typeof(UnsupportedSerializationException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_READ_ONLY_PROPERTY, typeof(ReadOnlyPropertyException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_LIMIT_EXCEEDED, typeof(LimitExceededException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_NOT_COMPILED, typeof(NotCompiledException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_MODIFICATION_ACCESS_DENIED, typeof(ModificationAccessDeniedException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_UNMATCHED_INPUT_UNIT, typeof(UnmatchedInputUnitException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_PREMATURE_END_OF_DATA, typeof(PrematureEndOfDataException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_INTERNAL_ERROR, typeof(InternalErrorException));
			ExceptionFactory.Register((int)VO_ENGINE_ERR.VO_CANCELED, typeof(CanceledException));
		}

		public static void* CreateEngine(uint version, sbyte[] certificate)
		{
			// The certificate stays pinned while gxCreateEngine runs, and its length goes over as
			// a size_t-wide UIntPtr. A null certificate throws NullReferenceException at
			// certificate.Length.
			fixed (sbyte* bytes = certificate)
			{
				void* engine = gxCreateEngine(version, bytes, (UIntPtr)certificate.Length);
				if (engine == null)
					GetError(null);
				return engine;
			}
		}

		public static void DestroyEngine(void* engine)
		{
			// gxDestroyEngine returns nothing, so no error is read after it.
			gxDestroyEngine(engine);
		}

		public static void GetTypeProperty(void* engine, int type, int propertyId, void* value, uint size)
		{
			// value points to a caller-owned buffer of size bytes; the three property calls below
			// take their buffer the same way.
			if (!gxGetTypeProperty(engine, type, propertyId, value, size))
				GetError(engine);
		}

		public static void SetTypeProperty(void* engine, int type, int propertyId, void* value, uint size)
		{
			if (!gxSetTypeProperty(engine, type, propertyId, value, size))
				GetError(engine);
		}

		public static void GetProperty(void* engine, void* target, int propertyId, void* value, uint size)
		{
			if (!gxGetProperty(engine, target, propertyId, value, size))
				GetError(engine);
		}

		public static void SetProperty(void* engine, void* target, int propertyId, void* value, uint size)
		{
			if (!gxSetProperty(engine, target, propertyId, value, size))
				GetError(engine);
		}

		public static void* CreateObject(void* engine, int type)
		{
			return CreateObject(engine, type, null, 0);
		}

		public static void* CreateObject(void* engine, int type, void* initializer, uint initializerSize)
		{
			void* reference = gxCreateObject(engine, type, initializer, initializerSize);
			// GetError(engine) always throws, because mustFail is true. So this method and the
			// other wrappers never hand a failure value back to their callers.
			if (reference == null)
				GetError(engine);
			return reference;
		}

		public static void* LoadObject(void* engine, Stream stream)
		{
			MemoryStream memory = new MemoryStream();
			// CopyTo reads from the stream's current position to its end. The stream is left open.
			stream.CopyTo(memory);
			return LoadObject(engine, memory.ToArray(), null);
		}

		public static void* LoadObject(void* engine, string path)
		{
			return LoadObject(engine, File.ReadAllBytes(path), null);
		}

		public static void* LoadObject(void* engine, string path, string mediaType)
		{
			return LoadObject(engine, File.ReadAllBytes(path), mediaType);
		}

		private static void* LoadObject(void* engine, byte[] data, string mediaType)
		{
			fixed (byte* bytes = data)
			{
				// An empty data array pins to a null pointer and is sent with length 0. A null
				// mediaType is marshalled as a null string pointer.
				void* reference = gxLoadObject(engine, bytes, (UIntPtr)data.Length, mediaType);
				if (reference == null)
					GetError(engine);
				return reference;
			}
		}

		public static void StoreObject(void* engine, void* target, Stream stream)
		{
			byte[] data = StoreBytes(engine, target, null);
			// Writes at the stream's current position and neither flushes nor closes it.
			stream.Write(data, 0, data.Length);
		}

		public static void StoreObject(void* engine, void* target, string path)
		{
			// File.WriteAllBytes replaces any existing file at path.
			File.WriteAllBytes(path, StoreBytes(engine, target, null));
		}

		public static void StoreObject(void* engine, void* target, string path, string mediaType)
		{
			File.WriteAllBytes(path, StoreBytes(engine, target, mediaType));
		}

		/// <summary>Two passes: the size first, then the bytes.</summary>
		private static byte[] StoreBytes(void* engine, void* target, string mediaType)
		{
			UIntPtr size = UIntPtr.Zero;
			// The first pass passes a null buffer, so the call only stores the needed byte count
			// in size.
			if (!gxStoreObject(engine, target, mediaType, null, &size))
				GetError(engine);
			// If size comes back 0, data is empty and fixed gives a null pointer. The second pass
			// then gets the same null buffer as the first.
			byte[] data = new byte[(uint)size];
			fixed (byte* bytes = data)
			{
				// size is passed by address again and can be updated by this call, but data keeps
				// the length from the first pass.
				if (!gxStoreObject(engine, target, mediaType, bytes, &size))
					GetError(engine);
			}
			return data;
		}

		public static int GetType(void* engine, void* target)
		{
			int type = gxGetType(engine, target);
			// -1 is the failure marker because a valid type id is returned in the same int.
			if (type == -1)
				GetError(engine);
			return type;
		}

		public static bool Implements(void* engine, int type, int iface)
		{
			return Answer(engine, gxImplements(engine, type, iface));
		}

		public static bool IsCompatible(void* engine, int type, int otherType)
		{
			return Answer(engine, gxIsCompatible(engine, type, otherType));
		}

		public static bool IsSame(void* engine, void* target, void* other)
		{
			return Answer(engine, gxIsSame(engine, target, other));
		}

		/// <summary>The native yes/no calls answer 1 or 0, and -1 on failure.</summary>
		private static bool Answer(void* engine, int answer)
		{
			if (answer == -1)
				GetError(engine);
			// Any value other than -1 and 1 gives false. For example, 0 gives false, and 2 also
			// gives false without an error.
			return answer == 1;
		}

		public static void ReleaseObject(void* engine, void* target)
		{
			if (!gxReleaseObject(engine, target))
				GetError(engine);
		}

		public static void* AcquireObject(void* engine, void* target)
		{
			void* reference = gxAcquireObject(engine, target);
			if (reference == null)
				GetError(engine);
			return reference;
		}

		public static void* CloneObject(void* engine, void* target)
		{
			void* reference = gxCloneObject(engine, target);
			if (reference == null)
				GetError(engine);
			return reference;
		}

		/// <summary>
		/// Names the service whose assembly (com.gardetix.&lt;service&gt;) registers the type: the
		/// text types are 300 to 399; the engine's own types are registered by this class.
		/// </summary>
		public static string TypeToServiceName(void* engine, int type)
		{
			// The engine argument is not used. For example, 300 and 399 give "text", while 299 and
			// 400 give null.
			return type >= 300 && type < 400 ? "text" : null;
		}

		public static T GetDelegateForInterfaceFunction<T>(void* engine, void* target, int iface, int function) where T : class
		{
			void* pointer = gxGetInterfaceFunction(engine, target, iface, function);
			if (pointer == null)
				GetError(engine);
			// A null pointer never reaches this line, because GetError throws first. The as-cast
			// gives null only when the created delegate is not a T.
			return Marshal.GetDelegateForFunctionPointer((IntPtr)pointer, typeof(T)) as T;
		}

		/// <summary>Functions of an interface that are called on no object (type functions).</summary>
		public static T GetDelegateForInterfaceFunction<T>(void* engine, int iface, int function) where T : class
		{
			// A null target selects the type-level function of the interface.
			return GetDelegateForInterfaceFunction<T>(engine, null, iface, function);
		}

		public static void GetError(void* engine)
		{
			GetError(engine, true);
		}

		/// <summary>
		/// Throws the exception of the pending native error and clears it. With mustFail false,
		/// returns quietly when no error is pending.
		/// </summary>
		public static void GetError(void* engine, bool mustFail)
		{
			// If the native side sets no message, this stays null and the exception is built from
			// the code alone.
			sbyte* message = null;
			int code = gxGetError(engine, &message);
			// This is the only way out without throwing. With mustFail true, even a code of 0
			// throws the exception Create(0) returns.
			if (code == 0 && !mustFail)
				return;
			if (message == null)
				throw ExceptionFactory.Create(code);
			// new string(sbyte*) copies bytes up to the first zero byte.
			throw ExceptionFactory.Create(code, new string(message));
		}

		public static void CheckEngine(IEngineObject target, IEngineObject other)
		{
			// The object casts compare references, so any == operator defined on the engine type
			// is bypassed.
			if ((object)target.Engine != (object)other.Engine)
				throw new InvalidObjectException("invalid object: parent engine mismatch");
		}

		public static string NativeUTF8ToString(byte* bytes, int count)
		{
			// count is a byte count, not a character count. Encoding.UTF8 replaces invalid
			// sequences with U+FFFD instead of throwing.
			return Encoding.UTF8.GetString(bytes, count);
		}

		/// <summary>
		/// Every import uses Cdecl. bool results are marshalled as a single byte (U1), not the
		/// default four-byte Win32 BOOL.
		/// </summary>
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		private static extern void* gxCreateEngine(uint version, sbyte* certificate, UIntPtr length);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		private static extern void gxDestroyEngine(void* engine);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		private static extern int gxGetError(void* engine, sbyte** message);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		private static extern bool gxGetTypeProperty(void* engine, int type, int propertyId, void* value, uint size);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		private static extern bool gxSetTypeProperty(void* engine, int type, int propertyId, void* value, uint size);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		private static extern bool gxGetProperty(void* engine, void* target, int propertyId, void* value, uint size);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		private static extern bool gxSetProperty(void* engine, void* target, int propertyId, void* value, uint size);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		private static extern void* gxCreateObject(void* engine, int type, void* initializer, uint initializerSize);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		private static extern void* gxLoadObject(void* engine, byte* data, UIntPtr length, [MarshalAs(UnmanagedType.LPStr)] string mediaType);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		private static extern bool gxStoreObject(void* engine, void* target, [MarshalAs(UnmanagedType.LPStr)] string mediaType, byte* data, UIntPtr* length);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		private static extern int gxGetType(void* engine, void* target);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		private static extern int gxImplements(void* engine, int type, int iface);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		private static extern int gxIsCompatible(void* engine, int type, int otherType);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		private static extern int gxIsSame(void* engine, void* target, void* other);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		[return: MarshalAs(UnmanagedType.U1)]
		private static extern bool gxReleaseObject(void* engine, void* target);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		private static extern void* gxAcquireObject(void* engine, void* target);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		private static extern void* gxCloneObject(void* engine, void* target);
		[DllImport(NATIVE, CallingConvention = CallingConvention.Cdecl)]
		private static extern void* gxGetInterfaceFunction(void* engine, void* target, int iface, int function);
	}
}
