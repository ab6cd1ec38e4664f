/*
 * A user control that picks one byte action code from a drop-down list, and shows a 0 to 255
 * numeric box when the custom list item is chosen. Prime loads a code into the controls, and
 * Extract reads it back. A new combo selection or a click on the numeric box raises ValueChanged
 * with the current byte.
 */
using System;
using System.Windows.Forms;

namespace SensorEdit
{
    public partial class ucSequenceAction : UserControl
    {
        /// <summary>
        /// Reset to false by each Prime call.
        /// </summary>
        public bool m_Dirty;

        public ucSequenceAction()
        {
            InitializeComponent();

            UIHelper helper = new UIHelper();
            numCustom.Visible = false;

            helper.PrimeAction_SeqList(cbCmd, 255);
        }

        private void ucSequenceAction_Load(object sender, EventArgs e)
        {

        }

        public void Prime(byte Cmd)
        {
            UIHelper helper = new UIHelper();

            m_Dirty = false;
            helper.SelectindexSetActionSeq(cbCmd, Cmd);

            // If selecting the index raises cbCmd_SelectedIndexChanged, that handler sets the box
            // to 150. Writing Cmd here afterwards replaces that default.
            if (helper.IsItemCustomSelected(cbCmd))
            {
                numCustom.Value = Cmd;
                numCustom.Visible = true;
            }
            else
            {
                numCustom.Visible = false;
            }
        }

        /// <summary>
        /// When the custom item is selected, the numeric box value overrides the mapped list value.
        /// The cast fits because the box allows only 0 to 255.
        /// </summary>
        public byte Extract()
        {
            UIHelper helper = new UIHelper();
            byte val = helper.SelectindexGetAction(cbCmd);

            if (helper.IsItemCustomSelected(cbCmd))
            {
                val = (byte)numCustom.Value;
            }
            return val;
        }

        private void cbCmd_SelectedIndexChanged(object sender, EventArgs e)
        {
            UIHelper helper = new UIHelper();

            if (helper.IsItemCustomSelected(cbCmd))
            {
                numCustom.Visible = true;
                // A freshly chosen custom entry starts at 150, which Extract then reports.
                numCustom.Value = 150;
            }
            else
            {
                numCustom.Visible = false;
            }
                       
            byte val = Extract();
            OnValueChanged(new ValueChangedEventArgs(val));
        }

        private void numCustom_Click(object sender, EventArgs e)
        {
            byte val = (byte)numCustom.Value;
            OnValueChanged(new ValueChangedEventArgs(val));
        }

        //Event Value Changed Method and Delegate
        public delegate void ValueChangedEventHandler(object sender, ValueChangedEventArgs e);
        public event ValueChangedEventHandler ValueChanged;
        protected virtual void OnValueChanged(ValueChangedEventArgs e)
        {
            // With no subscribers, the event is skipped.
            if (ValueChanged != null) 
            {
                ValueChanged(this, e);
            }
        }
    }
}
