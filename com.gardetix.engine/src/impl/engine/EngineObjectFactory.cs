/*
 * Maps native engine-object type codes to managed wrapper classes and wraps native references in
 * instances of them. Register fills a static code-to-class table. On a miss, Create asks the
 * library for a service name, loads the matching assembly and runs its static
 * ServiceInitializer.Initialize, then looks the code up once more. Any failure along that path, or
 * a class without the required constructor, gives an Unknown wrapper rather than an exception. The
 * table is static state shared by all callers and has no locking.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using com.gardetix.engine;

namespace com.gardetix.impl.engine
{
	public sealed class EngineObjectFactory 
	{
		public static unsafe EngineObject Create(Engine engine, int type, void* reference)
		{
			Type concrete;
			// On a miss, TryGetValue leaves concrete null, and the null test further down depends
			// on that.
			if (!registry.TryGetValue(type, out concrete)) // we try one time to find a bundle to initialize in case of missing create function
			{
				// for potentially unknown service load associated bundle
				string service = Library.TypeToServiceName(engine.NativeReference, type);
				if (service != null)
				{
					// Assembly.Load throws when the assembly cannot be found; a failed load
					// leaves sdkAssembly null.
					Assembly sdkAssembly = null;
					try
					{
						sdkAssembly = Assembly.Load(new AssemblyName("com.gardetix." + service));
					}
					catch (Exception)
					{
					}
					if (sdkAssembly != null)
					{
						string initialzerType = "com.gardetix.impl." + service + ".ServiceInitializer";
						try
						{
							// A missing initializer type or Initialize method raises an exception
							// here. The catch below swallows it, so concrete stays null.
							Type clazz = sdkAssembly.GetType(initialzerType);
							MethodInfo method = clazz.GetMethod("Initialize", BindingFlags.Static | BindingFlags.Public | BindingFlags.ExactBinding);
							method.Invoke(clazz, null);
							// try again after initialization
							concrete = registry[type];
						}
						catch (Exception)
						{
						}
					}
				}
			}

			if (concrete == null)
				return new Unknown(engine, type, reference);
			// Only a non-public instance constructor whose parameters are exactly (Engine, void*)
			// is used. A class that lacks one falls back to Unknown.
			ConstructorInfo ctor = concrete.GetConstructor(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.ExactBinding, 
				null, new Type[]{typeof(Engine), typeof(void*)}, null);
			if (ctor != null)
				return (EngineObject)ctor.Invoke(new object[]{engine, (IntPtr)reference});
			return new Unknown(engine, type, reference);
		}

		public static unsafe EngineObject Create(Engine engine, void* reference)
		{
			// The type code is read from the native side, so callers only need the raw reference.
			int type = Library.GetType(engine.NativeReference, reference);
			return Create(engine, type, reference);
		}

		public static void Register(int type, Type concrete)
		{
			// The indexer replaces any earlier class registered for the same code.
			registry[type] = concrete;
		}

		internal sealed class Unknown : EngineObject 
		{
			private int type;

			internal unsafe Unknown(Engine engine, int type, void* reference)
				: base(engine, reference)
			{
				this.type = type;
			}

			public override unsafe string ToString()
			{
				System.Text.StringBuilder b = new System.Text.StringBuilder();
				b.Append("Unknown EngineObject");

				// A disposed wrapper prints only "Unknown EngineObject(DISPOSED)" and never reads
				// its native references. A live one with type 7 prints the code followed by the
				// engine and object references in hex, for example "Unknown
				// EngineObject(7,...,...)".
				if (Disposed)
				{
					b.Append("(DISPOSED)");
					return b.ToString();
				}
				b.Append('(');
				b.Append(type);
				b.Append(',');
				b.Append(Convert.ToString((uint) Engine.NativeReference, 16));
				b.Append(',');
				b.Append(Convert.ToString((uint) NativeReference, 16));
				b.Append(')');
				return b.ToString();
			}
		}

		private const int INITIAL_SIZE = 64;
		private static readonly Dictionary<int, Type> registry = new Dictionary<int, Type>(INITIAL_SIZE);

		private EngineObjectFactory() { /* utility class */ }
	}
}
