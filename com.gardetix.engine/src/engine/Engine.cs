#define ENABLE_CHECK_STATE

using System;
using System.Diagnostics;
using com.gardetix.impl.engine;

namespace com.gardetix.engine
{
    /*
       Entry point of the iink api.

       <p>
       This entry point is unique: the constructor of the Engine class is private.
       Use the static Engine.Create() method instead.

       <p>
       Example of use:
       <pre>
       Engine engine = Engine.Create(certificate);
       ...
       engine.Dispose();
       </pre>

       @see #Create(sbyte[])
       @see #Dispose()
     */
    public sealed class Engine : IDisposable
    {
        /*
           Get or set the engine limit shared by all engine instances.

           @param value the new limit
         */
        public static unsafe uint Limit
        {
            set => Library.SetTypeProperty(null, TYPE.Engine, PROPERTY.LIMIT, &value, sizeof(uint));

            get
            {
                uint limit;
                Library.GetTypeProperty(null, TYPE.Engine, PROPERTY.LIMIT, &limit, sizeof(uint));
                return limit;
            }
        }

        /*
           Reset the limit to the default value (DEFAULT_LIMIT).

           @post Engine.Limit == Engine.DEFAULT_LIMIT
         */
        public static unsafe void ResetLimit()
        {
            // A null value buffer makes the native side restore DEFAULT_LIMIT; the size still
            // gives the property width.
            Library.SetTypeProperty(null, TYPE.Engine, PROPERTY.LIMIT, null, sizeof(uint));
        }
        public const uint DEFAULT_LIMIT = 128;

        /*
           Get the number of engines alive.

           @return the number of engines alive
         */
        public static unsafe uint Count
        {
            get
            {
                uint count;
                Library.GetTypeProperty(null, TYPE.Engine, PROPERTY.ALIVE_COUNT, &count, sizeof(uint));
                return count;
            }
        }

        /*
           Factory method for Engine. Create an Engine.

           @param certificate the license certificate
           @return the newly created Engine instance
         */
        public static Engine Create(sbyte[] certificate)
        {
            // A null certificate is rejected before any native call is made.
            if (certificate == null)
                throw new NullReferenceException("invalid certificate: null it not allowed");
            return new Engine(certificate);
        }

        /*
           Retrieve GardeTix memory usage.

           @return the global memory statistics of the library
         */
        public static unsafe MemoryStatistics GlobalMemoryStatistics
        {
            get
            {
                voMemoryStatistics statistics;
                Library.GetTypeProperty(null, TYPE.Engine, PROPERTY.MEMORY_STATISTICS, &statistics, (uint)sizeof(voMemoryStatistics));
                return new MemoryStatistics((ulong)statistics.currentMemoryUsage, (ulong)statistics.maximumMemoryUsage, (ulong)statistics.currentAllocationCount, (ulong)statistics.totalAllocationCount);
            }
        }

        /*
           Retrieve private memory usage.

           @return the memory statistics of this Engine instance
         */
        public unsafe MemoryStatistics MemoryStatistics
        {
            get
            {
                // Checking first matters because a null reference here would make the call below
                // return the global statistics, as the static property does, instead of failing.
                CheckDisposed();
                voMemoryStatistics statistics;
                Library.GetTypeProperty(reference, TYPE.Engine, PROPERTY.MEMORY_STATISTICS, &statistics, (uint)sizeof(voMemoryStatistics));
                return new MemoryStatistics((ulong)statistics.currentMemoryUsage, (ulong)statistics.maximumMemoryUsage, (ulong)statistics.currentAllocationCount, (ulong)statistics.totalAllocationCount);
            }
        }

        /*
           Release the Engine object, freeing the native resources associated.

           @post this Engine instance can not be used afterwards
         */
        public unsafe void Dispose()
        {
            if (!Disposed)
            {
                Library.DestroyEngine(reference);
                // Clearing the reference makes Disposed true, so a second Dispose call or the
                // finalizer never destroys the native engine twice.
                reference = null;
                GC.SuppressFinalize(this);
            }
        }

        /*
           Check if the Engine instance has been disposed of.

           @return true if the Dispose() method has been called, false otherwise
         */
        public unsafe bool Disposed => reference == null;

        /*
           internal use
         */
        public unsafe void* NativeReference
        {
            get
            {
                CheckDisposed();
                return reference;
            }
        }

        public override unsafe string ToString()
        {
            if (Disposed)
                return "Engine(DISPOSED)";
            return string.Concat("Engine(", Convert.ToString((long)(uint)reference, 16), ')');
        }

        private readonly uint NATIVE_VERSION = (new Version(7, 2, 1)).Value;

        private unsafe Engine(sbyte[] certificate)
        {
            try
            {
                // The native side compares this version with its own and raises
                // InvalidVersionException on a mismatch.
                reference = Library.CreateEngine(NATIVE_VERSION, certificate);
            }
            catch (InvalidVersionException exception)
            {
                // The new exception keeps only the caught exception's inner cause; the caught
                // exception itself is not chained.
                throw new InvalidVersionException("invalid version: this version is not compatible with the native side of the GardeTix Engine", exception.InnerException);
            }
        }

        ~Engine()
        {
            // An engine never disposed is destroyed here on the finalizer thread; Dispose
            // suppresses this call once the native engine is freed.
            Dispose();
        }

        /// <summary>
        /// Calls to this method are removed unless ENABLE_CHECK_STATE is defined. It is defined at
        /// the top of this file, so the checks are active here.
        /// </summary>
        [Conditional("ENABLE_CHECK_STATE")]
        private unsafe void CheckDisposed()
        {
            if (reference == null)
                throw new InvalidStateException("invalid method invocation : object has been disposed of");
        }

        private unsafe void* reference;
    }
}
