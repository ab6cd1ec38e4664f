/*
 * Holds four fixed status texts that tell whether the current configuration came from a file or a
 * device, and whether it was modified.
 */
using System.Linq;

namespace SensorEdit
{
    public class SwitchConst
    {
        public const string TEXT_CONFIG_FILE_ORIGINAL = "Current configuration is from the file";
        public const string TEXT_CONFIG_DEVICE_ORIGINAL = "Current configuration is from the device";
        public const string TEXT_CONFIG_FILE_MODIFIED = "Configuration is from the file (Modified)";
        public const string TEXT_CONFIG_DEVICE_MODIFIED = "Configuration is from the device (Modified)";
    }
}
