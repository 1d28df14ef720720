/*
 * Declares two enums that give fixed numeric codes to configuration manager and configurer names.
 */
namespace com.gardetix.impl.configurationmanager {
	public enum VO_CONFIGURATIONMANAGER_T {
		VO_ConfigurationManager = 256,
		VO_Configurer = 257
	}

	public enum VO_CONFIGURATIONMANAGER_I {
		VO_IConfigurationManager = 260,
		VO_IConfigurer = 261
	}
}
