/*
 * Splits a DALI target byte into broadcast, group and direct flags plus an address number.
 */
using System;

namespace SensorEdit
{
	class DALIUtils
	{
        #region "BIT FIELDS FOR ADDRESSES"

        public static void ExtractTarget(byte Target, out bool bBroadcast, out bool bGroup, out bool bDirect, out byte bAddress)
        {
            //NOT GROUP BIT RESET?
            if ((Target & 0x1) > 0)
            {
                bDirect = false;
            }
            else
            {
                bDirect = true;
            }

            // Group bits?
            if ((Target & 0x80) > 0 && Target < 0xfe)
            {
                bGroup = true;
            }
            else
            {
                bGroup = false;
            }

            //ADDRESS
            if (Target < 254)
            {
                // Drops bit 7 and bit 0, so for 0x85, (0x05)/2 gives address 2 with bGroup true.
                bAddress = Convert.ToByte((Target & 0x7f) / 2);
                bBroadcast = false;
            }
            else
            {
                // Values of 254 and above count as broadcast, so 0xFF gives address 0 and bGroup
                // false.
                bAddress = 0;
                bBroadcast = true;
            }
        }
		#endregion
	}
}
