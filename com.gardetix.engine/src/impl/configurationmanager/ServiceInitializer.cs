namespace com.gardetix.impl.configurationmanager
{
	using com.gardetix.configurationmanager;
	using com.gardetix.impl.engine;

	/// <summary>
	/// Maps the configuration manager's native type ids to their managed wrapper classes.
	/// </summary>
	public sealed class ServiceInitializer
	{
		/// <summary>
		/// Empty on purpose. Calling it forces the static constructor to run, which registers the
		/// types.
		/// </summary>
		public static void Initialize()
		{
		}

		private ServiceInitializer()
		{
		}

		static ServiceInitializer()
		{
			EngineObjectFactory.Register((int) VO_CONFIGURATIONMANAGER_T.VO_ConfigurationManager, typeof(ConfigurationManager));
			EngineObjectFactory.Register((int) VO_CONFIGURATIONMANAGER_T.VO_Configurer, typeof(Configurer));
		}
	}
}
