/*
 * Fills the value list with the 255 arc levels "000" to "254", and Extract returns the selected
 * position, which equals the level. In the form, an ARC value is read from numARC instead.
 */
using System.Windows.Forms;

namespace SettingEdit
{
    class DaliArc : CmdRoot
    {
        public DaliArc()
        {
        }
        public override byte GetIndex()
        {
            return 1;
        }
        public override void PrimeCBO(ComboBox cbo)
        {
            cbo.Items.Clear();
            for (int ndx = 0; ndx < 255; ndx++)
            {
                cbo.Items.Add(ndx.ToString("000"));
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
