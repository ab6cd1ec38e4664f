/*
 * Lets the user choose, separately for suspend and reinstate, not to issue, to issue now or to
 * schedule, and enables each date picker only while its schedule option is checked. OK and Cancel
 * just hide the form, and the DialogResult set on each button tells which one was pressed.
 */
using System;
using System.Windows.Forms;

namespace Controllers
{
    public partial class dlgSuspend : Form
    {
        public dlgSuspend()
        {
            InitializeComponent();
        }

        private void cmOK_Click(object sender, EventArgs e)
        {
            this.Hide();
        }

        private void cmdCancel_Click(object sender, EventArgs e)
        {
            this.Hide();
        }

        /// <summary>
        /// All three suspend buttons share this handler, so it fires for both the button losing and
        /// the one gaining the check; it reads the current state each time, so either order gives
        /// the same result.
        /// </summary>
        private void rbSuspendNo_CheckedChanged(object sender, EventArgs e)
        {
           
                if (rdSuspendScheduled.Checked == true)
                {
                    dtSuspend.Enabled = true;
                }
                else
                {
                    dtSuspend.Enabled = false;
                }
           
        }

        private void dateTimePicker2_ValueChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Same scheme as the suspend handler, for the reinstate group.
        /// </summary>
        private void rbReinstateNo_CheckedChanged(object sender, EventArgs e)
        {
            
                if (rbReinstateSchedule.Checked == true)
                {
                    dtReinstate.Enabled = true;
                }
                else
                {
                    dtReinstate.Enabled = false;
                }
           
        }

    }

}
