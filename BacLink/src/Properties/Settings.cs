using System.Configuration;

namespace BacLink.Properties
{
    /// <summary>BacLink's user settings (VB My.Settings): the configuration folder and the language of the messages.</summary>
    internal sealed class Settings : ApplicationSettingsBase
    {
        public static Settings Default { get; } = (Settings)Synchronized(new Settings());

        /// <summary>The folder whose *.cfg configurations the main window lists</summary>
        [UserScopedSetting]
        [DefaultSettingValue("")]
        public string ConfigurationPath
        {
            get => (string)this[nameof(ConfigurationPath)];
            set => this[nameof(ConfigurationPath)] = value;
        }

        /// <summary>Culture code of the program's messages ("en" by default)</summary>
        [UserScopedSetting]
        [DefaultSettingValue("en")]
        public string MessagesCultureCode
        {
            get => (string)this[nameof(MessagesCultureCode)];
            set => this[nameof(MessagesCultureCode)] = value;
        }
    }
}
