using System.Configuration;

namespace Dali.Common
{
    /// <summary>
    /// The programs' user settings. Mono's settings provider saves a user setting that still holds
    /// its default as an empty value, so every setting is set to what it holds before the save
    /// (through its property value, which raises no PropertyChanged that could save again).
    /// </summary>
    public abstract class DaliSettings : ApplicationSettingsBase
    {
        public override void Save()
        {
            foreach (SettingsProperty property in Properties)
                PropertyValues[property.Name].PropertyValue = this[property.Name];
            base.Save();
        }
    }
}
