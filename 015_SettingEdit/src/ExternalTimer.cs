/*
 * Lists 100 external timers for type 10, labelled from one but sent as a zero-based position, so
 * "Timer 001" gives 0 and "Timer 100" gives 99.
 */
using System.Windows.Forms;

namespace SettingEdit
{
    class ExternalTimer : CmdRoot
    {
        public ExternalTimer()
        {
        }
        public override byte GetIndex()
        {
            return 10;
        }
        public override void PrimeCBO(ComboBox cbo)
        {
            cbo.Items.Clear();
            for (int i = 1; i <= 100; i++)
                cbo.Items.Add("Timer " + i.ToString("000"));

            cbo.SelectedIndex = 0;
            this.m_cbo = cbo;
        }
        public override byte Extract()
        {
            byte bytReturn = (byte) this.m_cbo.SelectedIndex ;
            return bytReturn;
        }   
   }
}
