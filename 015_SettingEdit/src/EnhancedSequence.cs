/*
 * Lists 128 sequence entries for type 12 in four blocks of 32: PA sequence 1, PA sequence 2, PB
 * sequence 1 and PB sequence 2. The PA blocks are sent as their position, while the PB blocks are
 * moved up by 64.
 */
using System.Windows.Forms;

namespace SettingEdit
{
    class EnhancedSequence : CmdRoot
    {
        public EnhancedSequence()
        {

        }
        public override byte GetIndex()
        {
            return 12;
        }
        public override void PrimeCBO(ComboBox cbo)
        {
            cbo.Items.Clear();
            for (int ndx = 0; ndx <= 31; ndx++)
            {
                cbo.Items.Add("PA:" + ndx.ToString("00") + " Seq 1");
            }
            for (int ndx = 0; ndx <= 31; ndx++)
            {
                cbo.Items.Add("PA:" + ndx.ToString("00") + " Seq 2");
            }
            for (int ndx = 0; ndx <= 31; ndx++)
            {
                cbo.Items.Add("PB:" + ndx.ToString("00") + " Seq 1");
            }
            for (int ndx = 0; ndx <= 31; ndx++)
            {
                cbo.Items.Add("PB:" + ndx.ToString("00") + " Seq 2");
            }
            cbo.SelectedIndex = 0;
            m_cbo = cbo;
        }
        public override byte Extract()
        {
            byte bytReturn= (byte)this.m_cbo.SelectedIndex;
            // PB entries start at position 64 and become 128; "PB:31 Seq 2" at 127 becomes 191, so
            // the bytes 64 to 127 are never produced.
            if (bytReturn >= 64)
                bytReturn += 64;

            return bytReturn;
        }
    }
}
