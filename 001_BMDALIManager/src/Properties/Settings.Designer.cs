namespace BMDALI_Manager.Properties {
    
    
    internal sealed partial class Settings : global::Dali.Common.DaliSettings {
        
        public Settings() {
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool BroadcastSearch {
            get { return ((bool)(this["BroadcastSearch"])); }
            set { this["BroadcastSearch"] = value; }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("DCBMMonitor.exe")]
        public string DCBMMonitor {
            get { return ((string)(this["DCBMMonitor"])); }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("127.0.0")]
        public string SearchBase {
            get { return ((string)(this["SearchBase"])); }
            set { this["SearchBase"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("1")]
        public byte SearchStart {
            get { return ((byte)(this["SearchStart"])); }
            set { this["SearchStart"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("10")]
        public byte SearchEnd {
            get { return ((byte)(this["SearchEnd"])); }
            set { this["SearchEnd"] = value; }
        }
    }
}
