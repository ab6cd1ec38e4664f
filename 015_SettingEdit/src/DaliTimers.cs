/*
 * Lists seven timer adjustment and download actions. Extract returns the list position, and
 * ExtractString returns that same position prefixed with "01".
 */
using System.Windows.Forms;

namespace SettingEdit
{
    class DaliTimers : CmdRoot
    {
        public DaliTimers()
        {
        }
        public override byte GetIndex()
        {
            return 8;
        }
        public override void PrimeCBO(ComboBox cbo)
        {
            cbo.Items.Clear();
            cbo.Items.Add("Hours+");
            cbo.Items.Add("Hours-");
            cbo.Items.Add("Mins+");
            cbo.Items.Add("Mins-");
            cbo.Items.Add("Schedule+");
            cbo.Items.Add("Schedule-");
            cbo.Items.Add("Download");
            cbo.SelectedIndex = 0;

            this.m_cbo = cbo;
        }
        public override byte Extract()
        {
            // Positions 0 to 6 are sent unchanged as the byte.
            byte bytReturn = (byte)this.m_cbo.SelectedIndex;
            return bytReturn;
        }

        public override string ExtractString()
        {
            byte nVal = (byte)this.m_cbo.SelectedIndex;

            // The position is padded to two digits, so "Download" at position 6 yields "0106" and
            // "Hours+" yields "0100".
            string strReturn = "01" + nVal.ToString("00");
            return strReturn;
        }
    }
}
