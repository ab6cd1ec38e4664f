/*
 * Supplies the five override and occupancy actions for type 9; the byte sent is the zero-based
 * list position, so "Set Override" gives 0 and "Clear Occupied" gives 4.
 */
using System.Windows.Forms;

namespace SettingEdit
{
    class CancelOverride : CmdRoot
    {
        public CancelOverride()
        {
        }
        public override byte GetIndex()
        {
            return 9;
        }
        public override void PrimeCBO(ComboBox cbo)
        {
            cbo.Items.Clear();
            cbo.Items.Add("Set Override");
            cbo.Items.Add("Clear Override");
            cbo.Items.Add("Clear and Recall Last");
            cbo.Items.Add("Set Occupied");
            cbo.Items.Add("Clear Occupied");

            cbo.SelectedIndex = 0;
            // Kept so that Extract reads this same box.
            this.m_cbo = cbo;
        }
        public override byte Extract()
        {
            byte bytReturn = (byte)this.m_cbo.SelectedIndex;
            return bytReturn;
        }
    }
}
