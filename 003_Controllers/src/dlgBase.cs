using System.Drawing;
using System.Windows.Forms;

namespace Controllers
{
    /// <summary>
    /// The layout the program's small dialogs share: a label and a field per row, OK and Cancel
    /// below them, fixed size, centred on the owner.
    /// </summary>
    public class dlgBase : Form
    {
        protected Button cmdOK = new Button();
        protected Button cmdCancel = new Button();
        private int m_Y = 12;

        public dlgBase()
        {
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }

        /// <summary>Adds a row (a label, if any, and the control at its right); returns the control.</summary>
        protected T AddRow<T>(string sLabel, T control, int nHeight = 20) where T : Control
        {
            if (sLabel != null)
                Controls.Add(new Label { Text = sLabel, Location = new Point(12, m_Y + 3), Size = new Size(100, 16) });
            control.Location = new Point(sLabel != null ? 116 : 12, m_Y);
            control.Size = new Size(sLabel != null ? 280 : 384, nHeight);
            Controls.Add(control);
            m_Y += nHeight + 8;
            return control;
        }

        /// <summary>Adds a button at the right of the last row.</summary>
        protected Button AddSideButton(string sText, System.EventHandler onClick)
        {
            Button button = new Button { Text = sText, Location = new Point(400, m_Y - 29), Size = new Size(32, 23) };
            button.Click += onClick;
            Controls.Add(button);
            return button;
        }

        /// <summary>Adds OK and Cancel below the rows and sizes the dialog to them.</summary>
        protected void AddButtons()
        {
            cmdOK.Text = "OK";
            cmdOK.DialogResult = DialogResult.OK;
            cmdOK.Location = new Point(240, m_Y + 4);
            cmdCancel.Text = "Cancel";
            cmdCancel.DialogResult = DialogResult.Cancel;
            cmdCancel.Location = new Point(324, m_Y + 4);
            Controls.Add(cmdOK);
            Controls.Add(cmdCancel);
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            ClientSize = new Size(440, m_Y + 40);
        }
    }
}
