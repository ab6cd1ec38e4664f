/*
 * Offers 128 input and NV enable and disable entries for type 7 in four blocks of 32, and converts
 * between list position and command byte by spreading the blocks apart: the byte is 64 × block +
 * bit. Extract and SetValue are inverses over these ranges.
 */
using System.Windows.Forms;

namespace SettingEdit
{
    class DaliIOControl : CmdRoot
    {
        public DaliIOControl()
        { 
        }

        public override byte GetIndex()
        {
            return 7;
        }
        public override void PrimeCBO(ComboBox cbo)
        {
            cbo.Items.Clear();
            for(int ndx = 0; ndx <= 31; ndx++)
            {
                cbo.Items.Add("Enable IN:" + ndx.ToString("00"));
            }
            for (int ndx = 0; ndx <= 31; ndx++)
            {
                cbo.Items.Add("Enable NV:" + ndx.ToString("00"));
            }
            for (int ndx = 0; ndx <= 31; ndx++)
            {
                cbo.Items.Add("Disable IN:" + ndx.ToString("00"));
            }
            for (int ndx = 0; ndx <= 31; ndx++)
            {
                cbo.Items.Add("Disable NV:" + ndx.ToString("00"));
            }

            cbo.SelectedIndex = 0;
            m_cbo = cbo;
        }
        public override byte Extract()
        {
            byte bytReturn;
            int nSel = m_cbo.SelectedIndex;
            // Block 0, "Enable IN", is sent as its position, 0 to 31.
            if (nSel >= 0 && nSel <= 31)
            {
                bytReturn = (byte)nSel;
            }
            else if (nSel >= 32 && nSel <= 63)
            {
                // Position 32 + n becomes 64 + n, e.g. "Enable NV:05" at position 37 gives 69.
                bytReturn = (byte)(32 + nSel); // NV
            }
            else if (nSel >= 64 && nSel <= 95)
            {
                // Position 64 + n becomes 128 + n, e.g. "Disable IN:02" at 66 gives 130.
                bytReturn = (byte)(64 + nSel); // De-assert (ON)
            }
            else            // from 96 to 127 
            {
                // Positions 96 to 127 become 192 to 223; the last, 127, gives 223, which still
                // fits in a byte.
                bytReturn = (byte) (96 + nSel); // De-assert with NV
            }
            return bytReturn;
        }

        /// <summary>
        /// Undoes Extract by range: 69 gives 37, 130 gives 66, and any byte outside 0–31, 64–95 and
        /// 128–159 is treated as the last block, so 192 gives 96.
        /// </summary>
        public override int SetValue(byte nIndex)
        {
            byte nValue;
            if (nIndex >= 0 && nIndex <= 31) // enable this IN bit
            {
                nValue = nIndex;
            }
            else if (nIndex >= 64 && nIndex <= 95)// Enable NV IB bit
            {
                nValue = (byte)(nIndex - 32);
            }
            else if (nIndex >= 128 && nIndex <= 159)// Disable with this IN bit
            {
                nValue = (byte)(nIndex - 64);
            }
            else          // Disable with this NV bit
            {
                nValue = (byte)(nIndex-96);
            }

            return nValue;

        }

    }

}
