/*
 * Builds a sequence editor in code and keeps each sequence as five bytes in the device's order.
 * The base class lays out one group box per sequence, with three step pickers and two delay boxes.
 * Callers first store values with SetSeqence, then call Prime, which shows them through
 * ShowValues, and then show the dialog. OK copies the controls back into m_Seq, notes any change
 * in Dirty, and hides the form. Callers then read the result with GetSeqence. Cancel leaves m_Seq
 * as it was, because only cmdOK_Click writes to it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SensorEdit
{
    /// <summary>
    /// A sequence dialog: one row per sequence of three steps (ucSequenceAction) with a delay
    /// between them. The values are held as the device stores them (Cmd1, Delay1, Cmd2, Delay2,
    /// Cmd3); Prime shows them, OK takes the rows back and sets Dirty when they changed, Cancel
    /// keeps them.
    /// </summary>
    public class SequenceDialog : Form
    {
        /// <summary>
        /// Within a row, even columns 0, 2 and 4 hold commands and odd columns 1 and 3 hold delays.
        /// Column i therefore maps to step or delay i / 2; for example, column 3 is m_Delays[s, 1].
        /// </summary>
        readonly byte[,] m_Seq;
        readonly ucSequenceAction[,] m_Actions;
        readonly NumericUpDown[,] m_Delays;
        /// <summary>
        /// ShowValues clears this flag and cmdOK_Click only ever sets it. It therefore reports
        /// whether the last OK changed anything since the last Prime.
        /// </summary>
        bool m_Dirty;

        public RenleLio.Comms Cyvetia { get; set; }
        public byte ShortAddress { get; set; }
        public int VersionNumber { get; set; }

        public bool Dirty
        {
            get { return m_Dirty; }
        }

        protected SequenceDialog(int count)
        {
            m_Seq = new byte[count, 5];
            m_Actions = new ucSequenceAction[count, 3];
            m_Delays = new NumericUpDown[count, 2];
            int width = 0;
            for (int s = 0; s < count; s++)
            {
                // Commands start at 0xFF, which the UIHelper command lists tag "No action", and
                // delays start at 0. A sequence that was never set therefore shows as doing
                // nothing.
                m_Seq[s, 0] = m_Seq[s, 2] = m_Seq[s, 4] = 0xFF;
                GroupBox gb = new GroupBox();
                gb.Text = count == 1 ? "Sequence" : "Sequence " + (s + 1);
                // The step pickers come scaled to the screen's font: each column starts where the
                // one before ends.
                int x = 10;
                for (int step = 0; step < 3; step++)
                {
                    ucSequenceAction action = new ucSequenceAction();
                    action.Location = new Point(x, 36);
                    m_Actions[s, step] = action;
                    AddLabel(gb, "Step " + (step + 1), x);
                    gb.Controls.Add(action);
                    x = action.Right + 6;
                    // A delay sits only between two steps, so the last step gets none. This is why
                    // m_Delays has two columns while m_Actions has three.
                    if (step == 2)
                        break;
                    NumericUpDown delay = new NumericUpDown();
                    // A maximum of 255 keeps the value within the byte cast in cmdOK_Click.
                    delay.Maximum = 255;
                    delay.SetBounds(x, 36, 60, 20);
                    m_Delays[s, step] = delay;
                    AddLabel(gb, "then wait", x);
                    gb.Controls.Add(delay);
                    x = delay.Right + 10;
                }
                // Rows are placed 100 px apart in boxes 92 px tall. Every row has the same layout,
                // so the width of the last row fits all of them.
                gb.SetBounds(8, 8 + s * 100, x, 92);
                width = x + 16;
                Controls.Add(gb);
            }

            Button cmdOK = new Button();
            cmdOK.Text = "OK";
            cmdOK.DialogResult = DialogResult.OK;
            // Both buttons are measured from the right edge: Cancel ends 14 px from it and OK sits
            // 6 px to its left.
            cmdOK.SetBounds(width - 170, 12 + count * 100, 75, 23);
            cmdOK.Click += cmdOK_Click;
            Button cmdCancel = new Button();
            cmdCancel.Text = "Cancel";
            cmdCancel.DialogResult = DialogResult.Cancel;
            cmdCancel.SetBounds(width - 89, 12 + count * 100, 75, 23);
            Controls.Add(cmdOK);
            Controls.Add(cmdCancel);
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            ClientSize = new Size(width, 44 + count * 100);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }

        static void AddLabel(GroupBox gb, string text, int x)
        {
            Label lb = new Label();
            lb.Text = text;
            lb.AutoSize = true;
            lb.Location = new Point(x, 18);
            gb.Controls.Add(lb);
        }

        protected void Set(int seq, byte Action1, byte Delay1, byte Action2, byte Delay2, byte Action3)
        {
            m_Seq[seq, 0] = Action1;
            m_Seq[seq, 1] = Delay1;
            m_Seq[seq, 2] = Action2;
            m_Seq[seq, 3] = Delay2;
            m_Seq[seq, 4] = Action3;
        }

        protected void Get(int seq, out byte Action1, out byte Delay1, out byte Action2, out byte Delay2, out byte Action3)
        {
            Action1 = m_Seq[seq, 0];
            Delay1 = m_Seq[seq, 1];
            Action2 = m_Seq[seq, 2];
            Delay2 = m_Seq[seq, 3];
            Action3 = m_Seq[seq, 4];
        }

        /// <summary>Shows the held values under the given caption; the dialog starts clean.</summary>
        protected void ShowValues(string caption)
        {
            Text = caption;
            m_Dirty = false;
            for (int s = 0; s < m_Seq.GetLength(0); s++)
            {
                for (int i = 0; i < 5; i++)
                {
                    if (i % 2 == 0)
                        m_Actions[s, i / 2].Prime(m_Seq[s, i]);
                    else
                        m_Delays[s, i / 2].Value = m_Seq[s, i];
                }
            }
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            for (int s = 0; s < m_Seq.GetLength(0); s++)
            {
                for (int i = 0; i < 5; i++)
                {
                    byte value = i % 2 == 0 ? m_Actions[s, i / 2].Extract() : (byte)m_Delays[s, i / 2].Value;
                    // Each byte is compared before it is overwritten, and |= keeps a change found
                    // in an earlier byte. Swapping this line with the next would hide every
                    // change.
                    m_Dirty |= value != m_Seq[s, i];
                    m_Seq[s, i] = value;
                }
            }
            // Hiding the form keeps it and m_Seq alive, so the caller can still read GetSeqence
            // after the dialog returns.
            Hide();
        }
    }

    /// <summary>The switch's two user sequences.</summary>
    public class dlgSequence : SequenceDialog
    {
        public dlgSequence() : base(2)
        {
        }

        public void SetSeqence(byte SeqID, byte Action1, byte Delay1, byte Action2, byte Delay2, byte Action3)
        {
            Set(SeqID, Action1, Delay1, Action2, Delay2, Action3);
        }

        public void GetSeqence(byte SeqID, out byte Action1, out byte Delay1, out byte Action2, out byte Delay2, out byte Action3)
        {
            Get(SeqID, out Action1, out Delay1, out Action2, out Delay2, out Action3);
        }

        /// <summary>Shows both sequences, the first one focused when SeqID is 0.</summary>
        public void Prime(byte SeqID)
        {
            ShowValues("Sequences");
            // The group boxes were added to Controls before the buttons, so indices 0 and 1 are
            // the first and second sequence groups.
            Controls[SeqID].Select();
        }
    }

    /// <summary>The sequence one profile runs.</summary>
    public class dlgSequenceSingle : SequenceDialog
    {
        public dlgSequenceSingle() : base(1)
        {
        }

        public void SetSeqence(byte Action1, byte Delay1, byte Action2, byte Delay2, byte Action3)
        {
            Set(0, Action1, Delay1, Action2, Delay2, Action3);
        }

        public void GetSeqence(out byte Action1, out byte Delay1, out byte Action2, out byte Delay2, out byte Action3)
        {
            Get(0, out Action1, out Delay1, out Action2, out Delay2, out Action3);
        }

        public void Prime(byte Profile)
        {
            // Profile is zero-based, so Profile 0 is captioned "Profile 1 sequence".
            ShowValues("Profile " + (Profile + 1) + " sequence");
        }
    }
}
