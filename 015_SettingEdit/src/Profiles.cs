/*
 * Lists four profiles for type 6 and sends them one-based: position 0 ("Profile:01") gives 1 and
 * position 3 gives 4.
 */
using System.Windows.Forms;

namespace SettingEdit
{
    class Profiles : CmdRoot
    {
        public Profiles()
        {
        }
        public override byte GetIndex()
        {
            return 6;
        }
        public override void PrimeCBO(ComboBox cbo)
        {
            cbo.Items.Clear();
            for (int i = 1; i < 5; i++)
            {
                cbo.Items.Add("Profile:" + i.ToString("00"));
            }
            cbo.SelectedIndex = 0;
            m_cbo = cbo;
        }
        public override byte Extract()
        {
            // Profiles start at 0 internally
            byte bytReturn = (byte)(this.m_cbo.SelectedIndex + 1);
            return bytReturn;
        }

        public override int SetValue(byte btCmd)
        {
            // Subtracts one to turn the profile byte back into a list position; byte 0 gives −1.
            int nReturn = (int)btCmd;

            return nReturn - 1;
        }

    }
}
