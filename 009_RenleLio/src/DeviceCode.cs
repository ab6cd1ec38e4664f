/*
 * Holds device-type codes as static values, read without creating an instance.
 */
using System.Xml.Serialization;

namespace RenleLio
{
    /// <summary>
    /// Summary description for Device.
    /// </summary>
    public class DeviceCode
    {
        public DeviceCode()
        {
        }
        public static byte DALI_CYVETIA_SWITCH = 0xB5;
        public static byte DALI_CYVETIA_PIR = 0xB6;
        public static byte DALI_CYVETIA_SENSOR = 0xB7;
        public static byte DALI_CYVETIA_PE = 0xFD;
        public static byte DALI_DEVICETYPE_MSENSOR = 0xFE;
        public static byte DALI_DEVICETYPE_MULTIPLE = 0xFF;
        /// <summary>
        /// Declared as int because 0x100 is one past the byte range of 0x00 to 0xFF.
        /// </summary>
        public static int DALI_DC0402_VIRTUAL = 0x100;
    }
}
