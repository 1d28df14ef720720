/*
 * Wraps a native configurer bound to one configurable object, so callers can apply a named bundle
 * configuration or run a script, then read or clear the messages it produces. Every method
 * forwards to a single shared IConfigurerInvoker with this instance as the target, and the static
 * constructor runs ServiceInitializer.Initialize before first use.
 */
using System;
using com.gardetix.engine;
using com.gardetix.configurationmanager;
using com.gardetix.impl.engine;
using com.gardetix.impl.configurationmanager;

namespace com.gardetix.configurationmanager
{
    public sealed class Configurer : EngineObject
    {
        private static readonly IConfigurerInvoker iConfigurerInvoker = new IConfigurerInvoker();

        static Configurer()
        {
            ServiceInitializer.Initialize();
        }

        public ConfigurationManager GetConfigurationManager()
        {
            return iConfigurerInvoker.GetConfigurationManager(this);
        }

        public EngineObject GetConfigurable()
        {
            return iConfigurerInvoker.GetConfigurable(this);
        }

        public void Apply(String bundleName, String configurationName)
        {
            iConfigurerInvoker.Apply(this, bundleName, configurationName);
        }

        public void Exec(String configurationScript)
        {
            iConfigurerInvoker.Exec(this, configurationScript);
        }

        public String GetMessages()
        {
            return iConfigurerInvoker.GetMessages(this);
        }

        public void ClearMessages()
        {
            iConfigurerInvoker.ClearMessages(this);
        }

        /// <summary>
        /// Hides the base Acquire and narrows its result, so callers keep the Configurer type.
        /// </summary>
        new public Configurer Acquire()
        {
            return (Configurer)base.Acquire();
        }

        internal unsafe Configurer(Engine engine, void* reference) : base(engine, reference)
        {
        }
    } /* Configurer */

} /* com.gardetix.configurationmanager */
