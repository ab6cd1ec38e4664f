/*
 * Lists 256 switch entries for type 11 in eight blocks of 32, four switches on PA followed by four
 * on PB. Each entry's byte is its position, 32 × block + port bit, where blocks 0–3 are PA
 * switches 1–4 and blocks 4–7 are PB switches 1–4.
 */
using System.Windows.Forms;

namespace SettingEdit
{
    class EnhancedSwitch:CmdRoot
    {
        public EnhancedSwitch()
        {
        }
        public override byte GetIndex()
        {
            return 11;
        }
        public override void PrimeCBO(ComboBox cbo)
        {
            cbo.Items.Clear();

            // The order of these eight loops fixes the byte values; reordering them changes what
            // every later entry sends.
            for (int ndx = 00; ndx <= 31; ndx++)
            {
                cbo.Items.Add("PA:" + ndx.ToString("00") + " Switch 1");
            }
            for (int ndx = 00; ndx <= 31; ndx++)
            {
                cbo.Items.Add("PA:" + ndx.ToString("00") + " Switch 2");
            }
            for (int ndx = 00; ndx <= 31; ndx++)
            {
                cbo.Items.Add("PA:" + ndx.ToString("00") + " Switch 3");
            }
            for (int ndx = 00; ndx <= 31; ndx++)
            {
                cbo.Items.Add("PA:" + ndx.ToString("00") + " Switch 4");
            }
            for (int ndx = 00; ndx <= 31; ndx++)
            {
                cbo.Items.Add("PB:" + ndx.ToString("00") + " Switch 1");
            }
            for (int ndx = 00; ndx <= 31; ndx++)
            {
                cbo.Items.Add("PB:" + ndx.ToString("00") + " Switch 2");
            }
            for (int ndx = 00; ndx <= 31; ndx++)
            {
                cbo.Items.Add("PB:" + ndx.ToString("00") + " Switch 3");
            }
            for (int ndx = 00; ndx <= 31; ndx++)
            {
                cbo.Items.Add("PB:" + ndx.ToString("00") + " Switch 4");
            }

            cbo.SelectedIndex = 0;
            m_cbo = cbo;
        }
        public override byte Extract()
        {
            // Example: "PB:03 Switch 2" is in block 5, so it gives 5 × 32 + 3 = 163; the last
            // entry, 255, still fits in a byte.
            byte bytReturn = (byte) this.m_cbo.SelectedIndex;
            return bytReturn;
        }
    }
}
