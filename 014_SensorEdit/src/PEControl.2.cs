/*
 * Edits one sensor profile's light-level (PE) settings: a target lux value, an enabled/disabled
 * mode, three per-profile flag checkboxes and a set of advanced values that are only held here and
 * edited in a dialog. The host loads the control with Prime, the Set* methods, PESet or
 * PEConfigReadFromDevice, and reads it back with Extract, the Get* methods, PEGet or
 * PEConfigWriteToDevice. Each flag is one bit of a shared byte, chosen by shifting by Profile, so
 * Profile must be assigned before any Set* or Get* call. Device calls go through the object given
 * to Cyvetia, which must be set before they run. User edits pass through FlagAsDirty, which sets
 * Dirty and raises ConfigModifiedEvent unless IsReadOnly is set.
 */
using System;
using System.Windows.Forms;

namespace SensorEdit
{
    public partial class PEControl : UserControl
    {
        #region " Events and delegates "

        public delegate void ConfigModifiedHandler();
        /// <summary>
        /// Raised from FlagAsDirty after Dirty becomes true; it is not raised while IsReadOnly is
        /// true.
        /// </summary>
        public event ConfigModifiedHandler ConfigModifiedEvent;

        #endregion

        #region " Members "

        private RenleLio.Comms m_Cyvetia;
        /// <summary>
        /// Used by the Read Lux level button as the device address; the device read and write
        /// methods take their own address instead.
        /// </summary>
        private byte m_Address = 0xFF;
        private bool m_Dirty = false;

        private byte m_Profile;
        /// <summary>
        /// The four ratio targets and the step, tolerance and action-time fields below are not
        /// shown in any control here; they pass only between Prime/Extract and the advanced dialog.
        /// </summary>
        private byte m_RatioTarget1;
        private byte m_RatioTarget2;
        private byte m_RatioTarget3;
        private byte m_RatioTarget4;

        private bool m_LuxFollowing;
        private bool m_SceneLock;
        private bool m_TwilightEnable;

        // dialog variables
        private byte m_PE_Step;
        private byte m_PE_Tolerance;
        private byte m_PE_ActionTime;

        private int m_TwilightOn;
        private int m_TwilightOff;

        private bool _IsReadOnly;

        #endregion

        #region " Constructor "

        public PEControl()
        {
            InitializeComponent();
        }

        #endregion

        #region " Properties "

        public RenleLio.Comms Cyvetia
        {
            set { m_Cyvetia = value; }
        }

        public byte ShortAddress
        {
            get { return m_Address; }
            set { m_Address = value; }
        }

        public bool Dirty
        {
            get { return m_Dirty; }
            set { m_Dirty = value; }
        }

        public byte Profile
        {
            get { return m_Profile; }

            // Besides storing the value, shows the Advanced button only for profile 0 and hides
            // and disables it for every other profile.
            set
            {
                m_Profile = value;

                if (m_Profile == 0)         // all profiles do not support this yet
                {
                    cmdAdvanced.Enabled = true;
                    cmdAdvanced.Visible = true;
                }
                else
                {
                    cmdAdvanced.Enabled = false;
                    cmdAdvanced.Visible = false;
                }

            }
        }

        public bool PEEnabled
        {
            get { return (cbPEMode.SelectedIndex == 0); }
            // Setting this changes SelectedIndex, which fires cbPEMode_SelectedIndexChanged and so
            // flags the control dirty unless IsReadOnly is set.
            set 
            { 
                if(value==true)
                    cbPEMode.SelectedIndex = 0; 
                else
                    cbPEMode.SelectedIndex = 1;
            }
        }

        public bool LuxFollowing
        {
            get { return false; }
            set
            {
            }
        }

        public bool IsReadOnly
        {
            get { return _IsReadOnly; }
            set { _IsReadOnly = value; }
        }
        #endregion

        #region " Public Interface "

        /// <summary>
        /// Only stores the values for the advanced dialog and touches no control, so it raises no
        /// event and leaves Dirty unchanged.
        /// </summary>
        public void Prime(byte Target1, byte Target2, byte Target3, byte Target4, byte btStep, byte btTolerance, byte btActionTime, int TwilightOff, int TwilightOn)
        {
            m_RatioTarget1 = Target1;
            m_RatioTarget2 = Target2;
            m_RatioTarget3 = Target3;
            m_RatioTarget4 = Target4;
            m_PE_Step = btStep;
            m_PE_Tolerance = btTolerance;
            m_PE_ActionTime = btActionTime;

            m_TwilightOff = TwilightOff;
            m_TwilightOn = TwilightOn;
        }

        public void Extract(out byte Target1, out byte Target2, out byte Target3, out byte Target4, out byte btStep, out byte btTolerance, out byte btActionTime, out int TwilightOff, out int TwilightOn)
        {
            Target1 = m_RatioTarget1;
            Target2 = m_RatioTarget2;
            Target3 = m_RatioTarget3;
            Target4 = m_RatioTarget4;
            btStep = m_PE_Step;
            btTolerance = m_PE_Tolerance;
            btActionTime = m_PE_ActionTime;

            TwilightOff = m_TwilightOff;
            TwilightOn = m_TwilightOn;
        }

        /// <summary>
        /// Picks bit number Profile out of EnableFlags, for example flags 0x05 with profile 2 gives
        /// 0x05 &gt;&gt; 2 = 0x01, then &amp; 0x01 = 1, so the box is checked. Setting Checked from
        /// code does not raise Click, so loading never flags the control dirty, and Dirty is
        /// cleared here.
        /// </summary>
        public void SetEnableLuxFollowing(byte EnableFlags)
        {
            byte Profile = m_Profile;

            m_Dirty = false;

            EnableFlags >>= Profile;
            EnableFlags &= 0x01;

            m_LuxFollowing = (EnableFlags == 0x01);
            chkLuxFollowing.Checked = m_LuxFollowing;
        }

        /// <summary>
        /// ORs bit number Profile into EnableFlags when the box is checked, for example profile 2
        /// ORs in 0x04. The bit is never cleared, so a bit already set in the incoming byte stays
        /// set when the box is unchecked.
        /// </summary>
        public byte GetEnableLuxFollowing(byte EnableFlags)
        {
            byte Profile = m_Profile;
            byte Enabled = 0;

            if (chkLuxFollowing.Checked == true)
            {
                Enabled = 0x01;
                Enabled <<= Profile;
                EnableFlags |= Enabled;

                m_LuxFollowing = true;
            }
            else
                m_LuxFollowing = false;

            return (EnableFlags);
        }

        /// <summary>
        /// Inverted sense: the bit being 1 leaves the "Disable PE for scenes 1-8" box unchecked,
        /// and a 0 bit checks it.
        /// </summary>
        public void SetEnableSceneLock(byte EnableFlags)
        {
            byte Profile = m_Profile;

            m_Dirty = false;

            EnableFlags >>= Profile;
            EnableFlags &= 0x01;

            m_SceneLock = (EnableFlags != 0x01);
            chkDisableLuxScenes.Checked = m_SceneLock;
        }

        /// <summary>
        /// Matches the inversion in SetEnableSceneLock: the profile bit is ORed in when the box is
        /// unchecked, so a read and write round trip keeps the stored bit unchanged.
        /// </summary>
        public byte GetEnableSceneLock(byte EnableFlags)
        {
            byte Profile = m_Profile;
            byte Enabled = 0;

            if (chkDisableLuxScenes.Checked == false)
            {
                Enabled = 0x01;
                Enabled <<= Profile;
                EnableFlags |= Enabled;

                m_SceneLock = true;
            }
            else
                m_SceneLock = false;

            return (EnableFlags);
        }

        public void SetEnableTwilight(byte EnableFlags)
        {
            byte Profile = m_Profile;

            m_Dirty = false;

            EnableFlags >>= Profile;
            EnableFlags &= 0x01;

            m_TwilightEnable = (EnableFlags == 0x01);
            chkEnableTwilight.Checked = m_TwilightEnable;
        }

        public byte GetEnableTwilight(byte EnableFlags)
        {
            byte Profile = m_Profile;
            byte Enabled = 0;

            if (chkEnableTwilight.Checked == true)
            {
                Enabled = 0x01;
                Enabled <<= Profile;
                EnableFlags |= Enabled;

                m_TwilightEnable = true;
            }
            else
                m_TwilightEnable = false;

            return (EnableFlags);
        }

        /// <summary>
        /// Same bit extraction as the Set* methods but touches no checkbox; it still clears Dirty.
        /// </summary>
        public bool GetProfileBit(byte EnableFlags)
        {
            byte Profile = m_Profile;
            m_Dirty = false;

            EnableFlags >>= Profile;
            EnableFlags &= 0x01;

            bool Enabled = (EnableFlags == 0x01);

            return (Enabled);
        }

        /// <summary>
        /// Like the Get* methods it only ORs the profile bit in and never clears it when bEnabled
        /// is false.
        /// </summary>
        public byte SetProfileBit(byte EnableFlags, bool bEnabled)
        {
            byte Profile = m_Profile;
            byte Enabled = 0;

            if (bEnabled == true)
            {
                Enabled = 0x01;
                Enabled <<= Profile;
                EnableFlags |= Enabled;
            }

            return(EnableFlags);
        }

        /// <summary>
        /// NaN is dropped and out-of-range values are clamped while still a float, so the decimal
        /// cast only sees values inside 0..32000; for example 40000 or positive infinity becomes
        /// 32000.
        /// </summary>
        public void PESet(float fLux)
        {
            if (float.IsNaN(fLux))
                return;

            if (fLux >= (float)numLux.Maximum)
                SetNumValue(numLux, numLux.Maximum);
            else if (fLux <= (float)numLux.Minimum)
                SetNumValue(numLux, numLux.Minimum);
            else
                SetNumValue(numLux, (decimal)fLux);
        }

        /// <summary>
        /// Returns the spinner value as it is, even when the mode is PE Disabled and the spinner is
        /// greyed out.
        /// </summary>
        public void PEGet(out float fLux)
        {
            fLux = (float)numLux.Value;
        }

        public void PEConfigReadFromDevice(byte Address, byte btProfile)
        {
            float fLux;

            m_Cyvetia.SensorPELuxTargeRead(Address, btProfile, 1000, out fLux);
            SetNumValue(numLux, (decimal)fLux);
        }

        /// <summary>
        /// Writes the spinner's lux target for the given profile, then writes 0 for both the lux
        /// range and the lux-following setting.
        /// </summary>
        public void PEConfigWriteToDevice(byte Address, byte btProfile)
        {
            float fLux = (float)numLux.Value; 

            m_Cyvetia.SensorPELuxTargetWrite(Address, btProfile, 1000, fLux);
            m_Cyvetia.SensorPELuxRangeWrite(Address, (byte)0);

            byte btPELuxFollowingEnable = 0;

            m_Cyvetia.PELuxFollowingWrite(Address, btPELuxFollowingEnable);
        }

        #endregion

        #region " Event handlers "

        private void PEControl_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Choosing index 1 (PE Disabled) greys out the lux spinner and the Read Lux level button;
        /// index 0, or no selection, enables both.
        /// </summary>
        private void cbPEMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();

            if (cbPEMode.SelectedIndex == 1)    // PE disabled
            {
                numLux.Enabled = false;
                cmdUseCurrent.Enabled = false;
            }
            else
            {
                numLux.Enabled = true;
                cmdUseCurrent.Enabled = true;
            }
        }

        private void cmdUseCurrent_Click(object sender, EventArgs e)
        {
            float fLux;

            // Reads the sensor's present lux level at m_Address and copies it into the target
            // spinner, clamped by SetNumValue.
            m_Cyvetia.SensorPECurrentLux(m_Address, 1000, out fLux);
            SetNumValue(numLux, (decimal)fLux);

            FlagAsDirty();
        }

        private void numLux_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void numStepRate_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void numStepRate_KeyPress(object sender, KeyPressEventArgs e)
        {
            FlagAsDirty();
        }

        private void numLux_KeyPress(object sender, KeyPressEventArgs e)
        {
            FlagAsDirty();
        }

        /// <summary>
        /// Clamps into the spinner's Minimum..Maximum range before assigning, because
        /// NumericUpDown.Value throws ArgumentOutOfRangeException for values outside it.
        /// </summary>
        private void SetNumValue(NumericUpDown num, decimal dValue)
        {
            if (dValue < num.Minimum)
                dValue = num.Minimum;
            else if (dValue > num.Maximum)
                dValue = num.Maximum;

            num.Value = dValue;
        }

        private void cmdAdvanced_Click(object sender, EventArgs e)
        {
            dlgPEAdvanced dlg = new dlgPEAdvanced();

            dlg.Prime(m_RatioTarget1, m_RatioTarget2, m_RatioTarget3, m_RatioTarget4, m_PE_Step, m_PE_Tolerance, m_PE_ActionTime, m_TwilightOff, m_TwilightOn);

            // The advanced values are copied back on OK even if the dialog reports no change;
            // Cancel keeps the fields as they were.
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                if (dlg.IsDirty == true)
                    FlagAsDirty();

                dlg.Extract(out m_RatioTarget1, out m_RatioTarget2, out m_RatioTarget3, out m_RatioTarget4, out m_PE_Step, out m_PE_Tolerance, out m_PE_ActionTime, out m_TwilightOff, out m_TwilightOn);
            }
        }

        private void chkDisableLuxScenes_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void chkLuxFollowing_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        /// <summary>
        /// Public so the host can mark the control modified; while IsReadOnly is true it does
        /// nothing, so neither Dirty nor the event changes.
        /// </summary>
        public void FlagAsDirty()
        {
            if (_IsReadOnly == false)
            {
                m_Dirty = true;
                if (ConfigModifiedEvent != null)
                    ConfigModifiedEvent();
            }
        }

        private void chkEnableTwilight_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }
        #endregion
    }
}
