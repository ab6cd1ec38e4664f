/*
 * Edits an occupancy sensor's settings for one short address and one profile, and moves them
 * between the on-screen controls and a device link reached through the Cyvetia property. Each
 * device transfer follows the same path: select the address, read or write the basic settings and
 * the four targets, then hand the power-on and sensitivity values to a separate advanced dialog
 * that holds them until the next write. Several values are per-profile bitfields, and helpers pick
 * out or set the bit for the current Profile by shifting. Control handlers call FlagAsDirty, which
 * sets Dirty and raises ConfigModifiedEvent unless IsReadOnly is set. The device link must be
 * assigned before any read or write method is called, because those methods use it with no null
 * check.
 */
using System;
using System.Windows.Forms;

namespace SensorEdit
{
    public partial class SensorControl : UserControl
    {
        /// <summary>
        /// Takes no arguments, so subscribers read Dirty to learn whether the change set or cleared
        /// the flag.
        /// </summary>
        public delegate void ConfigModifiedHandler();
        /// <summary>
        /// Raised by FlagAsDirty (only when not read-only) and by FlagAsClean (always).
        /// </summary>
        public event ConfigModifiedHandler ConfigModifiedEvent;

        /// <summary>
        /// Write-only; every device read and write method dereferences the stored link directly, so
        /// it must be set first.
        /// </summary>
        public RenleLio.Comms Cyvetia
        {
            set { m_Cyvetia = value; }
        }
        /// <summary>
        /// Optional photo-element control; when it is null, SetPeEnabled does nothing and
        /// SensorConfigRead falls back to a reduced mode table.
        /// </summary>
        public PeControl LuxControl
        {
            set { m_PEControl = value; }
        }
        /// <summary>
        /// Besides the Address arguments, the advanced-parameter reads and writes and the
        /// warning-mode write address the device through this stored value.
        /// </summary>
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
        /// <summary>
        /// Also pushed into the advanced dialog, so both sides shift profile bits by the same
        /// amount.
        /// </summary>
        public byte Profile
        {
            get { return m_Profile; }
            set
            {
                m_Profile = value;
                m_AdvancedDlg.Profile = value;
            }
        }
        /// <summary>
        /// A version of 0x200 or higher shows the warning-mode label and combobox and leaves the
        /// ping checkbox's visibility unchanged. A lower version hides all three.
        /// </summary>
        public int VersionNumber
        {
            get { return m_VersionNumber; }
            set
            {
                m_VersionNumber = value;
                if (m_VersionNumber >= 0x200)
                {
                    lbWarnMode.Visible = true;
                    cbWarnMode.Visible = true;
                }
                else
                {
                    lbWarnMode.Visible = false;
                    cbWarnMode.Visible = false;
                    chkSensorPing.Visible = false;
                }
            }
        }
        public RenleLio.ECGs DALILine
        {
            get { return m_DALILine; }
            set { m_DALILine = value; }
        }
        /// <summary>
        /// Only the low four bits are kept: 0x3A is stored as 0x0A.
        /// </summary>
        public byte AdvancedPingDelay
        {
            get { return m_AdvancedDlg.PingDelay; }
            set { m_AdvancedDlg.PingDelay = (byte)(value & 0x0F); }
        }
        public bool IsReadOnly
        {
            get { return _IsReadOnly; }
            set { _IsReadOnly = value; }
        }
        
        /// <summary>
        /// Selects the item whose tag matches the value, as opposed to SetComboboxValue, which
        /// selects by position.
        /// </summary>
        void SetComboboxValueByValue(ComboBox cb, int nValue)
        {
            UIHelper.SetTagIndex(cb, (byte)nValue);
        }
        
        /// <summary>
        /// An index past the end falls back to the first item. For example, 5 on a three-item list
        /// selects index 0. An empty list keeps its selection.
        /// </summary>
        void SetComboboxValue(ComboBox cb, int nValue)
        {
            if (nValue < cb.Items.Count)
            {
                cb.SelectedIndex = nValue;
            }
            else
            {
                if (cb.Items.Count > 0)
                {
                    cb.SelectedIndex = 0;
                }
            }
        }

        /// <summary>
        /// Only the upper bound is enforced, and input comes from bytes, so it is never negative.
        /// numAdvancedFunction keeps NumericUpDown's default maximum of 100, so a device value of
        /// 150 shows as 100.
        /// </summary>
        void SetNumValue(NumericUpDown num, int nValue)
        {
            if (nValue <= num.Maximum)
            {
                num.Value = nValue;
            }
            else
            {
                num.Value = num.Maximum;
            }
        }

        private RenleLio.Comms m_Cyvetia;
        private byte m_Address;
        private byte m_Profile;
        private RenleLio.ECGs m_DALILine;
        private int m_VersionNumber;
        private PeControl m_PEControl;
        private bool _IsReadOnly;

        /// <summary>
        /// Created with the control and kept for its lifetime; it holds the advanced values between
        /// reads, dialog sessions and writes.
        /// </summary>
        dlgSensorAdvanced m_AdvancedDlg = new dlgSensorAdvanced();
        /// <summary>
        /// Starts true, so a new control counts as modified until something clears the flag.
        /// </summary>
        private bool m_Dirty = true;

        public SensorControl()
        {
            UIHelper Utils = new UIHelper();

            InitializeComponent();

            // The on-mode list is filled here before a tag is selected, because SetTagIndex can
            // only select among items already present.
            Utils.PrimeDetectionCommands(cbSensorOnMode);
            UIHelper.SetTagIndex(cbSensorOnMode, 1);

            //Prime Targets
            Utils.PrimeTargets(cbSensorTarget1);
            Utils.PrimeTargets(cbSensorTarget2);
            Utils.PrimeTargets(cbSensorTarget3);
            Utils.PrimeTargets(cbSensorTarget4);

            // Setting an index raises each target's SelectedIndexChanged handler, which fills its
            // address combobox and enables the next target.
            cbSensorTarget1.SelectedIndex = 0x01;
            cbSensorTarget2.SelectedIndex = 0x01;
            cbSensorTarget3.SelectedIndex = 0x01;
            cbSensorTarget4.SelectedIndex = 0x01;

            // A target value of 0 is then applied to each target and address pair, which can
            // replace the index chosen just above.
            Utils.SetAddressType(cbSensorTarget1, cbSensorTargetAddr1, 0);
            Utils.SetAddressType(cbSensorTarget2, cbSensorTargetAddr2, 0);
            Utils.SetAddressType(cbSensorTarget3, cbSensorTargetAddr3, 0);
            Utils.SetAddressType(cbSensorTarget4, cbSensorTargetAddr4, 0);
            
            Utils.PrimeAction_WarnMode(cbWarnMode);

            Utils.PrimeWarningCommands(cbSensorIdleOff);
            // Raises cbDetectionMode_SelectedIndexChanged, which enables the detection fields and
            // checks both the motion-on and Enabled boxes.
            cbDetectionMode.SelectedIndex = 0;
            // Set warning mode to "Goto Min Level After A Delay Of 1Min!" as new default value.
            Utils.SelectindexWarningCommands(cbSensorIdleOff, 8);
        }

        //-------------------------------------------------------------------------------------------------------------
        public void SensorConfigReadFromDevice(byte Address, bool bExtended, byte btProfile)
        {
            // SensorConfigPrime consumes these eight values. The second group goes to the advanced
            // dialog, keeping its defaults where a read is skipped.
            byte
                SensorEnables, IdleOff, OnMode, IdleTime, OnLevel,btAdvancedFunction, ExternalOverride, WarnMode;
            byte
                btPowerOnMode, 
                btReceivedON, 
                btPIRSensitivity,
                btPermissionMode=0xFF,
                btPingDelay=0x00,

                btPowerOnAction=0x00,
                btPowerOnReceivedOff;

            // Select DALI short address
            m_Cyvetia.SwitchSelectSet(Address, true, 0x01);

            // Sensor Mode, Enabled / no enables
            SensorEnables                   = m_Cyvetia.SensorModeRead(Address, true, btProfile);
            // Advanced setup for config mode
            btAdvancedFunction              = m_Cyvetia.SwitchAdvancedFunctionRead(Address, bExtended, btProfile);
            // Presence / absence detection idle off options
            IdleOff                         = m_Cyvetia.SensorIdleOffRead(Address, true, btProfile);
            // Presence / absence detection level action
            OnMode                          = m_Cyvetia.SensorDetectionActionRead(Address, true, btProfile);
            // Each byte is shown as-is in the override-period box, capped at 255 by SetNumValue.
            IdleTime                        = m_Cyvetia.SensorIdleOffTimeRead(Address, true, btProfile);
            // Presence / absence detection on destination
            OnLevel                         = m_Cyvetia.SensorOnLevelRead(Address, true, btProfile);
            ExternalOverride                = m_Cyvetia.SensorOverrideRead(Address, true, btProfile);
            // Sensor Warning mod
            WarnMode                        = m_Cyvetia.SensorModeWarningRead(Address, btProfile);
            
            
            // Priming runs before the advanced values are stored. Any detection-mode change it
            // causes, such as Semi forcing ReceivedOff and ReceivedOn to 0x01, is then overwritten
            // by the device values stored below.
            SensorConfigPrime(SensorEnables, IdleOff, OnMode, IdleTime, OnLevel, btAdvancedFunction, ExternalOverride, WarnMode);

            // These reads use the stored ShortAddress and a fixed true flag, not the Address and
            // bExtended arguments.
            btPowerOnMode                                = m_Cyvetia.SensorPowerOnActionRead(m_Address, true, btProfile);
            btPowerOnReceivedOff = m_Cyvetia.SensorReceivedOffRead(m_Address, true, btProfile);
            btReceivedON = m_Cyvetia.SensorReceivedOnRead(m_Address, true, btProfile);
            btPIRSensitivity = m_Cyvetia.SensorPIRSensitivityRead(m_Address, btProfile);
            // For any other profile, the permission mode stays 0xFF and the power-on action stays
            // 0x00 when passed to the dialog.
            if (btProfile == 0) // "Advanced" parameters only needed for profile 0.
            {
                btPermissionMode = m_Cyvetia.SensorPermissonsRead(m_Address);
                btPowerOnAction = m_Cyvetia.SensorPowerOnModeRead(m_Address);
            }
            // The parameter order puts the SensorPowerOnActionRead result in the dialog's first
            // slot and the SensorPowerOnModeRead result in its last. SensorConfigWriteToDevice
            // sends those same slots back to the matching write calls, so a read followed by a
            // write returns each value to where it came from. The ping delay passed here is always
            // 0x00.
            SensorAdvancedSet(btPowerOnMode, btPowerOnReceivedOff, btReceivedON, btPIRSensitivity,
                btPermissionMode, btPingDelay, btPowerOnAction);
        }

        /// <summary>
        /// Shows a set of basic sensor values without talking to the device;
        /// SensorConfigReadFromDevice calls it, and callers holding stored values can call it
        /// directly.
        /// </summary>
        public void SensorConfigPrime(byte SensorEnables, byte IdleOff, byte OnMode, byte IdleTime, byte OnLevel, byte btAdvancedFunction, byte ExternalOverride, byte WarnMode)
        {
            UIHelper Utils = new UIHelper();

            Utils.SelectindexWarningCommands(cbSensorIdleOff, IdleOff);

            // The two flags set for each code match the table SensorConfigRead uses in reverse.
            // Code 0x02, for example, gives Enabled checked with the photo element off, which
            // reads back as mode 2 when detection is not Disabled.
            switch (SensorEnables)
            {
                case 0x01: //Write to Sensor
                    chkEnabled.Checked = true;
                    SetPeEnabled(true);
                    break;

                case 0x02: //Ignored
                    chkEnabled.Checked = true;
                    SetPeEnabled(false);
                    break;

                case 0x03: //Unchanged
                    chkEnabled.Checked = false;
                    SetPeEnabled(true);
                    break;

                case 0x04: //Disabled
                default:
                    chkEnabled.Checked = false;
                    SetPeEnabled(false);
                    break;

            }
            // An on-mode of 0x03 greys out both the action list and the level box. The value is
            // still selected below, so it can be seen but not changed.
            if (OnMode != 0x03)
            {
                cbSensorOnMode.Enabled = true;
                numSensorOnLevel.Enabled = true;
            }
            else
            {
                cbSensorOnMode.Enabled = false;
                numSensorOnLevel.Enabled = false;
            }

            // OnMode is matched against item tags, not list positions.
            SetComboboxValueByValue(cbSensorOnMode, OnMode);

            // Values above each box's maximum are capped, so a later write sends the capped value,
            // not the original.
            SetNumValue(numSensorIdleTime, IdleTime);
            SetNumValue(numSensorOnLevel, OnLevel);
            SetNumValue(numAdvancedFunction, btAdvancedFunction);
            SetNumValue(numExternalOverride, ExternalOverride);
            //Detection Mode
            if (chkEnabled.Checked == true)
            {
                if (chkEnableMotionOn.Checked == true)
                {
                    SetComboboxValue(cbDetectionMode, 0);
                }
                else
                {
                    //Semi
                    SetComboboxValue(cbDetectionMode, 1);
                }
            }
            else
            {
                //Disable
                SetComboboxValue(cbDetectionMode, 2);
            }
            // Warning mode is primed even when its combobox is hidden for versions below 0x200.
            Utils.SetAction_WarnMode(cbWarnMode, WarnMode);
        }

        /// <summary>
        /// Does nothing when no photo-element control has been assigned.
        /// </summary>
        void SetPeEnabled(bool bEnabled)
        {
            if (m_PEControl != null)
            {
                m_PEControl.PEEnabled = bEnabled;
            }
        }
        /// <summary>
        /// Every value sent comes from the current controls and the advanced dialog, not from a
        /// previous device read.
        /// </summary>
        public void SensorConfigWriteToDevice(byte Address, bool bExtended, byte btProfile)
        {
            byte SensorMode;
            // ping starts at 1 but is always replaced by the out argument of SensorAdvancedGet
            // below.
            byte IdleOff, OnMode, IdleTime, OnLevel, btAdvancedFunction, ExternalOverride;
            byte PowerOnAction, PowerOnReceivedOff, btReceivedON, btPIRSensitivity, btPermissionMode, btPowerOnMode=0, ping=1;
            byte btWarnMode=0;
            
            //Extract from Config
            SensorConfigRead(out SensorMode, out IdleOff, out OnMode, out IdleTime, out OnLevel, out btAdvancedFunction, out ExternalOverride, out btWarnMode);


            // Select DALI short address
            m_Cyvetia.SwitchSelectSet(Address, true, 0x01);

            // Sensor Mode, Enabled / no enables
            m_Cyvetia.SensorModeWrite(Address, bExtended, btProfile, SensorMode);
            // Presence / absence detection idle off options
            m_Cyvetia.SensorIdleOffWrite(Address, bExtended, btProfile, IdleOff);
            // Presence / absence detection level action
            m_Cyvetia.SensorDetectionActionWrite(Address, bExtended, btProfile, OnMode);
            // The override period is sent exactly as the box shows it, up to 255.
            m_Cyvetia.SensorIdleOffTimeWrite(Address, bExtended, btProfile, IdleTime);
            // Presence / absence detection on destination
            m_Cyvetia.SensorOnLevelWrite(Address, bExtended, btProfile, OnLevel);
            // Advanced setup for config mode
            m_Cyvetia.SwitchAdvancedFunctionWrite(Address, bExtended, btProfile, btAdvancedFunction);
            // This ends the part that uses the Address and bExtended arguments; the writes after
            // SensorAdvancedGet use the stored ShortAddress and a fixed true flag.
            m_Cyvetia.SensorOverrideWrite(Address, bExtended, btProfile, ExternalOverride);

            // Advanced setup parameters for ON Action after power cycle, received OFF & ON, Sensitivity, permissions, ping & power on mode.
            SensorAdvancedGet(out PowerOnAction, out PowerOnReceivedOff, out btReceivedON, out btPIRSensitivity, out btPermissionMode, out ping, out btPowerOnMode);

            // The dialog's first slot goes to the power-on action write and its last slot to the
            // power-on mode write, matching the read side's slot order.
            m_Cyvetia.SensorPowerOnActionWrite(m_Address, true, btProfile, PowerOnAction);
            m_Cyvetia.SensorReceivedOffWrite(m_Address, true, btProfile, PowerOnReceivedOff);
            m_Cyvetia.SensorReceivedOnWrite(m_Address, true, btProfile, btReceivedON);
            m_Cyvetia.SensorPIRSensitivityWrite(m_Address, btProfile, btPIRSensitivity);
            // For other profiles, the permission and power-on mode values taken from the dialog
            // are not sent.
            if (btProfile == 0) // "Advanced" parameters only needed for profile 0.
            {
                m_Cyvetia.SensorPermissonsWrite(m_Address, btPermissionMode);
                m_Cyvetia.SensorPowerOnModeWrite(m_Address, btPowerOnMode);
            }
            // Sent for every profile and firmware version, even when the warning-mode combobox is
            // hidden.
            m_Cyvetia.SensorModeWarningWrite(m_Address, btProfile, btWarnMode);
        }

        //-------------------------------------------------------------------------------------------------------------
        // Read current configration from current dialog status (not from device)
        //-------------------------------------------------------------------------------------------------------------
        public void SensorConfigRead(out byte SensorMode, out byte IdleOff, out byte OnMode, out byte IdleTime, out byte OnLevel, out byte btAvancedFunction, out byte ExternalOverride, out byte warnMode)
        {
            UIHelper Utils = new UIHelper();

            // Indexes 0 and 1 are Presence and Absence; index 2 is Disabled.
            if (cbDetectionMode.SelectedIndex < 2) //DetectionProperties
            {
                // The selected item's tag is used, with 0 when none applies.
                OnMode = UIHelper.GetTagValue(cbSensorOnMode, 0);
            }
            else
            {
                // Matches the tag the Disabled handler forces onto cbSensorOnMode.
                OnMode = 0x04; // No action
            }

            if (m_PEControl != null)
            {
                // The detection state and the photo-element state together give four codes, for
                // example detection active with the photo element off gives 2. SensorConfigPrime
                // decodes the same table.
                if (cbDetectionMode.SelectedIndex < 2 && m_PEControl.PEEnabled)
                {
                    SensorMode = 1; // Write to Sensor
                }
                else if (cbDetectionMode.SelectedIndex < 2 && !m_PEControl.PEEnabled)
                {
                    SensorMode = 2; // Ignored
                }
                else if (cbDetectionMode.SelectedIndex == 2 && m_PEControl.PEEnabled)
                {
                    SensorMode = 3; // Unchanged
                }
                else
                {
                    SensorMode = 4; //Disabled
                }
            }
            else
            {
                // With no photo-element control, an active detector is reported as 2, the code
                // that leaves the photo element off.
                if (cbDetectionMode.SelectedIndex == 2)
                {
                    SensorMode = 4; //Disabled
                }
                else
                {
                    SensorMode = 2; // Ignored
                }
            }

            IdleOff = Utils.SelectindexGetWarningCommands(cbSensorIdleOff);
            // The casts cannot overflow, because every box's maximum is at most 255.
            IdleTime = (byte)numSensorIdleTime.Value;
            OnLevel = (byte)numSensorOnLevel.Value;
            btAvancedFunction = (byte)numAdvancedFunction.Value;
            ExternalOverride = (byte)numExternalOverride.Value;
            // Taken from the item tag, with 0 when none applies, whether or not the combobox is
            // visible.
            warnMode = UIHelper.GetTagValue(cbWarnMode, 0);
        }

        //-------------------------------------------------------------------------------------------------------------
        // targets
        //-------------------------------------------------------------------------------------------------------------
        public void SensorTargetsReadFromDevice(byte Address, bool bExtended, byte btProfile)
        {
            // The four bytes start at 0 and are filled by reference; if the read leaves one
            // untouched, the matching target is set from 0.
            UIHelper Utils = new UIHelper();

            byte ArrayTargetAddr1 = 0;
            byte ArrayTargetAddr2 = 0;
            byte ArrayTargetAddr3 = 0;
            byte ArrayTargetAddr4 = 0;

            // Select DALI short address
            m_Cyvetia.SwitchSelectSet(Address, true, 0x01);
            // Target Addresses
            m_Cyvetia.SensorTargetsRead(Address, btProfile,bExtended, ref ArrayTargetAddr1, ref ArrayTargetAddr2, ref ArrayTargetAddr3, ref ArrayTargetAddr4);
            // Logs the four raw target bytes to the console, for example "Targets : 1 : 2 : 0 :
            // 0".
            System.Console.WriteLine(string.Concat(new string[]
                {    
                    "Targets : ",
                    ArrayTargetAddr1.ToString(),
                    " : ",
                    ArrayTargetAddr2.ToString(),
                    " : ",
                    ArrayTargetAddr3.ToString(),
                    " : ",
                    ArrayTargetAddr4.ToString()
                }));
            
            // Each byte decides both the target type shown and the entry chosen in its address
            // combobox.
            Utils.SetAddressType(cbSensorTarget1, cbSensorTargetAddr1, ArrayTargetAddr1);
            Utils.SetAddressType(cbSensorTarget2, cbSensorTargetAddr2, ArrayTargetAddr2);
            Utils.SetAddressType(cbSensorTarget3, cbSensorTargetAddr3, ArrayTargetAddr3);
            Utils.SetAddressType(cbSensorTarget4, cbSensorTargetAddr4, ArrayTargetAddr4);
        }

        //-------------------------------------------------------------------------------------------------------------
        public void SensorTargetsWriteToDevice(byte Address, bool bExtended, byte btProfile)
        {
            UIHelper Utils = new UIHelper();

            byte ArrayTargetAddr1 = 0;
            byte ArrayTargetAddr2 = 0;
            byte ArrayTargetAddr3 = 0;
            byte ArrayTargetAddr4 = 0;

            // Select DALI short address
            m_Cyvetia.SwitchSelectSet(Address, true, 0x01);
            // Target Addresses
            SensorTargetsGet(out ArrayTargetAddr1, out ArrayTargetAddr2, out ArrayTargetAddr3, out ArrayTargetAddr4);
            m_Cyvetia.SensorTargetsWrite(Address, btProfile, bExtended,ArrayTargetAddr1, ArrayTargetAddr2, ArrayTargetAddr3, ArrayTargetAddr4);
        }

        //-------------------------------------------------------------------------------------------------------------
        public void SensorTargetsGet(out byte Target1, out byte Target2, out byte Target3, out byte Target4)
        {
            UIHelper Utils = new UIHelper();

            Target1 = Utils.ExtractTarget(cbSensorTarget1, cbSensorTargetAddr1);
            Target2 = Utils.ExtractTarget(cbSensorTarget2, cbSensorTargetAddr2);
            Target3 = Utils.ExtractTarget(cbSensorTarget3, cbSensorTargetAddr3);
            Target4 = Utils.ExtractTarget(cbSensorTarget4, cbSensorTargetAddr4);
        }
        //-------------------------------------------------------------------------------------------------------------
        public void SensorTargetsSet(byte Target1, byte Target2, byte Target3, byte Target4)
        {
            UIHelper Utils = new UIHelper();

            Utils.SetAddressType(cbSensorTarget1, cbSensorTargetAddr1, Target1);
            Utils.SetAddressType(cbSensorTarget2, cbSensorTargetAddr2, Target2);
            Utils.SetAddressType(cbSensorTarget3, cbSensorTargetAddr3, Target3);
            Utils.SetAddressType(cbSensorTarget4, cbSensorTargetAddr4, Target4);
        }

        //-------------------------------------------------------------------------------------------------------------
        public void SensorAdvancedSet(byte PowerOn, byte ReceivedOff, byte ReceivedOn, byte Sensitivity, byte LastOn, byte Listen, byte PermissionMode, byte Ping, byte PowerOnMode)
        {

            bool bListen = GetProfileBit(Listen);
            bool bLastOn = GetProfileBit(LastOn);
            m_AdvancedDlg.PrimeAll(PowerOn, ReceivedOff, ReceivedOn, Sensitivity, bLastOn, bListen, PermissionMode, Ping, PowerOnMode);
        }

        /// <summary>
        /// The defaults match what SensorConfigReadFromDevice passes when it skips the
        /// profile-0-only reads.
        /// </summary>
        public void SensorAdvancedSet(byte PowerOn, byte ReceivedOff, byte ReceivedOn, byte Sensitivity, byte PermissionMode = 0xFF, byte Ping = 0x00, byte PowerOnMode = 0x00)
        {
            m_AdvancedDlg.PrimeAll(PowerOn, ReceivedOff, ReceivedOn, Sensitivity, PermissionMode, Ping, PowerOnMode);
        }

        /// <summary>
        /// Changes only the permission mode and leaves the other stored values as they are.
        /// </summary>
        public void SensorAdvancedSet(byte permissionMode)
        {
            m_AdvancedDlg.PrimePermissionMode(permissionMode);
        }

        //-------------------------------------------------------------------------------------------------------------
        public void SensorAdvancedGet(out byte PowerOnAction, out byte ReceivedOff, out byte ReceivedOn, out byte Sensitivity, ref byte LastOn, ref byte Listen, ref byte PermissionMode, ref byte Ping, ref byte PowerOnMode)
        {
            
            // Copies the dialog's control values into its stored fields before they are extracted.
            m_AdvancedDlg.UpdateFromForm();
            bool lastOn, listen;
            m_AdvancedDlg.ExtractAll(out PowerOnAction, out ReceivedOff, out ReceivedOn, out Sensitivity, out lastOn, out listen, out PermissionMode, out Ping, out PowerOnMode);
            LastOn = SetProfileBit(LastOn, lastOn);
            Listen = SetProfileBit(Listen, listen);
        }

        /// <summary>
        /// Unlike the overload above, this one skips UpdateFromForm and returns the stored fields
        /// as they stand.
        /// </summary>
        public void SensorAdvancedGet(out byte PowerOn, out byte ReceivedOff, out byte ReceivedOn, out byte Sensitivity, out byte PermissionMode, out byte Ping, out byte PowerOnMode)
        {
            m_AdvancedDlg.ExtractAll(out PowerOn, out ReceivedOff, out ReceivedOn, out Sensitivity, out PermissionMode, out Ping, out PowerOnMode);
        }
        //-------------------------------------------------------------------------------------------------------------
        void SetenabledOption(byte byOption)
        {
            //0x01=Enabled, 0x02=Programmed by not used, 0x03=Unchanged, 0x04=Disabled
            chkEnabled.Checked = (byOption < 2);
        }
        //-------------------------------------------------------------------------------------------------------------
        private void cbSensorOnMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            // A change to the on-mode always marks the control modified before any visibility rule
            // is applied.
            FlagAsDirty();
            // The level box is shown only for the on-mode item tagged 0x02 and hidden for every
            // other tag.
            if (UIHelper.GetTagValue(cbSensorOnMode, 0) == 0x02)
            {
                numSensorOnLevel.Visible = true;
            }
            else
            {
                numSensorOnLevel.Visible = false;
            }

            // Below version 258, choosing on-mode index 3 while the warning sequence has tag 0x07
            // is treated as turning detection off. Setting the index raises the detection handler;
            // if it is already 2, no event fires.
            if (m_VersionNumber < 258 && UIHelper.GetTagValue(cbSensorIdleOff, 0) == 0x07 && cbSensorOnMode.SelectedIndex == 0x03)
            {
                cbDetectionMode.SelectedIndex = 2;
            }
        }

        private void chkEnabled_CheckedChanged(object sender, EventArgs e)
        {
        }
        //-------------------------------------------------------------------------------------------------------------
        private void cmdAdvanced_Click(object sender, EventArgs e)
        {
            // The dialog gets the version on each opening, so it can adjust to the current device.
            m_AdvancedDlg.VersionNumber = m_VersionNumber;
            if( m_AdvancedDlg.ShowDialog() == DialogResult.OK )
            {
                // Cancelling, or closing with OK but no changes, leaves the dirty flag as it is.
                if( m_AdvancedDlg.IsDirty )
                {
                    FlagAsDirty();
                }
            }
        }

        //-------------------------------------------------------------------------------------------------------------
        public void SetEnableMotionOn(byte EnableFlags)
        {
            // The current profile picks the bit: with profile 1, flags 0x02 shift to 0x01 and
            // check the box.
            byte whatProfile = m_Profile;

            // Priming from device flags counts as unmodified, whatever happened before.
            m_Dirty = false;
            // Shift 
            EnableFlags >>= whatProfile;
            EnableFlags &= 0x01;
            if (EnableFlags == 0x01)
            {
                chkEnableMotionOn.Checked = true;
            }
            else
            {
                chkEnableMotionOn.Checked = false;
            }
        }
        //-------------------------------------------------------------------------------------------------------------
        public byte GetEnableMotionOn(byte EnableFlags)
        {
            // With profile 2 and the box checked, 0x01 shifts to 0x04 and is OR-ed in. An
            // unchecked box returns the flags unchanged, so an existing bit is not cleared here.
            byte whatProfile = m_Profile;
            byte EnableMask = 0x00;

            if (chkEnableMotionOn.Checked == true)
            {
                EnableMask = 0x01;
                EnableMask <<= whatProfile;
                EnableFlags |= EnableMask;
            }

            return EnableFlags;
        }
        //-------------------------------------------------------------------------------------------------------------
        public void SetEnableSensorPing(byte EnableFlags)
        {
            // Mask, Should only have sensor Ping bit on...for the current profile!
            byte whatProfile = m_Profile;

            m_Dirty = false;
            // Shift 
            EnableFlags >>= whatProfile;
            EnableFlags &= 0x10;
            if (EnableFlags == 0x10)
            {
                chkSensorPing.Checked = false;
            }
            else
            {
                chkSensorPing.Checked = true;
            }
        }
        //-------------------------------------------------------------------------------------------------------------
        public byte GetEnableSensorPing(byte EnableFlags)
        {
            // Mirror of SetEnableSensorPing: an unchecked box ORs in 0x10 shifted by the profile,
            // for example 0x40 for profile 2. A checked box returns the flags unchanged.
            byte whatProfile = m_Profile;
            byte EnableMask = 0x00;


            if (chkSensorPing.Checked == false)
            {
                EnableMask = 0x10;
                EnableMask <<= whatProfile;
                EnableFlags |= EnableMask;
            }

            return EnableFlags;
        }
        //-------------------------------------------------------------------------------------------------------------
        public bool GetProfileBit(byte EnableFlags)
        {
            // Profile 3 with flags 0x08 gives 0x08 >> 3 = 1, so the result is true.
            byte whatProfile = m_Profile;
            bool bBitSet;

            // Reading a profile bit clears Dirty, so calling this after user edits also resets the
            // flag.
            m_Dirty = false;

            EnableFlags >>= whatProfile;
            EnableFlags &= 0x01;
            bBitSet = (EnableFlags == 0x01);
            return bBitSet;
        }
        //-------------------------------------------------------------------------------------------------------------
        public byte SetProfileBit(byte EnableFlags, bool bEnabled)
        {
            // Only ever ORs a bit in: profile 2 with flags 0x01 and bEnabled true gives 0x05; with
            // bEnabled false it returns 0x01.
            byte whatProfile = m_Profile;
            byte EnableMask = 0x00;


            if (bEnabled)
            {
                EnableMask = 0x01;
                EnableMask <<= whatProfile;
                EnableFlags |= EnableMask;
            }

            return EnableFlags;
        }
        //-------------------------------------------------------------------------------------------------------------
        public bool SetTriggeredByOthers(byte EnableFlags)
        {
            // Decodes the current profile's bit the same way as GetProfileBit, and also primes the
            // dialog with the result.
            byte whatProfile = m_Profile;
            bool ListenOn;

            m_Dirty = false;
            // Shift 
            EnableFlags >>= whatProfile;
            EnableFlags &= 0x01;
            ListenOn = (EnableFlags == 0x01);

            // The returned bool matches what was just passed to the dialog.
            m_AdvancedDlg.PrimeListenOn(ListenOn);
            return ListenOn;
        }
        //-------------------------------------------------------------------------------------------------------------
        public byte GetTriggeredByOthers(byte EnableFlags)
        {
            // The bit comes from the dialog's stored listen-on value, not from any control on this
            // panel.
            byte whatProfile = m_Profile;
            byte EnableMask = 0x00;
            bool ListenOn;

            m_AdvancedDlg.ExtractListenOn(out ListenOn);

            if (ListenOn )
            {
                EnableMask = 0x01;
                EnableMask <<= whatProfile;
                EnableFlags |= EnableMask;
            }

            return EnableFlags;
        }
        //-------------------------------------------------------------------------------------------------------------
        public void SetSensorLastOn(byte EnableFlags)
        {
            // Primes the dialog's last-on option from the current profile's bit and clears Dirty,
            // like the other priming helpers.
            byte whatProfile = m_Profile;
            m_Dirty = false;
            // Shift 
            EnableFlags >>= whatProfile;
            EnableFlags &= 0x01;
            m_AdvancedDlg.PrimeLastOn(EnableFlags == 0x01);
        }
        //-------------------------------------------------------------------------------------------------------------
        public byte GetSensorLastOn(byte EnableFlags)
        {
            // As with the other getters, a false value leaves an existing bit in EnableFlags
            // untouched.
            byte whatProfile = m_Profile;
            byte EnableMask = 0x00;
            bool bLastOn;

            m_AdvancedDlg.ExtractLastOn(out bLastOn);

            if (bLastOn )
            {
                EnableMask = 0x01;
                EnableMask <<= whatProfile;
                EnableFlags |= EnableMask;
            }

            return EnableFlags;
        }
        //-------------------------------------------------------------------------------------------------------------
        private void numSensorIdleTime_Click(object sender, EventArgs e)
        {
            // This box also flags on ValueChanged, so one click can raise ConfigModifiedEvent
            // twice.
            FlagAsDirty();
        }

        private void numAdvancedFunction_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void chkEnableMotionOn_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void chkListenForSensorOn_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void chkLastOn_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void chkDisableLuxScenes_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void cbDetectionMode_SelectedIndexChanged(object sender, EventArgs e)
        {

            FlagAsDirty();
            // Index 0 enables every detection field and checks both motion-on and Enabled, so
            // SensorConfigPrime later reads this back as Presence.
            if (cbDetectionMode.SelectedIndex == 0x00) //Automatic
            {
                      
                cbSensorOnMode.Enabled = true;
                numSensorOnLevel.Enabled = true; 

                cbSensorIdleOff.Enabled = true;
                numSensorIdleTime.Enabled = true;

                chkEnableMotionOn.Checked = true;
                chkEnabled.Checked = true;
            }
            else if (cbDetectionMode.SelectedIndex == 0x01) // Semi Automatic
            {
                // Same enables as Automatic, but motion-on is cleared, which SensorConfigPrime
                // decodes as Absence.
                cbSensorOnMode.Enabled = true;
                numSensorOnLevel.Enabled = true;
                cbSensorIdleOff.Enabled = true;
                numSensorIdleTime.Enabled = true;
                chkEnableMotionOn.Checked = false;
                chkEnabled.Checked = true;

                // Receive OFF & ON must be 01 = no action!
                m_AdvancedDlg.ReceivedOff = 0x01;
                m_AdvancedDlg.ReceivedOn = 0x01;
            }
            else //Disabled
            {
                // Force "No Action"
                cbSensorOnMode.Enabled = false;
                // Tag 0x04 is the same on-mode SensorConfigRead reports for the Disabled state.
                UIHelper.SetTagIndex(cbSensorOnMode,(byte)0x04);
                // The tag is set while the combobox is already disabled, so the user sees the
                // forced value.
                cbSensorOnMode.Refresh();

                numSensorOnLevel.Enabled = false;

                // Setting this tag raises cbSensorIdleOff_SelectedIndexChanged. It checks for
                // on-mode index 3 and may set detection index 2, which raises no event when it is
                // already 2, so the handlers do not loop.
                UIHelper.SetTagIndex(cbSensorIdleOff,(byte)0x07);
                cbSensorIdleOff.Refresh();
                cbSensorIdleOff.Enabled = false;
                
                numSensorIdleTime.Enabled = false;

                // Both flags are cleared so SensorConfigPrime decodes this state as detection
                // index 2.
                chkEnableMotionOn.Checked = false;
                chkEnabled.Checked = false;
            }
        }

        private void numExternalOverride_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        public void FlagAsDirty()
        {
            // In read-only mode, neither the flag nor the event changes, so programmatic priming
            // raises no notification.
            if (!_IsReadOnly)
            {
                m_Dirty = true;
                if (ConfigModifiedEvent != null)
                    ConfigModifiedEvent();
            }
        }

        /// <summary>
        /// Unlike FlagAsDirty, this runs and raises the event even in read-only mode.
        /// </summary>
        public void FlagAsClean()
        {
            m_Dirty = false;
            if (ConfigModifiedEvent != null)
                ConfigModifiedEvent();
        }
        private void cbSensorIdleOff_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
            // Same forced switch to Disabled as the on-mode handler uses, but with no version
            // check here.
            if (UIHelper.GetTagValue(cbSensorIdleOff, 0) == 0x07 && cbSensorOnMode.SelectedIndex == 0x03)
            {
                cbDetectionMode.SelectedIndex = 2;
            }
        }

        private void cbSensorTarget1_SelectedIndexChanged(object sender, EventArgs e)
        {
            UIHelper Utils = new UIHelper();

            // Refills the address list for the newly chosen target type, starting from address
            // value 0.
            Utils.PrimeAddressOptions(cbSensorTargetAddr1, (byte)cbSensorTarget1.SelectedIndex, 0);
            // Index 3 disables the next target and forces it to index 3 too; its own handler
            // repeats this, so choosing it on target 1 also disables targets 2, 3 and 4. Choosing
            // another type re-enables only target 2; targets 3 and 4 stay disabled until target 2
            // changes.
            if (cbSensorTarget1.SelectedIndex == 3)
            {
                cbSensorTarget2.Enabled = false;
                cbSensorTarget2.SelectedIndex = 3;
            }
            else
            {
                cbSensorTarget2.Enabled = true;
            }
            FlagAsDirty();
        }

        private void cbSensorTarget2_SelectedIndexChanged(object sender, EventArgs e)
        {
            UIHelper Utils = new UIHelper();

            // Same cascade as target 1, one step further down the chain.
            Utils.PrimeAddressOptions(cbSensorTargetAddr2, (byte)cbSensorTarget2.SelectedIndex, 0);
            if (cbSensorTarget2.SelectedIndex == 3)
            {
                cbSensorTarget3.Enabled = false;
                cbSensorTarget3.SelectedIndex = 3;
            }
            else
            {
                cbSensorTarget3.Enabled = true;
            }
            FlagAsDirty();
        }

        private void cbSensorTarget3_SelectedIndexChanged(object sender, EventArgs e)
        {

            UIHelper Utils = new UIHelper();

            // Last link of the cascade: forcing index 3 here reaches target 4, which has no
            // follower.
            Utils.PrimeAddressOptions(cbSensorTargetAddr3, (byte)cbSensorTarget3.SelectedIndex, 0);
            if (cbSensorTarget3.SelectedIndex == 3)
            {
                cbSensorTarget4.Enabled = false;
                cbSensorTarget4.SelectedIndex = 3;
            }
            else
            {
                cbSensorTarget4.Enabled = true;
            }
            FlagAsDirty();
        }

        private void cbSensorTarget4_SelectedIndexChanged(object sender, EventArgs e)
        {
            UIHelper Utils = new UIHelper();

            // Target 4 only refills its address list, since no target follows it.
            Utils.PrimeAddressOptions(cbSensorTargetAddr4, (byte)cbSensorTarget4.SelectedIndex, 0);
            FlagAsDirty();
        }

        private void cbSensorTargetAddr1_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void cbSensorTargetAddr2_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void cbSensorTargetAddr3_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void cbSensorTargetAddr4_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void chkSensorPing_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void numSensorIdleTime_ValueChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        /// <summary>
        /// Fires each time the list closes, whether or not the selection changed.
        /// </summary>
        private void cbWarnMode_DropDownClosed(object sender, EventArgs e)
        {
            FlagAsDirty();
        }
    }
}
