/*
 * A fixed-size settings dialog that edits six byte-sized switch timing values and a power-on mode,
 * all kept in one seven-byte buffer. Prime copies the values into the buffer and onto the controls
 * and clears Dirty. OK reads the controls back into the buffer and sets Dirty when any byte
 * differs, and Extract hands the buffer out. Cancel leaves the buffer as primed, so Extract then
 * returns the values that Prime received. Version only switches the visibility of the power-on
 * row.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SensorEdit
{
    /// <summary>
    /// The switch timing (device units) and, from version 0x0200, its power-on mode. Prime shows
    /// the values, OK takes them back and sets Dirty when they changed, Extract returns them.
    /// </summary>
    public class dlgSwitchAdvanced : Form
    {
        static readonly string[] TimingNames = { "Debounce:", "Short press:", "Long press start:",
            "Long press repeat:", "Release debounce:", "Max short time:" };

        /// <summary>
        /// Slots 0 to 5 follow the order of TimingNames and m_Timing; slot 6 holds the power-on
        /// mode.
        /// </summary>
        readonly byte[] m_Values = new byte[7];
        readonly NumericUpDown[] m_Timing = new NumericUpDown[6];
        readonly ComboBox cbPowerOnMode = new ComboBox();
        readonly Label lbPowerOnMode = new Label();
        bool m_Dirty;
        int m_Version;

        public dlgSwitchAdvanced()
        {
            // Row i sits at y = 12 + i * 26, so row 5 is at 142. Each label is 3 px lower so its
            // text lines up with the spin box. The power-on row takes the seventh slot at 168,
            // above the buttons at 200.
            for (int i = 0; i < 6; i++)
            {
                Label lb = new Label();
                lb.Text = TimingNames[i];
                lb.SetBounds(12, 15 + i * 26, 110, 14);
                m_Timing[i] = new NumericUpDown();
                // With the default minimum of 0 and no decimals, the range is exactly one byte.
                // The casts in cmdOK_Click therefore cannot overflow, and every byte that Prime
                // passes in is in range.
                m_Timing[i].Maximum = 255;
                m_Timing[i].SetBounds(130, 12 + i * 26, 60, 20);
                Controls.Add(lb);
                Controls.Add(m_Timing[i]);
            }
            lbPowerOnMode.Text = "Power on mode:";
            lbPowerOnMode.SetBounds(12, 15 + 6 * 26, 110, 14);
            cbPowerOnMode.DropDownStyle = ComboBoxStyle.DropDownList;
            cbPowerOnMode.SetBounds(130, 12 + 6 * 26, 110, 21);
            new UIHelper().PrimeAction_PowerOnMode(cbPowerOnMode, 0xFF);
            Controls.Add(lbPowerOnMode);
            Controls.Add(cbPowerOnMode);

            Button cmdOK = new Button();
            cmdOK.Text = "OK";
            cmdOK.DialogResult = DialogResult.OK;
            cmdOK.SetBounds(84, 200, 75, 23);
            cmdOK.Click += cmdOK_Click;
            Button cmdCancel = new Button();
            cmdCancel.Text = "Cancel";
            cmdCancel.DialogResult = DialogResult.Cancel;
            cmdCancel.SetBounds(165, 200, 75, 23);
            Controls.Add(cmdOK);
            Controls.Add(cmdCancel);
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            Text = "Switch Advanced";
            ClientSize = new Size(252, 234);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }

        /// <summary>The power-on mode shows only from firmware 0x0200.</summary>
        public int Version
        {
            get { return m_Version; }
            set
            {
                m_Version = value;
                // For example, 0x0105 hides the row and 0x0200 or above shows it. While hidden,
                // the combo still feeds slot 6 when OK is pressed.
                cbPowerOnMode.Visible = value >= 0x0200;
                lbPowerOnMode.Visible = value >= 0x0200;
            }
        }

        public bool Dirty
        {
            get { return m_Dirty; }
        }

        public void Prime(byte Debounce, byte ShortPress, byte LongPressStart, byte LongPressRepeat, byte ReleaseDebounce, byte MaxShortTime, byte PowerOnMode)
        {
            byte[] values = { Debounce, ShortPress, LongPressStart, LongPressRepeat, ReleaseDebounce, MaxShortTime, PowerOnMode };
            values.CopyTo(m_Values, 0);
            for (int i = 0; i < 6; i++)
                m_Timing[i].Value = values[i];
            new UIHelper().SelectindexSetAction(cbPowerOnMode, PowerOnMode);
            // Each editing round starts with Dirty cleared. OK only ever sets it, so it reports a
            // change from any OK since the last Prime.
            m_Dirty = false;
        }

        public void Extract(out byte Debounce, out byte ShortPress, out byte LongPressStart, out byte LongPressRepeat, out byte ReleaseDebounce, out byte MaxShortTime, out byte PowerOnMode)
        {
            Debounce = m_Values[0];
            ShortPress = m_Values[1];
            LongPressStart = m_Values[2];
            LongPressRepeat = m_Values[3];
            ReleaseDebounce = m_Values[4];
            MaxShortTime = m_Values[5];
            PowerOnMode = m_Values[6];
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < 7; i++)
            {
                // The power-on byte comes from the combo, and the stored slot 6 is passed as the
                // second argument of GetTagValue.
                byte value = i < 6 ? (byte)m_Timing[i].Value : UIHelper.GetTagValue(cbPowerOnMode, m_Values[6]);
                m_Dirty |= value != m_Values[i];
                m_Values[i] = value;
            }
            // Hide rather than Close: the button's DialogResult already ends a modal ShowDialog,
            // and the buffer stays readable through Extract.
            Hide();
        }
    }
}
