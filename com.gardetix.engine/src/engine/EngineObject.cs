/*
 * Wraps a native engine object behind a managed handle that pairs the owning Engine with an opaque
 * native pointer, and routes every operation through impl.engine.Library. Static Load overloads
 * ask the library for a native object, read its type code and let EngineObjectFactory build the
 * matching wrapper. Members guard themselves with CheckDisposed, and Dispose or the finalizer
 * releases the native pointer once. Clone and Acquire give copies their own native pointer, so
 * each copy must be disposed separately. The define below turns on CheckDisposed: without it, the
 * calls to that Conditional method in this file are compiled out.
 */
#define ENABLE_CHECK_STATE

using System;
using System.IO;
using System.Text;
using System.Diagnostics;

namespace com.gardetix.engine
{
	public abstract class EngineObject : IEngineObject, IDisposable
	{
		public const int DEFAULT_USER_LIMIT = 128;

		public static unsafe uint GetUserLimit(Engine engine)
		{
			if (engine == null) throw new NullReferenceException("invald engine: null is not allowed");
			// The native call writes into this local through its address, and the buffer size
			// passed is sizeof(uint).
			uint userLimit;
			impl.engine.Library.GetTypeProperty(engine.NativeReference, 4, 0, (void*)&userLimit, sizeof(uint));
			return userLimit;
		}

		public static unsafe void SetUserLimit(Engine engine, uint limit)
		{
			if (engine == null) throw new NullReferenceException("invald engine: null is not allowed");
			impl.engine.Library.SetTypeProperty(engine.NativeReference, 4, 0, (void*)&limit, sizeof(uint));
		}

		public static unsafe void ResetUserLimit(Engine engine)
		{
			if (engine == null) throw new NullReferenceException("invald engine: null is not allowed");
			// A null buffer is passed here instead of a value.
			impl.engine.Library.SetTypeProperty(engine.NativeReference, 4, 0, (void*)0, sizeof(uint));
		}

		public static unsafe uint GetUserCount(Engine engine)
		{
			if (engine == null) throw new NullReferenceException("invald engine: null is not allowed");
			uint userCount;
			impl.engine.Library.GetTypeProperty(engine.NativeReference, 4, 1, (void*)&userCount, sizeof(uint));
			return userCount;
		}

		internal Engine engine;
		internal unsafe void* reference;

		/// <summary>
		/// The native reference is used without a null check, and the factory receives the type
		/// code the library reports for it.
		/// </summary>
		public static unsafe EngineObject Load(Engine engine, Stream stream)
		{
			if (engine == null) throw new NullReferenceException("invalid parent engine: null is not allowed");
			if (stream == null) throw new NullReferenceException("invalid stream: null is not allowed");
			if (!stream.CanRead) throw new ArgumentException("invalid stream: cannot read");

			void* engine_ref = engine.NativeReference;
			void* reference = impl.engine.Library.LoadObject(engine_ref, stream);
			int type = impl.engine.Library.GetType(engine_ref, reference);
			return impl.engine.EngineObjectFactory.Create(engine, type, reference);
		}

		public static unsafe EngineObject Load(Engine engine, string path)
		{
			if (engine == null) throw new NullReferenceException("invalid parent engine: null is not allowed");
			if (path == null) throw new NullReferenceException("invalid path: null is not allowed");
			if (path.Length == 0) throw new ArgumentException("invalid path: empty string is not allowed");

			void* engine_ref = engine.NativeReference;
			void* reference = impl.engine.Library.LoadObject(engine_ref, path);
			int type = impl.engine.Library.GetType(engine_ref, reference);
			return impl.engine.EngineObjectFactory.Create(engine, type, reference);
		}

		public static unsafe EngineObject Load(Engine engine, string path, string mediaType)
		{
			if (engine == null) throw new NullReferenceException("invalid parent engine: null is not allowed");
			if (path == null) throw new NullReferenceException("invalid path: null is not allowed");
			if (path.Length == 0) throw new ArgumentException("invalid path: empty string is not allowed");

			void* engine_ref = engine.NativeReference;
			void* reference = impl.engine.Library.LoadObject(engine_ref, path, mediaType);
			int type = impl.engine.Library.GetType(engine_ref, reference);
			return impl.engine.EngineObjectFactory.Create(engine, type, reference);
		}

		/// <summary>
		/// Engine and NativeReference are read through their properties, so a disposed object
		/// throws InvalidStateException before anything is written.
		/// </summary>
		public unsafe void Store(Stream stream)
		{
			if (stream == null) throw new NullReferenceException("invalid stream: null is not allowed");
			if (!stream.CanWrite) throw new ArgumentException("invalid stream: cannot write");

			impl.engine.Library.StoreObject(Engine.NativeReference, NativeReference, stream);
		}

		public unsafe void Store(String path)
		{
			if (path == null) throw new NullReferenceException("invalid path: null is not allowed");
			if (path.Length == 0) throw new ArgumentException("invalid path: empty string is not allowed");

			impl.engine.Library.StoreObject(Engine.NativeReference, NativeReference, path);
		}

		public unsafe void Store(String path, String mediaType)
		{
			if (path == null) throw new NullReferenceException("invalid path: null is not allowed");

			impl.engine.Library.StoreObject(Engine.NativeReference, NativeReference, path, mediaType);
		}

		public unsafe ulong MemoryUsage
		{
			get
			{
				CheckDisposed();
				nuint memoryUsage;
				// The native side fills a pointer-sized value, which is widened to ulong so the
				// result is the same type on 32-bit and 64-bit processes.
				impl.engine.Library.GetProperty(engine.NativeReference, reference, 262146, (void*)&memoryUsage, (uint)sizeof(nuint));
				return (ulong)memoryUsage;
			}
		}

		public unsafe uint UserReferenceCount
		{
			get
			{
				CheckDisposed();
				uint referenceCount;
				impl.engine.Library.GetProperty(engine.NativeReference, reference, 262144, (void*)&referenceCount, sizeof(uint));
				return referenceCount;
			}
		}

		public unsafe uint AttachReferenceCount
		{
			get
			{
				CheckDisposed();
				uint referenceCount;
				impl.engine.Library.GetProperty(engine.NativeReference, reference, 262145, (void*)&referenceCount, sizeof(uint));
				return referenceCount;
			}
		}

		public Engine Engine
		{
			get
			{
				CheckDisposed();
				return engine;
			}
		}

		public unsafe void* NativeReference
		{
			get
			{
				CheckDisposed();
				return reference;
			}
		}

		/// <summary>
		/// A second call does nothing, because engine is null after the first call and Disposed is
		/// then true. If the parent Engine is already disposed, Disposed is also true, so
		/// ReleaseObject is skipped.
		/// </summary>
		public unsafe void Dispose()
		{
			if (!Disposed)
			{
				void* engine_ref = engine.NativeReference;
				impl.engine.Library.ReleaseObject(engine_ref, reference);

				engine = null;
				reference = null;
				// The finalizer is no longer needed once the native reference has been released.
				GC.SuppressFinalize(this);
			}
		}

		public unsafe bool Disposed
		{
			get
			{
				// This property deliberately avoids CheckDisposed, so ToString and Dispose can use
				// it on a dead object without throwing.
				return engine == null || (nuint)reference == 0 || engine.Disposed;
			}
		}

		public unsafe bool IsSame(EngineObject other)
		{
			CheckDisposed();
			// The shortcut for the same instance avoids a native call. Reading other.Engine and
			// other.NativeReference runs other's own CheckDisposed, so a disposed argument throws
			// instead of returning false.
			if (this == other) return true;
			return other != null && engine == other.Engine && impl.engine.Library.IsSame(engine.NativeReference, reference, other.NativeReference);
		}

		/// <summary>
		/// The native type code is checked for whether it implements the code 224, and only then is
		/// the helper dump used.
		/// </summary>
		unsafe private bool IsPrintable()
		{
			void* engine_ref = engine.NativeReference;
			int type = impl.engine.Library.GetType(engine_ref, reference);
			return impl.engine.Library.Implements(engine_ref, type, 224);
		}

		public override unsafe string ToString()
		{
			// Disposed is tested before IsPrintable, so a dead object never reaches the native
			// library. This keeps ToString callable from CheckDisposed's error messages.
			if (!Disposed && IsPrintable())
			{
				impl.io.ToStringHelper stringDumper = impl.io.ToStringHelper.Create(engine);
				string result = stringDumper.ToString(this);
				stringDumper.Dispose();
				return result;
			}

			Type type = GetType();
			string name = type.Name;
			StringBuilder sb = new StringBuilder(name.Length + 17);
			sb.Append(name);
			if (Disposed)
			{
				sb.Append("(DISPOSED)");
				return sb.ToString();
			}
			sb.Append('(');
			// Result looks like "Name(a1b2,c3d4)" with both pointers in hexadecimal, or
			// "Name(DISPOSED)" when the object is disposed.
			sb.Append(Convert.ToString((uint)engine.NativeReference, 16));
			sb.Append(',');
			sb.Append(Convert.ToString((uint)reference, 16));
			sb.Append(')');
			return sb.ToString();
		}

		public unsafe object Clone()
		{
			CheckDisposed();
			// MemberwiseClone copies the engine field and the old pointer; the pointer is then
			// replaced, so the copy and this object release different native references.
			EngineObject copy = (EngineObject)MemberwiseClone();
			copy.reference = impl.engine.Library.CloneObject(engine.NativeReference, reference);
			return copy;
		}

		public unsafe EngineObject Acquire()
		{
			CheckDisposed();
			EngineObject copy = (EngineObject)MemberwiseClone();
			copy.reference = impl.engine.Library.AcquireObject(engine.NativeReference, reference);
			return copy;
		}

		/// <summary>
		/// The native reference must not be null, and the object takes ownership of it, since
		/// Dispose releases it.
		/// </summary>
		protected internal unsafe EngineObject(Engine engine, void* reference)
		{
			if (engine == null) throw new NullReferenceException("invalid parent engine: null is not allowed");
			if ((nuint)reference == 0) throw new ArgumentException("invalid reference: null is not allowed");
			this.engine = engine;
			this.reference = reference;
		}

		/// <summary>
		/// This leaves reference null, so the object reports Disposed and fails CheckDisposed until
		/// reference is assigned.
		/// </summary>
		internal unsafe EngineObject(Engine engine)
		{
			if (engine == null) throw new NullReferenceException("invalid parent engine: null is not allowed");
			this.engine = engine;
			this.reference = null;
		}

		[Conditional("ENABLE_CHECK_STATE")]
		protected internal unsafe void CheckDisposed()
		{
			// The object's own state is checked before the parent Engine, so the error message
			// says which one was disposed.
			if (engine == null || (nuint)reference == 0)
			{
				throw new InvalidStateException("invalid method invocation : this " + ToString() + " object has been disposed of");
			}
			if (engine.Disposed)
			{
				throw new InvalidStateException("invalid method invocation : the parent Engine object of this " + ToString() + " object has been disposed of");
			}
		}

		/// <summary>
		/// If the object was never disposed, the finalizer releases the reference. Dispose checks
		/// Disposed first, so an already disposed parent Engine skips the native call.
		/// </summary>
		~EngineObject()
		{
			Dispose();
		}
	}
}
