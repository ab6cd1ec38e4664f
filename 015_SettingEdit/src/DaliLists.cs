/*
 * Lists twenty list starts, a plain stop and twenty numbered stops for type 5. Starts are encoded
 * as 1 to 20 and stops as 0x80 plus the stop number; SetValue reverses the encoding into a list
 * position.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace SettingEdit
{
    class DaliLists : CmdRoot
    {
        public DaliLists()
        {
        }
        public override byte GetIndex()
        {
            return 5;
        }
        public override void PrimeCBO(ComboBox cbo)
        {
            cbo.Items.Clear();
            for (int i = 1; i < 21; i++)
            {
                cbo.Items.Add("List Start:" + i.ToString("00"));
            }
            cbo.Items.Add("List Stop:");
            for (int i = 1; i < 21; i++)
            {
                cbo.Items.Add("List Stop:" + i.ToString("00"));
            }
            cbo.SelectedIndex = 0;
            m_cbo = cbo;
        }
        public override byte Extract()
        {
            byte bytReturn = (byte)(this.m_cbo.SelectedIndex + 1);

            // Position 20 is the plain "List Stop:" and becomes 0x80; position 21 ("List Stop:01")
            // gives 22, then 0x81, and position 40 gives 0x94.
            if (bytReturn == 21)
            {
                bytReturn = 0x80;
            }
            else if (bytReturn >= 21)
            {
                byte bytVal = (byte)(bytReturn - 21);
                bytReturn = (byte)(0x80 + bytVal);
            }

            return bytReturn;
        }

        /// <summary>
        /// Byte 0x81 gives 1 + 21 = 22, then position 21; 0x80 gives position 20; byte 1 gives
        /// position 0.
        /// </summary>
        public override int SetValue(byte btCmd)
        {
            int nValue;
            int nCmd = (int)btCmd;

            nValue = nCmd;              // Default.

            if (nCmd == 0x80)           // Always means 21
            {
                nValue = 21;
            }
            else if (nCmd > 0x80)
            {
                nValue = nCmd - 0x80 + 21;
            }

            return nValue - 1;                     // We use a zero based index
        }

    }
}
