/*
 * Lists 64 port-bit entries for type 14, with PA:00–PA:31 at positions 0–31 and PB:00–PB:31 at
 * positions 32–63. The byte sent is the position, so "PB:05" gives 37.
 */
using System.Windows.Forms;

namespace SettingEdit
{
    class EnhancedExtended : CmdRoot
    {
        public override byte GetIndex()
        {
            return 14;
        }
        public override void PrimeCBO(ComboBox cbo)
        {
            cbo.Items.Clear();
            for (int ndx = 0; ndx <= 31; ndx++)
            {
                cbo.Items.Add("PA:" + ndx.ToString("00"));
            }
            for (int ndx = 0; ndx <= 31; ndx++)
            {
                cbo.Items.Add("PB:" + ndx.ToString("00"));
            }

            cbo.SelectedIndex = 0;
            m_cbo = cbo;
        }
        public override byte Extract()
        {
            byte bytReturn = (byte)this.m_cbo.SelectedIndex;
            return bytReturn;
        }
    }
}
