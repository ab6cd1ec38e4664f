/*
 * Edits a light-level sensor's PE settings: the target lux, the PE mode, per-profile enable bits
 * and up to four targets. Before any device call, the caller sets Cyvetia, ShortAddress and
 * Profile. The ReadFromDevice methods then fill the controls from the device, and the
 * WriteToDevice methods read the controls and send them back. The advanced values live only in
 * fields, which pass through Prime, Extract and dlgPEAdvanced. Enable bits sit in shared flag
 * bytes at bit position m_Profile. User edits go through FlagAsDirty, which sets Dirty and raises
 * ConfigModifiedEvent unless IsReadOnly is set.
 */
using System;
using System.Windows.Forms;
using RenleLio;

namespace SensorEdit
{
    public partial class PeControl : UserControl
    {
        /// <summary>
        /// Address used only by the Read Lux level button; the device methods take their own
        /// Address argument instead.
        /// </summary>
        byte m_Address = 0xFF;

        /// <summary>
        /// Must be assigned through Cyvetia before any device method or the Read Lux level button
        /// runs, since each of them calls into it.
        /// </summary>
        private Comms m_Cyvetia;

        /// <summary>
        /// Set by FlagAsDirty; cleared by each SetEnable* method and by GetProfileBit.
        /// </summary>
        bool m_Dirty;

        /// <summary>
        /// Bit index into the enable flag bytes; it also decides whether the Advanced button is
        /// shown.
        /// </summary>
        byte m_Profile;
        /// <summary>
        /// This value and the step, tolerance, action-time and twilight fields have no control
        /// here; they only round-trip through Prime, Extract and the advanced dialog.
        /// </summary>
        byte m_RatioTarget1;
        byte m_RatioTarget2;
        byte m_RatioTarget3;
        byte m_RatioTarget4;
        /// <summary>
        /// Mirrors of the three checkboxes, updated whenever the Set/Get enable methods run.
        /// </summary>
        bool m_LuxFollowing;
        bool m_SceneLock;
        bool m_TwilightEnable;
        byte m_PE_Step;
        byte m_PE_Tolerance;
        byte m_PE_ActionTime;
        int m_TwilightOn;
        int m_TwilightOff;

        /// <summary>
        /// Besides showing the targets group, it hides the extended dialog controls and forces
        /// Extract's usePir to false.
        /// </summary>
        bool m_ShowTargets;

        /// <summary>
        /// When true, FlagAsDirty neither marks the control dirty nor raises ConfigModifiedEvent.
        /// </summary>
        private bool _IsReadOnly;

        public delegate void ConfigModifiedHandler();
        public event ConfigModifiedHandler ConfigModifiedEvent;

        private bool _twilightUsePir;

        public PeControl()
        {
            InitializeComponent();
        }

        //Global
        public Comms Cyvetia { set { m_Cyvetia = value; } }
        public Byte ShortAddress
        {
            set { m_Address = value; }
            get { return m_Address; }
        }

        public bool Dirty
        {
            get { return m_Dirty; }
            set { m_Dirty = value; }
        }

        /// <summary>
        /// Setting 0 shows and enables the Advanced button; any other profile hides and disables
        /// it.
        /// </summary>
        public Byte Profile
        {
            set
            {
                m_Profile = value;
                if (m_Profile == 0)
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
            get
            {
                return m_Profile;
            }
        }
        /// <summary>
        /// Combo index 0 means enabled and index 1 disabled. Assigning a different index runs
        /// cbPEMode_SelectedIndexChanged, which marks the control dirty and toggles the lux
        /// controls.
        /// </summary>
        public bool PEEnabled
        {
            get
            { return cbPEMode.SelectedIndex == 0; }
            set
            {
                if (value == true)
                    cbPEMode.SelectedIndex = 0;
                else
                    cbPEMode.SelectedIndex = 1;
            }
        }

        /// <summary>
        /// The getter returns 1 when enabled and 2 when disabled. The setter looks only at the low
        /// two bits, and only 1 enables: 0x05 &amp; 3 = 1 gives enabled, while 0x03 gives disabled.
        /// </summary>
        public byte EnabledFlags
        {
            get
            {
                if (PEEnabled == false)
                    return 2;
                return 1;
            }
            set
            {
                switch (value & 0x03)
                {
                    case 1: PEEnabled = true; break;
                    default: PEEnabled = false; break;
                }
            }
        }

        public bool LuxFollowing
        {
            get
            {
                return false;
            }
            set
            {
            }
        }

        /// <summary>
        /// Compared against 0x206 in cmdAdvanced_Click to decide whether the dialog shows its
        /// extended controls.
        /// </summary>
        public int Version
        {
            get { return _version; }
            set { _version = value; }
        }

        public bool ShowTargets
        {
            set
            {
                gbTargets.Visible = value;
                m_ShowTargets = value;
            }
        }

        public bool IsReadOnly
        {
            get { return _IsReadOnly; }
            set { _IsReadOnly = value; }
        }

        /// <summary>
        /// Stores the advanced values in fields only; no control on this form changes.
        /// </summary>
        public void Prime(
            byte Target1,
            byte Target2,
            byte Target3,
            byte Target4,
            byte btStep,
            byte btTolerance,
            byte btActionTime,
            int TwilightOff,
            int TwilightOn,
            bool usePir)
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
            _twilightUsePir = usePir;
        }

        public void Extract(
            out Byte Target1,
            out Byte Target2,
            out Byte Target3,
            out Byte Target4,
            out Byte btStep,
            out Byte btTolerance,
            out Byte btActionTime,
            out int TwilightOff,
            out int TwilightOn,
            out bool usePir)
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
            // While the targets group is shown, the stored PIR choice is replaced by false.
            usePir = m_ShowTargets ? false : _twilightUsePir;
        }

        private int _version = 0;

        // V->d
        public void PETargetsReadFromDevice(
            byte Address,
            bool bExtended,
            byte btProfile)
        {
            // Calls SwitchSelectSet before reading the four target bytes. Each byte is then
            // decoded by UIHelper into a type/address combo pair.
            UIHelper uih = new UIHelper();
            Byte t1 = 0;
            Byte t2 = 0;
            Byte t3 = 0;
            Byte t4 = 0;
            m_Cyvetia.SwitchSelectSet(Address, true, 1);
            m_Cyvetia.SensorTargetsRead(Address, btProfile, bExtended, ref t1, ref t2, ref t3, ref t4);
            Console.WriteLine("Targets : " + t1 + " : " + t2 + " : " + t3 + " : " + t4);
            // Setting a type combo can run its SelectedIndexChanged handler, which marks the
            // control dirty and may cascade Disabled to later targets.
            uih.SetAddressType(cbPETarget1, cbPETargetAddr1, t1);
            uih.SetAddressType(cbPETarget2, cbPETargetAddr2, t2);
            uih.SetAddressType(cbPETarget3, cbPETargetAddr3, t3);
            uih.SetAddressType(cbPETarget4, cbPETargetAddr4, t4);
        }

        // d->M
        public void PETargetsWriteToDevice(
            byte Address,
            bool bExtended,
            byte btProfile)
        {
            // Takes the encoded bytes from the combos through PETargetsGet, so the encoding
            // matches what PETargetsSet and the read path decode.
            UIHelper uih = new UIHelper();
            byte target1 = 0;
            byte target2 = 0;
            byte target3 = 0;
            byte target4 = 0;
            m_Cyvetia.SwitchSelectSet(Address, true, 1);
            PETargetsGet(out target1, out target2, out target3, out target4);
            m_Cyvetia.SensorTargetsWrite(Address, btProfile, bExtended, target1, target2, target3, target4);
        }

        // d->f
        public void PETargetsGet(
            out Byte Target1,
            out Byte Target2,
            out Byte Target3,
            out Byte Target4)
        {
            // UIHelper.ExtractTarget turns each type combo and its address combo into one byte.
            UIHelper uih = new UIHelper();
            Target1 = uih.ExtractTarget(cbPETarget1, cbPETargetAddr1);
            Target2 = uih.ExtractTarget(cbPETarget2, cbPETargetAddr2);
            Target3 = uih.ExtractTarget(cbPETarget3, cbPETargetAddr3);
            Target4 = uih.ExtractTarget(cbPETarget4, cbPETargetAddr4);
        }

        public void PETargetsSet(
            byte Target1,
            byte Target2,
            byte Target3,
            byte Target4)
        {
            UIHelper uih = new UIHelper();
            uih.SetAddressType(cbPETarget1, cbPETargetAddr1, Target1);
            uih.SetAddressType(cbPETarget2, cbPETargetAddr2, Target2);
            uih.SetAddressType(cbPETarget3, cbPETargetAddr3, Target3);
            uih.SetAddressType(cbPETarget4, cbPETargetAddr4, Target4);
        }

        /// <summary>
        /// Takes the bit at position m_Profile: flags 0x05 with profile 2 gives 0x05 &gt;&gt; 2 =
        /// 1, then &amp; 1 = 1, so the box is checked. Setting Checked in code does not raise
        /// Click, so no dirty flag follows.
        /// </summary>
        public void SetEnableLuxFollowing(byte EnableFlags)
        {
            Byte profile = m_Profile;

            m_Dirty = false;
            EnableFlags = (Byte)(EnableFlags >> profile);
            EnableFlags &= 0x01;

            if (EnableFlags == 1)
                m_LuxFollowing = true;
            else
                m_LuxFollowing = false;

            chkLuxFollowing.Checked = m_LuxFollowing;
        }

        /// <summary>
        /// Only ORs the profile bit in and never clears it, so a bit already set in EnableFlags
        /// stays set. Example: flags 0x00 with profile 3 and the box checked returns 0x08. For
        /// profiles 8 and above, (byte)(1 &lt;&lt; 8) is 0, so nothing is set.
        /// </summary>
        public byte GetEnableLuxFollowing(byte EnableFlags)
        {
            Byte profile = m_Profile;
            Byte BitPattern = 0;

            if (chkLuxFollowing.Checked == true)
            {
                BitPattern = 0x01;
                BitPattern = (byte)(BitPattern << profile);
                EnableFlags |= BitPattern;
                m_LuxFollowing = true;
            }
            else
                m_LuxFollowing = false;
            return EnableFlags;
        }

        /// <summary>
        /// The mapping is inverted: a set bit means the "Disable PE for scenes 1-8" box is cleared.
        /// </summary>
        public void SetEnableSceneLock(byte EnableFlags)
        {
            Byte profile = m_Profile;

            m_Dirty = false;
            EnableFlags = (Byte)(EnableFlags >> profile);
            EnableFlags &= 0x01;

            if (EnableFlags == 1)
                m_SceneLock = false;
            else
                m_SceneLock = true;

            chkDisableLuxScenes.Checked = m_SceneLock;
        }

        /// <summary>
        /// Sets the profile bit when the disable box is clear, the inverse of the other checkboxes.
        /// </summary>
        public byte GetEnableSceneLock(byte EnableFlags)
        {
            Byte profile = m_Profile;
            Byte BitPattern = 0;

            if (chkDisableLuxScenes.Checked == false)
            {
                BitPattern = 0x01;
                BitPattern = (byte)(BitPattern << profile);
                EnableFlags |= BitPattern;
                m_SceneLock = true;
            }
            else
                m_SceneLock = false;
            return EnableFlags;
        }

        /// <summary>
        /// Same bit extraction as SetEnableLuxFollowing, driving the twilight checkbox.
        /// </summary>
        public void SetEnableTwilight(byte EnableFlags)
        {
            Byte profile = m_Profile;

            m_Dirty = false;
            EnableFlags = (Byte)(EnableFlags >> profile);
            EnableFlags &= 0x01;

            if (EnableFlags == 1)
                m_TwilightEnable = true;
            else
                m_TwilightEnable = false;

            chkEnableTwilight.Checked = m_TwilightEnable;
        }

        /// <summary>
        /// Sets the twilight bit at m_Profile when checked; other bits pass through unchanged.
        /// </summary>
        public byte GetEnableTwilight(byte EnableFlags)
        {
            Byte profile = m_Profile;
            Byte BitPattern = 0;

            if (chkEnableTwilight.Checked == true)
            {
                BitPattern = 0x01;
                BitPattern = (byte)(BitPattern << profile);
                EnableFlags |= BitPattern;
                m_TwilightEnable = true;
            }
            else
                m_TwilightEnable = false;
            return EnableFlags;
        }

        /// <summary>
        /// General form of the bit read used above. Example: flags 0x02 with profile 1 gives true.
        /// </summary>
        public bool GetProfileBit(byte EnableFlags)
        {
            Byte profile = m_Profile;
            m_Dirty = false;
            EnableFlags = (Byte)(EnableFlags >> profile);
            EnableFlags &= 0x01;
            bool bEnabled = false;

            if (EnableFlags == 1)
                bEnabled = true;

            return bEnabled;
        }

        /// <summary>
        /// Sets the profile bit when bEnabled is true, but never clears it, so an unset request
        /// returns EnableFlags unchanged.
        /// </summary>
        public byte SetProfileBit(byte EnableFlags, bool bEnabled)
        {
            Byte profile = m_Profile;
            byte BitPattern = 0;

            if (bEnabled == true)
            {
                BitPattern = 0x01;
                BitPattern = (byte)(BitPattern << profile);
                EnableFlags |= BitPattern;
            }
            return EnableFlags;
        }
        public void PESet(float fLux)
        {
            // A stored target outside the control's range is clamped as a device reading is; NaN
            // leaves the value as it was.
            if (!float.IsNaN(fLux))
                SetNumValue(numLux, (decimal)Math.Max(Math.Min(fLux, (float)numLux.Maximum), (float)numLux.Minimum));
        }

        /// <summary>
        /// Returns whatever numLux holds, which is always within 0 to 32000.
        /// </summary>
        public void PEGet(out float fLux)
        {
            fLux = (float)numLux.Value;
        }

        // V->d
        public void PEConfigReadFromDevice(
            byte Address,
            byte btProfile,
            bool MPE)
        {
            // Device mode 1 or 3 counts as enabled and every other mode as disabled. The write
            // path sends 3 or 4, so both read back consistently.
            if (MPE)
            {
                int m = m_Cyvetia.SensorModeRead(Address, true, btProfile);
                if (m == 1 || m == 3)
                    PEEnabled = true;
                else
                    PEEnabled = false;
            }

            // V->f
            float fLux;
            // The result goes through SetNumValue, so 40000 shows as 32000 and a negative reading
            // shows as 0.
            m_Cyvetia.SensorPELuxTargeRead(Address, btProfile, 1000, out fLux);
            SetNumValue(numLux, (decimal)fLux);
        }

        // d->M
        public void PEConfigWriteToDevice(
            byte Address,
            byte btProfile,
            bool MPE)
        {
            // d->f
            float fLux = (float)numLux.Value;

            // Sends the lux target using the same 1000 argument as the read path.
            m_Cyvetia.SensorPELuxTargetWrite(Address, btProfile, 1000, fLux);

            byte btCycle;

            // Lux range and lux following are both written as a fixed 0 on every save.
            m_Cyvetia.SensorPELuxRangeWrite(Address, 0);

            btCycle = 0;

            m_Cyvetia.PELuxFollowingWrite(Address, btCycle);

            if (MPE)
            {
                byte Mode;
                if (PEEnabled)
                    Mode = 3; // pe enable.
                else
                    Mode = 4; // pe disable.
                // Mode is written only for MPE devices, matching the read path.
                m_Cyvetia.SensorModeWrite(Address, true, btProfile, Mode);
            }
        }

        private void PEControl_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Index 1 (PE Disabled) greys out the lux value and the Read Lux level button.
        /// </summary>
        private void cbPEMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
            if (cbPEMode.SelectedIndex == 1)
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

        /// <summary>
        /// Reads from m_Address (ShortAddress) rather than a passed-in address. The reading is
        /// clamped, then marked as a user edit.
        /// </summary>
        private void cmdUseCurrent_Click(object sender, EventArgs e)
        {
            float fLux;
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
        /// Clamping is needed because assigning a value outside Minimum..Maximum to
        /// NumericUpDown.Value throws ArgumentOutOfRangeException.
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
            dlgPEAdvanced frm = new dlgPEAdvanced();
            // Extended controls need both hidden targets and a version of at least 0x206. Example:
            // version 0x205 never shows them.
            bool caBuild = !m_ShowTargets;
            bool showExtended = _version >= 0x206;

            frm.Prime(
                m_RatioTarget1,
                m_RatioTarget2,
                m_RatioTarget3,
                m_RatioTarget4,
                m_PE_Step,
                m_PE_Tolerance,
                m_PE_ActionTime,
                m_TwilightOff,
                m_TwilightOn,
                _twilightUsePir);

            if (caBuild && showExtended)
                frm.ShowExtendedControls = true;
            else
                frm.ShowExtendedControls = false;

            // Fields are copied back only on OK; Cancel leaves every advanced value as it was.
            // Dirty is flagged only if the dialog reports changes.
            if (frm.ShowDialog() == DialogResult.OK)
            {
                if (frm.IsDirty)
                    FlagAsDirty();

                frm.Extract(
                    out m_RatioTarget1,
                    out m_RatioTarget2,
                    out m_RatioTarget3,
                    out m_RatioTarget4,
                    out m_PE_Step,
                    out m_PE_Tolerance,
                    out m_PE_ActionTime,
                    out m_TwilightOff,
                    out m_TwilightOn,
                    out _twilightUsePir);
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

        public void FlagAsDirty()
        {
            if (!_IsReadOnly)
            {
                m_Dirty = true;
                // Copying the delegate to a local first means a handler removed between the null
                // check and the call cannot cause a null invocation.
                ConfigModifiedHandler del = ConfigModifiedEvent;
                if (del != null)
                    del();
            }
        }

        private void chkEnableTwilight_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        /// <summary>
        /// Picking index 3 (Disabled) forces and locks target 2 to Disabled, and that handler
        /// cascades the same way to targets 3 and 4. PrimeAddressOptions refills the address list
        /// for the chosen type.
        /// </summary>
        private void cbPETarget1_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
            UIHelper uih = new UIHelper();
            uih.PrimeAddressOptions(cbPETargetAddr1, (Byte)cbPETarget1.SelectedIndex, 0);
            if (cbPETarget1.SelectedIndex == 3)
            {
                cbPETarget2.Enabled = false;
                cbPETarget2.SelectedIndex = 3;
            }
            else
                cbPETarget2.Enabled = true;
        }

        private void cbPETarget2_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
            UIHelper uih = new UIHelper();
            uih.PrimeAddressOptions(cbPETargetAddr2, (Byte)cbPETarget2.SelectedIndex, 0);
            if (cbPETarget2.SelectedIndex == 3)
            {
                cbPETarget3.Enabled = false;
                cbPETarget3.SelectedIndex = 3;
            }
            else
                cbPETarget3.Enabled = true;
        }

        private void cbPETarget3_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
            UIHelper uih = new UIHelper();
            uih.PrimeAddressOptions(cbPETargetAddr3, (Byte)cbPETarget3.SelectedIndex, 0);
            if (cbPETarget3.SelectedIndex == 3)
            {
                cbPETarget4.Enabled = false;
                cbPETarget4.SelectedIndex = 3;
            }
            else
                cbPETarget4.Enabled = true;
        }

        /// <summary>
        /// Last target in the chain, so no later combo is locked.
        /// </summary>
        private void cbPETarget4_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
            UIHelper uih = new UIHelper();
            uih.PrimeAddressOptions(cbPETargetAddr4, (Byte)cbPETarget4.SelectedIndex, 0);
        }

        /// <summary>
        /// Shared by all four address combos; closing any drop-down marks the control dirty.
        /// </summary>
        private void cbPETargetAddr1_DropDownClosed(object sender, EventArgs e)
        {
            FlagAsDirty();
        }
    }
}
