using System.Configuration;

namespace EGAddin.Properties
{
	/// <summary>
	/// Settings of this assembly. The host program's .config sets them in its applicationSettings
	/// section EGAddin.Properties.Settings.
	/// </summary>
	public sealed class Settings : ApplicationSettingsBase
	{
		private static Settings defaultInstance = (Settings)Synchronized(new Settings());

		public static Settings Default
		{
			get
			{
				return defaultInstance;
			}
		}

		/// <summary>
		/// The address of the life expectancy web service.
		/// </summary>
		[ApplicationScopedSetting]
		[SpecialSetting(SpecialSetting.WebServiceUrl)]
		[DefaultSettingValue("")]
		public string EGAddin_RemoteLE_XigniteRetirement
		{
			get
			{
				return (string)this["EGAddin_RemoteLE_XigniteRetirement"];
			}
		}
	}
}
