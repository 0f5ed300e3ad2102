// The watch engine's user settings (My.MySettings.Default): the second trial key and the upgrade flag.
using System.Configuration;

namespace DirectoryWatcher.My {
    internal sealed class MySettings : ApplicationSettingsBase {
        public static MySettings Default { get; } = (MySettings)Synchronized(new MySettings());

        [UserScopedSetting, DefaultSettingValue("True")]
        public bool UpdateRequired {
            get { return (bool)this["UpdateRequired"]; }
            set { this["UpdateRequired"] = value; }
        }

        [UserScopedSetting, DefaultSettingValue("")]
        public string Dev {
            get { return (string)this["Dev"]; }
            set { this["Dev"] = value; }
        }
    }
}
