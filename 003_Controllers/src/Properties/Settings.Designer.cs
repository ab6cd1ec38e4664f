namespace Controllers.Properties {
    
    
    /// <summary>
    /// The order (a Dynamic LINQ order string) of the controller and group lists for each column
    /// that can be clicked, and the current order of each list, kept between runs.
    /// </summary>
    internal sealed partial class Settings : global::Dali.Common.DaliSettings {
        
        public Settings() {
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("SiteID,ControllerID")]
        public string CnSiteFilter {
            get { return ((string)(this["CnSiteFilter"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ControllerID,SiteID")]
        public string CnControllerFilter {
            get { return ((string)(this["CnControllerFilter"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Description,SiteID,ControllerID")]
        public string CnDescriptionFilter {
            get { return ((string)(this["CnDescriptionFilter"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Location,SiteID,ControllerID")]
        public string CnLocationFilter {
            get { return ((string)(this["CnLocationFilter"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BuildingLevel,SiteID,ControllerID")]
        public string CnLevelFilter {
            get { return ((string)(this["CnLevelFilter"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("LineA,SiteID,ControllerID")]
        public string CnLineAFilter {
            get { return ((string)(this["CnLineAFilter"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("LineB,SiteID,ControllerID")]
        public string CnLineBFilter {
            get { return ((string)(this["CnLineBFilter"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("IPAddress,SiteID,ControllerID")]
        public string CnIPAddressFilter {
            get { return ((string)(this["CnIPAddressFilter"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("SubnetMask,SiteID,ControllerID")]
        public string CnSubnetMaskFilter {
            get { return ((string)(this["CnSubnetMaskFilter"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("SiteID,ControllerID,Code")]
        public string GroupSiteFilter {
            get { return ((string)(this["GroupSiteFilter"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ControllerID,SiteID,Code")]
        public string GroupControllerFilter {
            get { return ((string)(this["GroupControllerFilter"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("BuildingLevel,SiteID,ControllerID,Code")]
        public string GroupLevelFilter {
            get { return ((string)(this["GroupLevelFilter"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Address,SiteID,ControllerID,Code")]
        public string GroupAddressFilter {
            get { return ((string)(this["GroupAddressFilter"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Code,SiteID,ControllerID")]
        public string GroupCodeFilter {
            get { return ((string)(this["GroupCodeFilter"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Description,SiteID,ControllerID")]
        public string GroupDescriptionFilter {
            get { return ((string)(this["GroupDescriptionFilter"])); }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("SiteID,ControllerID")]
        public string ControllerCurrentFilter {
            get { return ((string)(this["ControllerCurrentFilter"])); }
            set { this["ControllerCurrentFilter"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("SiteID,ControllerID")]
        public string GroupCurrentFilter {
            get { return ((string)(this["GroupCurrentFilter"])); }
            set { this["GroupCurrentFilter"] = value; }
        }
    }
}
