/*
 * Wraps a native configuration-manager object so .NET callers can manage search directories, list
 * bundles and configurations, apply a named configuration to another engine object, read
 * configuration scripts and get or set environment values. ConfigurationManager is a thin facade
 * that passes itself as the target to one shared IConfigurationManagerInvoker. The invoker checks
 * the arguments, resolves the native function from an interface number and a function index,
 * copies string arguments into pinned UTF-8 buffers described by voString, and calls the function.
 * A failed native call leads to Library.GetError. List results are gathered through a callback,
 * and single strings are read in two calls: one for the size and one to fill the buffer.
 */
using System.Runtime.InteropServices;
using System;
using System.Text;
using System.Collections.Generic;
using com.gardetix.engine;
using com.gardetix.configurationmanager;
using com.gardetix.impl.engine;
using com.gardetix.impl.configurationmanager;

namespace com.gardetix.configurationmanager
{
    /// <summary>
    /// Holds no state beyond the engine and native reference kept by EngineObject, so every method
    /// simply forwards to the invoker with this instance as the target.
    /// </summary>
    public class ConfigurationManager : EngineObject
    {
        /// <summary>
        /// One invoker is shared by every ConfigurationManager; it holds only constants, so sharing
        /// it adds no per-instance state.
        /// </summary>
        private static readonly IConfigurationManagerInvoker iConfigurationManagerInvoker = new IConfigurationManagerInvoker();

        /// <summary>
        /// C# runs this once, after the static field initializer and before the first instance is
        /// created or any static member is used, so ServiceInitializer.Initialize precedes every
        /// native call made through this type.
        /// </summary>
        static ConfigurationManager()
        {
            ServiceInitializer.Initialize();
        }

        /// <summary>
        /// A null engine is rejected here with NullReferenceException before any native object is
        /// created.
        /// </summary>
        public static unsafe ConfigurationManager Create(Engine engine)
        {
            if (engine == null)
            {
                throw new NullReferenceException("invalid parent engine: null is not allowed");
            }

            // The native object is created from the engine's native reference, and the returned
            // pointer is wrapped together with the engine that owns it.
            return new ConfigurationManager(engine, Library.CreateObject(engine.NativeReference, 256));
        }

        public void ClearSearchPath()
        {
            iConfigurationManagerInvoker.ClearSearchPath(this);
        }

        /// <summary>
        /// The invoker rejects a null or empty directoryName before any native call is made.
        /// </summary>
        public void AddSearchDir(String directoryName)
        {
            iConfigurationManagerInvoker.AddSearchDir(this, directoryName);
        }

        /// <summary>
        /// Applies a named configuration from a bundle to another engine object; null or empty
        /// names and a null configurable are rejected before the native call.
        /// </summary>
        public void Configure(String bundleName, String configurationName, EngineObject configurable)
        {
            iConfigurationManagerInvoker.Configure(this, bundleName, configurationName, configurable);
        }

        /// <summary>
        /// Returns null when the native side produces no configurer.
        /// </summary>
        public Configurer CreateConfigurer(EngineObject configurable)
        {
            return iConfigurationManagerInvoker.CreateConfigurer(this, configurable);
        }

        /// <summary>
        /// Returns an array that holds the items in the order the native callback delivered them.
        /// </summary>
        public String[] ListBundles()
        {
            return iConfigurationManagerInvoker.ListBundles(this);
        }

        public String[] ListConfigurations(String bundleName)
        {
            return iConfigurationManagerInvoker.ListConfigurations(this, bundleName);
        }

        public ConfigurationType GetConfigurationType(String bundleName, String configurationName)
        {
            return iConfigurationManagerInvoker.GetConfigurationType(this, bundleName, configurationName);
        }

        /// <summary>
        /// Unlike most other methods here, an empty bundle or configuration name is passed through
        /// to the native side; only null is rejected.
        /// </summary>
        public String GetConfigurationScript(String bundleName, String configurationName)
        {
            return iConfigurationManagerInvoker.GetConfigurationScript(this, bundleName, configurationName);
        }

        /// <summary>
        /// The name must be non-null and non-empty; value is not checked here and goes straight to
        /// UTF-8 encoding.
        /// </summary>
        public void SetEnv(String name, String value)
        {
            iConfigurationManagerInvoker.SetEnv(this, name, value);
        }

        public String GetEnv(String name)
        {
            return iConfigurationManagerInvoker.GetEnv(this, name);
        }

        /// <summary>
        /// Hides the base Acquire so callers keep the ConfigurationManager type; the cast throws
        /// InvalidCastException if the base returns another type.
        /// </summary>
        new public ConfigurationManager Acquire()
        {
            return (ConfigurationManager)base.Acquire();
        }

        /// <summary>
        /// Internal, so outside code obtains instances only through Create or through calls that
        /// return them.
        /// </summary>
        internal unsafe ConfigurationManager(Engine engine, void* reference) : base(engine, reference)
        {
        }
    } /* ConfigurationManager */

} /* com.gardetix.configurationmanager */

namespace com.gardetix.impl.configurationmanager
{
    /// <summary>
    /// Translates managed calls into native interface calls; each public method follows the same
    /// order: validate, resolve the delegate, marshal strings, call, then check for failure.
    /// </summary>
    public class IConfigurationManagerInvoker
    {
        /// <summary>
        /// Passed with a function index to Library.GetDelegateForInterfaceFunction to resolve each
        /// entry point.
        /// </summary>
        private const int IFACE = 260;

        /// <summary>
        /// Indices 0 through 9 select one function within the IFACE interface, and each public
        /// method below uses exactly one of them.
        /// </summary>
        private const int CLEAR_SEARCH_PATH = 0;
        private const int ADD_SEARCH_DIR = 1;
        private const int CONFIGURE = 2;
        private const int CREATE_CONFIGURER = 3;
        private const int LIST_BUNDLES = 4;
        private const int LIST_CONFIGURATIONS = 5;
        private const int GET_CONFIGURATION_TYPE = 6;
        private const int GET_CONFIGURATION_SCRIPT = 7;
        private const int SET_ENV = 8;
        private const int GET_ENV = 9;

        public IConfigurationManagerInvoker() { }

        /// <summary>
        /// Cdecl matches the native calling convention, and U1 reads the native bool as a single
        /// byte, where false means the call failed.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.U1)]
        private unsafe delegate bool ClearSearchPathD(void* engine, void* target);

        /// <summary>
        /// Passes only the engine and target pointers, because clearing the search path takes no
        /// other input.
        /// </summary>
        public unsafe void ClearSearchPath(EngineObject target)
        {
            if (target == null)
            {
                throw new NullReferenceException("invalid target: null is not allowed");
            }

            void* engine = target.Engine.NativeReference;
            void* nativeReference = target.NativeReference;
            ClearSearchPathD clearSearchPath = Library.GetDelegateForInterfaceFunction<ClearSearchPathD>(engine, nativeReference, IFACE, CLEAR_SEARCH_PATH);
            bool ret = clearSearchPath(engine, nativeReference);
            // A false return is the only failure signal, and the error is then fetched from the
            // engine.
            if (!ret)
            {
                Library.GetError(engine);
            }
        }


        /// <summary>
        /// The charset pointer is always passed as null by the methods here.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.U1)]
        private unsafe delegate bool AddSearchDirD(void* engine, void* target, void* charset, voString* directoryName);

        public unsafe void AddSearchDir(EngineObject target, String directoryName)
        {
            if (target == null)
            {
                throw new NullReferenceException("invalid target: null is not allowed");
            }

            if (directoryName == null)
            {
                throw new NullReferenceException("invalid directoryName: null is not allowed");
            }

            // An empty name is rejected on the managed side, so the native side never receives a
            // zero-byte directory name.
            if (directoryName.Length == 0)
            {
                throw new ArgumentException("invalid directoryName: empty string is not allowed");
            }

            Engine engineObj_ = target.Engine;
            void* engine = engineObj_.NativeReference;
            void* nativeReference = target.NativeReference;
            AddSearchDirD addSearchDir = Library.GetDelegateForInterfaceFunction<AddSearchDirD>(engine, nativeReference, IFACE, ADD_SEARCH_DIR);
            voString cs_directoryName;

            cs_directoryName = new voString();
            // byteCount counts bytes, not characters: "Café" has Length 4 but encodes to 5 UTF-8
            // bytes because é takes 2.
            byte[] directoryNameBytes_ = System.Text.Encoding.UTF8.GetBytes(directoryName);
            // Pinning keeps the array from moving while the native side reads it; the pointer in
            // cs_directoryName is valid only inside this block.
            fixed (byte* directoryNamePtr_ = directoryNameBytes_)
            {
                cs_directoryName.bytes = directoryNamePtr_;
                cs_directoryName.byteCount = (UIntPtr)directoryNameBytes_.Length;

                // cs_directoryName is a stack local, so its address stays valid for the whole
                // call.
                bool ret = addSearchDir(engine, nativeReference, null, &cs_directoryName);
                if (!ret)
                {
                    Library.GetError(engine);
                }
            }
        }


        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.U1)]
        private unsafe delegate bool ConfigureD(void* engine, void* target, void* charset, voString* bundleName, voString* configurationName, void* configurable);

        /// <summary>
        /// Every argument is validated before any delegate lookup or encoding, so invalid input
        /// never reaches native code.
        /// </summary>
        public unsafe void Configure(EngineObject target, String bundleName, String configurationName, EngineObject configurable)
        {
            if (target == null)
            {
                throw new NullReferenceException("invalid target: null is not allowed");
            }

            if (bundleName == null)
            {
                throw new NullReferenceException("invalid bundle name: null is not allowed");
            }

            if (bundleName.Length == 0)
            {
                throw new ArgumentException("invalid bundleName: empty string is not allowed");
            }

            if (configurationName == null)
            {
                throw new NullReferenceException("invalid configuration name: null is not allowed");
            }

            if (configurationName.Length == 0)
            {
                throw new ArgumentException("invalid configurationName: empty string is not allowed");
            }

            if (configurable == null)
            {
                throw new NullReferenceException("invalid configurable: null is not allowed");
            }

            Engine engineObj_ = target.Engine;
            void* engine = engineObj_.NativeReference;
            void* nativeReference = target.NativeReference;
            // Only the configurable's native pointer crosses the boundary; its managed wrapper is
            // not passed.
            void* nativeReference_ = configurable.NativeReference;
            ConfigureD configure = Library.GetDelegateForInterfaceFunction<ConfigureD>(engine, nativeReference, IFACE, CONFIGURE);
            voString cs_bundleName;
            voString cs_configurationName;

            cs_bundleName = new voString();
            cs_configurationName = new voString();
            byte[] bundleNameBytes_ = System.Text.Encoding.UTF8.GetBytes(bundleName);
            byte[] configurationNameBytes_ = System.Text.Encoding.UTF8.GetBytes(configurationName);
            // The two fixed blocks nest so that both name buffers stay pinned while the native
            // call runs.
            fixed (byte* bundleNamePtr_ = bundleNameBytes_)
            {
                cs_bundleName.bytes = bundleNamePtr_;
                cs_bundleName.byteCount = (UIntPtr)bundleNameBytes_.Length;

                fixed (byte* configurationNamePtr_ = configurationNameBytes_)
                {
                    cs_configurationName.bytes = configurationNamePtr_;
                    cs_configurationName.byteCount = (UIntPtr)configurationNameBytes_.Length;

                     bool ret = configure(engine, nativeReference, null, &cs_bundleName, &cs_configurationName, nativeReference_);
                    if (!ret)
                    {
                        Library.GetError(engine);
                    }
                }
            }
        }


        /// <summary>
        /// Returns a raw object pointer instead of a bool, so success cannot be read from the
        /// return value.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        private unsafe delegate void* CreateConfigurerD(void* engine, void* target, void* configurable);

        public unsafe Configurer CreateConfigurer(EngineObject target, EngineObject configurable)
        {
            if (target == null)
            {
                throw new NullReferenceException("invalid target: null is not allowed");
            }

            if (configurable == null)
            {
                throw new NullReferenceException("invalid configurable: null is not allowed");
            }

            Engine engineObj_ = target.Engine;
            void* engine = engineObj_.NativeReference;
            void* nativeReference = target.NativeReference;
            void* nativeReference_ = configurable.NativeReference;
            CreateConfigurerD createConfigurer = Library.GetDelegateForInterfaceFunction<CreateConfigurerD>(engine, nativeReference, IFACE, CREATE_CONFIGURER);
            // The result pointer is checked only after the engine's error state has been queried.
            var retValue = createConfigurer(engine, nativeReference, nativeReference_);
            // no return check
            Library.GetError(engine, false);
            // A null pointer maps to a null Configurer instead of a wrapper around nothing.
            if (retValue == null)
            {
                return null;
            }
            else
            {
                // The factory wraps the pointer with the owning engine, and the cast assumes the
                // native object is a configurer.
                return (Configurer)EngineObjectFactory.Create(engineObj_, retValue);
            }
        }


        /// <summary>
        /// Collects the strings delivered by the native list callback into a list that the caller
        /// owns and reads after the call.
        /// </summary>
        public class StringListHandler_ : IStringListHandler
        {
            private List<String> stringList;
            public StringListHandler_(List<String> stringList)
            {
                this.stringList = stringList;

            }

            ~StringListHandler_()
            {
            }

            /// <summary>
            /// Appends each item in arrival order; duplicates are kept as delivered.
            /// </summary>
            public void OnCompletion(String item)
            {
                stringList.Add(item);
            }
        }

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.U1)]
        private unsafe delegate bool ListBundlesD(void* engine, void* target, void* charset, voStringListCallback callback, void* userParam);

        /// <summary>
        /// The list is created empty, so a native call that delivers no items gives an empty array.
        /// </summary>
        public unsafe String[] ListBundles(EngineObject target)
        {
            if (target == null)
            {
                throw new NullReferenceException("invalid target: null is not allowed");
            }

            Engine engineObj_ = target.Engine;
            void* engine = engineObj_.NativeReference;
            void* nativeReference = target.NativeReference;
            ListBundlesD listBundles = Library.GetDelegateForInterfaceFunction<ListBundlesD>(engine, nativeReference, IFACE, LIST_BUNDLES);
            List<String> stringList = new List<String>();
            StringListHandler_ cs_callback = new StringListHandler_(stringList);
            // Bridges the managed handler to the native callback, and its Callback is what the
            // native function invokes for each item.
            StringListHandler handler_ = new StringListHandler(engineObj_, cs_callback);

            // The userParam pointer is passed as null.
            bool ret = listBundles(engine, nativeReference, null, handler_.Callback, null);
            // Destroy runs right after the native call and before the error check, so the handler
            // is released even if the error path does not return normally.
            handler_.Destroy();
            if (!ret)
            {
                Library.GetError(engine);
            }
            // Copies the gathered items into a new array; later changes to the list would not
            // affect it.
            return stringList.ToArray();
        }


        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.U1)]
        private unsafe delegate bool ListConfigurationsD(void* engine, void* target, void* charset, voString* bundleName, voStringListCallback callback, void* userParam);

        /// <summary>
        /// The bundle name stays pinned for the whole callback sequence, because the native side
        /// may read it while it delivers items.
        /// </summary>
        public unsafe String[] ListConfigurations(EngineObject target, String bundleName)
        {
            if (target == null)
            {
                throw new NullReferenceException("invalid target: null is not allowed");
            }

            if (bundleName == null)
            {
                throw new NullReferenceException("invalid bundle name: null is not allowed");
            }

            if (bundleName.Length == 0)
            {
                throw new ArgumentException("invalid bundleName: empty string is not allowed");
            }

            Engine engineObj_ = target.Engine;
            void* engine = engineObj_.NativeReference;
            void* nativeReference = target.NativeReference;
            ListConfigurationsD listConfigurations = Library.GetDelegateForInterfaceFunction<ListConfigurationsD>(engine, nativeReference, IFACE, LIST_CONFIGURATIONS);
            voString cs_bundleName;

            cs_bundleName = new voString();
            byte[] bundleNameBytes_ = System.Text.Encoding.UTF8.GetBytes(bundleName);
            fixed (byte* bundleNamePtr_ = bundleNameBytes_)
            {
                cs_bundleName.bytes = bundleNamePtr_;
                cs_bundleName.byteCount = (UIntPtr)bundleNameBytes_.Length;

                List<String> stringList = new List<String>();
                StringListHandler_ cs_callback = new StringListHandler_(stringList);
                StringListHandler handler_ = new StringListHandler(engineObj_, cs_callback);

                // Every item is delivered through the callback during this call, before the
                // handler is destroyed.
                bool ret = listConfigurations(engine, nativeReference, null, &cs_bundleName, handler_.Callback, null);
                handler_.Destroy();
                if (!ret)
                {
                    Library.GetError(engine);
                }
                return stringList.ToArray();
            }
        }


        /// <summary>
        /// Returns an int instead of a bool, so failure is signalled with a sentinel value.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        private unsafe delegate int GetConfigurationTypeD(void* engine, void* target, void* charset, voString* bundleName, voString* configurationName);

        /// <summary>
        /// Both names must be non-null and non-empty before the native lookup.
        /// </summary>
        public unsafe ConfigurationType GetConfigurationType(EngineObject target, String bundleName, String configurationName)
        {
            if (target == null)
            {
                throw new NullReferenceException("invalid target: null is not allowed");
            }

            if (bundleName == null)
            {
                throw new NullReferenceException("invalid bundle name: null is not allowed");
            }

            if (bundleName.Length == 0)
            {
                throw new ArgumentException("invalid bundleName: empty string is not allowed");
            }

            if (configurationName == null)
            {
                throw new NullReferenceException("invalid configuration name: null is not allowed");
            }

            if (configurationName.Length == 0)
            {
                throw new ArgumentException("invalid configurationName: empty string is not allowed");
            }

            void* engine = target.Engine.NativeReference;
            void* nativeReference = target.NativeReference;
            GetConfigurationTypeD getConfigurationType = Library.GetDelegateForInterfaceFunction<GetConfigurationTypeD>(engine, nativeReference, IFACE, GET_CONFIGURATION_TYPE);
            voString cs_bundleName;
            voString cs_configurationName;

            cs_bundleName = new voString();
            cs_configurationName = new voString();
            byte[] bundleNameBytes_ = System.Text.Encoding.UTF8.GetBytes(bundleName);
            byte[] configurationNameBytes_ = System.Text.Encoding.UTF8.GetBytes(configurationName);
            fixed (byte* bundleNamePtr_ = bundleNameBytes_)
            {
                cs_bundleName.bytes = bundleNamePtr_;
                cs_bundleName.byteCount = (UIntPtr)bundleNameBytes_.Length;

                fixed (byte* configurationNamePtr_ = configurationNameBytes_)
                {
                    cs_configurationName.bytes = configurationNamePtr_;
                    cs_configurationName.byteCount = (UIntPtr)configurationNameBytes_.Length;

                     int retValue = getConfigurationType(engine, nativeReference, null, &cs_bundleName, &cs_configurationName);
                    // -1 marks failure; any other value is read as a ConfigurationType member.
                    if (retValue == -1)
                    {
                        Library.GetError(engine);
                    }
                    // The raw int is cast directly, so a value with no matching enum member still
                    // produces a ConfigurationType.
                    return (ConfigurationType)retValue;
                }
            }
        }

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.U1)]
        private unsafe delegate bool GetConfigurationScriptD(void* engine, void* target, void* charset, voString* bundleName, voString* configurationName, voString* configurationScript);

        /// <summary>
        /// Only null names are rejected here; empty strings reach the native call.
        /// </summary>
        public unsafe String GetConfigurationScript(EngineObject target, String bundleName, String configurationName)
        {
            if (target == null)
            {
                throw new NullReferenceException("invalid target: null is not allowed");
            }

            if (bundleName == null)
            {
                throw new NullReferenceException("invalid bundle name: null is not allowed");
            }

            if (configurationName == null)
            {
                throw new NullReferenceException("invalid configuration name: null is not allowed");
            }

            void* engine = target.Engine.NativeReference;
            void* nativeReference = target.NativeReference;
            GetConfigurationScriptD getConfigurationScript = Library.GetDelegateForInterfaceFunction<GetConfigurationScriptD>(engine, nativeReference, IFACE, GET_CONFIGURATION_SCRIPT);
            byte[] bundleNameBytes_ = System.Text.Encoding.UTF8.GetBytes(bundleName);
            byte[] configurationNameBytes_ = System.Text.Encoding.UTF8.GetBytes(configurationName);
            // Both name buffers are pinned together, and they stay pinned across both native
            // calls.
            fixed (byte* bundleNamePtr_ = bundleNameBytes_, configurationNamePtr_ = configurationNameBytes_)
            {
                voString cs_bundleName = new voString { bytes = bundleNamePtr_, byteCount = (UIntPtr)bundleNameBytes_.Length };
                voString cs_configurationName = new voString { bytes = configurationNamePtr_, byteCount = (UIntPtr)configurationNameBytes_.Length };
                // Two passes: the first call with no buffer gives the byte count, the second fills it.
                voString cs_script = new voString();
                if (!getConfigurationScript(engine, nativeReference, null, &cs_bundleName, &cs_configurationName, &cs_script))
                {
                    Library.GetError(engine);
                }
                // The size reported by the first call decides the buffer size; for example, a
                // 12-byte script gives a 12-byte array, and a zero count gives an empty array.
                byte[] scriptBytes_ = new byte[(uint)cs_script.byteCount];
                fixed (byte* scriptPtr_ = scriptBytes_)
                {
                    cs_script.bytes = scriptPtr_;
                    // A zero-length result skips the second call entirely, so an empty script
                    // costs only one native call.
                    if (scriptBytes_.Length != 0 && !getConfigurationScript(engine, nativeReference, null, &cs_bundleName, &cs_configurationName, &cs_script))
                    {
                        Library.GetError(engine);
                    }
                }
                // Decodes exactly byteCount bytes, so no terminator is expected or needed.
                return System.Text.Encoding.UTF8.GetString(scriptBytes_);
            }
        }

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.U1)]
        private unsafe delegate bool SetEnvD(void* engine, void* target, void* charset, voString* name, voString* value);

        /// <summary>
        /// An empty name is rejected here, but an empty value is allowed and becomes a zero-byte
        /// voString.
        /// </summary>
        public unsafe void SetEnv(EngineObject target, String name, String value)
        {
            if (target == null)
            {
                throw new NullReferenceException("invalid target: null is not allowed");
            }

            if (name == null)
            {
                throw new NullReferenceException("invalid name: null is not allowed");
            }

            if (name.Length == 0)
            {
                throw new ArgumentException("invalid name: empty string is not allowed");
            }

            Engine engineObj_ = target.Engine;
            void* engine = engineObj_.NativeReference;
            void* nativeReference = target.NativeReference;
            SetEnvD setEnv = Library.GetDelegateForInterfaceFunction<SetEnvD>(engine, nativeReference, IFACE, SET_ENV);
            voString cs_name;
            voString cs_value;

            cs_name = new voString();
            cs_value = new voString();
            byte[] nameBytes_ = System.Text.Encoding.UTF8.GetBytes(name);
            byte[] valueBytes_ = System.Text.Encoding.UTF8.GetBytes(value);
            fixed (byte* namePtr_ = nameBytes_)
            {
                cs_name.bytes = namePtr_;
                cs_name.byteCount = (UIntPtr)nameBytes_.Length;

                fixed (byte* valuePtr_ = valueBytes_)
                {
                    cs_value.bytes = valuePtr_;
                    cs_value.byteCount = (UIntPtr)valueBytes_.Length;

                     // Both buffers are pinned only for this call, so the native side has to copy
                     // anything it keeps.
                     bool ret = setEnv(engine, nativeReference, null, &cs_name, &cs_value);
                    if (!ret)
                    {
                        Library.GetError(engine);
                    }
                }
            }
        }

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.U1)]
        private unsafe delegate bool GetEnvD(void* engine, void* target, void* charset, voString* name, voString* value);

        /// <summary>
        /// Unlike SetEnv, this method does not reject an empty name; only null is refused.
        /// </summary>
        public unsafe String GetEnv(EngineObject target, String name)
        {
            if (target == null)
            {
                throw new NullReferenceException("invalid target: null is not allowed");
            }

            if (name == null)
            {
                throw new NullReferenceException("invalid name: null is not allowed");
            }

            void* engine = target.Engine.NativeReference;
            void* nativeReference = target.NativeReference;
            GetEnvD getEnv = Library.GetDelegateForInterfaceFunction<GetEnvD>(engine, nativeReference, IFACE, GET_ENV);
            byte[] nameBytes_ = System.Text.Encoding.UTF8.GetBytes(name);
            fixed (byte* namePtr_ = nameBytes_)
            {
                voString cs_name = new voString { bytes = namePtr_, byteCount = (UIntPtr)nameBytes_.Length };
                // Two passes, as in GetConfigurationScript.
                voString cs_value = new voString();
                if (!getEnv(engine, nativeReference, null, &cs_name, &cs_value))
                {
                    Library.GetError(engine);
                }
                // The value is sized from the first call's byteCount; a missing or empty value
                // gives a zero-length array.
                byte[] valueBytes_ = new byte[(uint)cs_value.byteCount];
                fixed (byte* valuePtr_ = valueBytes_)
                {
                    cs_value.bytes = valuePtr_;
                    // The buffer is filled only when the size is nonzero, which matches the
                    // two-pass order in GetConfigurationScript.
                    if (valueBytes_.Length != 0 && !getEnv(engine, nativeReference, null, &cs_name, &cs_value))
                    {
                        Library.GetError(engine);
                    }
                }
                // A zero-byte result decodes to an empty string, never to null.
                return System.Text.Encoding.UTF8.GetString(valueBytes_);
            }
        }
    } /* IConfigurationManagerInvoker */
} /* com.gardetix.impl.configurationmanager */
