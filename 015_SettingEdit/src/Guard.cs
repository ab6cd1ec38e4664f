/*
 * Lists 256 sequence and step pairs for type 8. The outer loop is the step and the inner the
 * sequence, so the byte sent is 32 × (step − 1) + (sequence − 1); "SEQ:05Step:02" gives 36.
 */
using System.Windows.Forms;

namespace SettingEdit
{
    class Guard :  CmdRoot
    {
        public Guard()
        {
        }
        public override byte GetIndex()
        {
            return 8;
        }
        public override void PrimeCBO(ComboBox cbo)
        {
            cbo.Items.Clear();
            for (int i = 1; i <= 8; i++)
            {
                for (int j = 1; j <= 32; j++)
                {
                    cbo.Items.Add("SEQ:" + j.ToString("00") + "Step:" + i.ToString("00"));
                }
            }

            cbo.SelectedIndex = 0;
            this.m_cbo = cbo;
        }
        public override byte Extract()
        {
            byte bytReturn = (byte)this.m_cbo.SelectedIndex;
            return bytReturn;
        }

    }
}
