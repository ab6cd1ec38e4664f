/*
 * Offers four emergency-lighting commands for type 4, each labelled with its command number. The
 * byte sent is that number rather than the list position, and SetValue maps it back to a position.
 */
using System.Windows.Forms;

namespace SettingEdit
{
    class Emergency : CmdRoot
    {
        public Emergency()
        {
        }
        public override byte GetIndex()
        {
            return 4;
        }
        public override void PrimeCBO(ComboBox cbo)
        {
            cbo.Items.Clear();
            cbo.Items.Add("227:Start Function Test");
            cbo.Items.Add("228:Start Duration Test");
            cbo.Items.Add("229:Stop Test");
            cbo.Items.Add("240:Start Identification");

            cbo.SelectedIndex = 0;
            this.m_cbo = cbo;
        }
        public override byte Extract()
        {
            // Reads the first three characters of the selected text, so "229:Stop Test" yields
            // 229; every label must keep this three-digit prefix for the parse to work.
            byte bytReturn = byte.Parse(this.m_cbo.Text.Substring(0, 3));
            return bytReturn;
        }
        public override int SetValue(byte btCmd)
        {
            int nReturn = 0;

            // Any byte other than 227, 228, 229 or 240 falls through with 0 and selects the first
            // entry.
            switch (btCmd)
            {
                case 227:
                    nReturn = 0;
                    break;

                case 228:
                    nReturn = 1;
                    break;

                case 229:
                    nReturn = 2;
                    break;

                case 240:
                    nReturn = 3;
                    break;

            }
            return nReturn;
        }
    }
}
