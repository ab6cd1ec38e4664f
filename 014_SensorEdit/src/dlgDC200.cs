/*
 * Edits the configuration of one switch device, held as four profiles, each shown in its own
 * SwitchControl tab. On Load, ReadFromFile copies the stored record for the current short address
 * from DALILine into the four controls. OK and Sync first copy the controls back into that record
 * with SaveToFile, then use WriteToDevice to push it to the device over the Cyvetia comms object.
 * Device reads and writes run as numbered steps on two 20 ms timers that share the m_Pos counter
 * and m_Profile. Callers set ShortAddress, DALILine, VersionNumber and then Cyvetia, and choose
 * UseSingleSwitch or UseMultiSwitch, all before the dialog is shown.
 */
using System;
using System.Windows.Forms;
using System.Threading;

namespace SensorEdit
{
    public partial class dlgSwitch : Form
    {
        /// <summary>
        /// Short address of the switch, set only through ShortAddress. It is both the key of the
        /// stored record in every GetECGs call and the address passed to every device call.
        /// </summary>
        byte m_Address;
        /// <summary>
        /// Step counter shared by tmrRead_Tick and tmrWrite_Tick. It is reset to 0 before a
        /// sequence starts and incremented at the top of each tick, so the first tick runs case 1.
        /// Starting either timer disables the other, so only one sequence advances it at a time.
        /// </summary>
        int m_Pos;
        /// <summary>
        /// Store of device records. ReadFromFile, the two duplicate menu handlers and SaveToFile
        /// look up the record for m_Address here, and SaveToFile hands the filled record back with
        /// AddECGs.
        /// </summary>
        RenleLio.ECGs m_DALILine;
        /// <summary>
        /// Profile number returned by ProfileGet just before a read or write sequence starts. The
        /// write sequence sends it back with ProfileSet at step 27; the read sequence only records
        /// it.
        /// </summary>
        byte m_Profile;
        int m_VersionNumber;
        /// <summary>
        /// Comms object used for every device call. Its IsConnected result decides whether the
        /// device buttons are enabled, whether a switch change triggers a read and whether OK and
        /// Sync close the dialog at once.
        /// </summary>
        RenleLio.Comms m_Cyvetia;

        /// <summary>
        /// Pushes the address to all four profile controls and into the title bar. With address 7
        /// the title becomes "Switch settings:07"; the "00" format pads to at least two digits, so
        /// 123 stays "123".
        /// </summary>
        public byte ShortAddress
        {
            set { 
                m_Address = value;
                switchProfile1.ShortAddress = m_Address;
                switchProfile2.ShortAddress = m_Address;
                switchProfile3.ShortAddress = m_Address;
                switchProfile4.ShortAddress = m_Address; 
                this.Text = "Switch settings:" + m_Address.ToString("00"); }
            get { return m_Address; }
        }

        /// <summary>
        /// Only stored. ReadFromFile runs from Load and needs it, so it must be assigned before the
        /// dialog is shown.
        /// </summary>
        public RenleLio.ECGs DALILine
        {
            set { m_DALILine = value; }
            get { return m_DALILine; }
        }

        public RenleLio.Comms Cyvetia
        {
            set
            {
                // The field is stored before SetCyvetia runs, because SetCyvetia reads m_Cyvetia
                // and m_VersionNumber.
                m_Cyvetia = value;
                SetCyvetia();
            }
            get { return m_Cyvetia; }
        }

        /// <summary>
        /// Only stored here. SetCyvetia copies it to the profile controls, so assign it before
        /// Cyvetia; a later value does not reach the controls.
        /// </summary>
        public int VersionNumber
        {
            set
            {
                m_VersionNumber = value;
            }
            get { return m_VersionNumber; }
        }

        /// <summary>
        /// The slave type of a two-switch device, handed to the profile controls (it picks the
        /// types switch 1 offers). SensorMain reads it back when the dialog closes.
        /// </summary>
        public byte SlaveType
        {
            set
            {
                m_SlaveType = value;
                switchProfile1.SlaveType = value;
                switchProfile2.SlaveType = value;
                switchProfile3.SlaveType = value;
                switchProfile4.SlaveType = value;
            }
            get { return m_SlaveType; }
        }
        /// <summary>
        /// Starts at 255 and keeps that value if SlaveType is never assigned. SaveToFile writes
        /// whatever it holds into the record.
        /// </summary>
        byte m_SlaveType = 255;

        /// <summary>Switches of the device: 4 for a four-switch module, 2 for a master with a slave.</summary>
        public int SwitchCount { get; set; }

        /// <summary>
        /// Only read by SaveToFile, which copies it into the record. Nothing in this dialog reads
        /// it from the device.
        /// </summary>
        public uint SerialNumber { get; set; }

        /// <summary>One switch: the single-switch layout, no switch selection.</summary>
        public void UseSingleSwitch()
        {
            SetDeviceType(SwitchControl.CyvetiaDeviceType.SingleSwitch);
            // cbSelectSwitch keeps no selection here, so its SelectedIndexChanged handler never
            // runs and each control's SwitchNo is left as it was.
            cbSelectSwitch.Visible = false;
        }

        /// <summary>
        /// Several switches: the four-switch module's layout (with sensor inputs) or a master's;
        /// cbSelectSwitch offers the device's switches, starting with switch 1.
        /// </summary>
        public void UseMultiSwitch()
        {
            // A SwitchCount equal to DC0402_SWITCH_COUNT selects the DC0402 layout; any other
            // count, including 2 for a master with a slave, selects Master.
            SetDeviceType(SwitchCount == RenleLio.ECG.DC0402_SWITCH_COUNT ? SwitchControl.CyvetiaDeviceType.DC0402 : SwitchControl.CyvetiaDeviceType.Master);
            // The designer fills four entries, "Switch 1" to "Switch 4". Entries are removed from
            // the end until at most max(SwitchCount, 1) remain. With SwitchCount 2 that leaves
            // "Switch 1" and "Switch 2"; with 0 it leaves one entry; with 4 or more it removes
            // none.
            while (cbSelectSwitch.Items.Count > Math.Max(SwitchCount, 1))
                cbSelectSwitch.Items.RemoveAt(cbSelectSwitch.Items.Count - 1);
            // DropDownList rejects typed text, so SelectedIndex always names one of the remaining
            // entries.
            cbSelectSwitch.DropDownStyle = ComboBoxStyle.DropDownList;
            cbSelectSwitch.Visible = true;
            // A new combo box has SelectedIndex -1, so this change to 0 raises
            // SelectedIndexChanged and the handler runs now. If this method is called before the
            // dialog is shown, Visible is still false and the handler skips the device read.
            cbSelectSwitch.SelectedIndex = 0;
        }

        /// <summary>
        /// Applies one layout type to all four profile controls. The selection handler assigns it
        /// again after a switch change.
        /// </summary>
        private void SetDeviceType(SwitchControl.CyvetiaDeviceType type)
        {
            switchProfile1.DeviceType = type;
            switchProfile2.DeviceType = type;
            switchProfile3.DeviceType = type;
            switchProfile4.DeviceType = type;
        }

        /// <summary>
        /// Points the four profile tabs at the chosen switch (the switch SwitchSelectSet names
        /// before each device access) with the types that switch offers; when the user picks it
        /// while connected, its configuration is read from the device.
        /// </summary>
        private void cbSelectSwitch_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The order inside the loop matters: SwitchNo is set first, so the DeviceType
            // assignment and the three calls after it all run with the new switch number.
            foreach (SwitchControl profile in new[] { switchProfile1, switchProfile2, switchProfile3, switchProfile4 })
            {
                // SelectedIndex is zero-based, so the entry "Switch 1" gives SwitchNo 0 and
                // "Switch 2" gives 1.
                profile.SwitchNo = (byte)cbSelectSwitch.SelectedIndex;
                // Assigning the current value back runs the DeviceType setter again, now that
                // SwitchNo has changed.
                profile.DeviceType = profile.DeviceType;
                // The following three calls run in this order after the type has been re-applied,
                // for each of the four profile controls.
                profile.PrimeDefaultSwitchType();
                profile.UpdateDisplayOptions();
                profile.PopulateDefaultActions();
            }
            // Once the dialog is shown, picking a switch while connected starts the same read as
            // the Read button, and that read replaces the values in the controls with the device's
            // values.
            if (Visible && m_Cyvetia.IsConnected())
                cmdDeviceRead_Click(sender, e);
        }

        /// <summary>
        /// Runs from the Cyvetia setter. It gives every profile control the comms object, its
        /// profile number and the version, then sets the button states and clears the dirty flags.
        /// </summary>
        private void SetCyvetia()
        {
            switchProfile1.Cyvetia = m_Cyvetia;
            switchProfile2.Cyvetia = m_Cyvetia;
            switchProfile3.Cyvetia = m_Cyvetia;
            switchProfile4.Cyvetia = m_Cyvetia;
            // These profile numbers repeat the ones set in the constructor.
            switchProfile1.Profile = 0;
            switchProfile2.Profile = 1;
            switchProfile3.Profile = 2;
            switchProfile4.Profile = 3;
            switchProfile1.VersionNumber = m_VersionNumber;
            switchProfile2.VersionNumber = m_VersionNumber;
            switchProfile3.VersionNumber = m_VersionNumber;
            switchProfile4.VersionNumber = m_VersionNumber;
            // The device buttons follow the connection state at the moment Cyvetia is assigned.
            // They are not updated here if it changes later.
            cmdDeviceRead.Enabled = m_Cyvetia.IsConnected();
            cmdSync.Enabled = m_Cyvetia.IsConnected();
            // Called last, so the dirty flags are cleared after all the assignments above. The
            // guarded write steps then stay skipped until something sets the flags again.
            SetAllClean();
        }

        /// <summary>
        /// Builds the designer layout, which starts each profile control with Dirty and
        /// ProfileSequenceDirty set to true and Profile set to 0.
        /// </summary>
        public dlgSwitch()
        {
            InitializeComponent();
            // OK starts enabled, so the file can be saved even without a connection.
            cmdOK.Enabled = true;
            // Gives each tab its profile index 0 to 3, the same index the timers pass to the
            // device calls for that control.
            switchProfile1.Profile = 0;
            switchProfile2.Profile = 1;
            switchProfile3.Profile = 2;
            switchProfile4.Profile = 3;
            // Under Mono the form's scaling misses the controls in the tab pages: each profile
            // control takes the size of its own (scaled) contents.
            foreach (Control profile in new Control[] { switchProfile1, switchProfile2, switchProfile3, switchProfile4 })
                profile.AutoSize = true;
        }

        /// <summary>
        /// Fills the four controls from the stored record. For each profile it sets the targets,
        /// the config, the actions and the profile sequence, then the four switch-wide values, then
        /// that profile's override mode. After the four profiles it loads the two user sequences
        /// and the timing into switchProfile1.
        /// </summary>
        private void ReadFromFile()
        {
            UIHelper ui = new UIHelper();

            RenleLio.CyvetiaSwitchECD ecg;
            RenleLio.CyvetiaSwitchProfile profile;
            RenleLio.CyvetiaSwitchTiming swTiming;
            RenleLio.CyvetiaUserSequence swSeq;
            bool tocreate = true;
            byte switchID;

            // Input
            byte st0_1, st0_2, st0_3, st0_4;
            byte st1_1, st1_2, st1_3, st1_4;
            byte st2_1, st2_2, st2_3, st2_4;
            byte st3_1, st3_2, st3_3, st3_4;
            byte functionType, advancedFunction, ledBrightness, ledMode;
            byte debounce = (byte)0, shortPress = (byte)0, longPressStart = (byte)0, longPressRepeat = (byte)0, releaseDebounce = (byte)0, shortCurcuitTime = (byte)0;
            byte a0, a1, a2, a3;
            byte seq0_1, seq0_2, seq0_3, seq0_4, seq0_Interval;
            byte seq1_1, seq1_2, seq1_3, seq1_4, seq1_Interval;
            byte seq2_1, seq2_2, seq2_3, seq2_4, seq2_Interval;
            byte seq3_1, seq3_2, seq3_3, seq3_4, seq3_Interval;
            byte usrseq0_1, usrseq0_2, usrseq0_3, usrseq0_4, usrseq0_Interval;
            byte usrseq1_1, usrseq1_2, usrseq1_3, usrseq1_4, usrseq1_Interval;
            byte seqOverrideSequenceID = (byte)0;
            byte seqSwitchSequenceTrigger = (byte)0;
            byte enableOnAndUp = (byte)0;
            byte EnhancedToggleReset = (byte)0;
            byte seqOverrideMode0 = (byte)0;
            byte seqOverrideMode1 = (byte)0;
            byte seqOverrideMode2 = (byte)0;
            byte seqOverrideMode3 = (byte)0;

            // The short address is the key of the record; tocreate is passed as true to the
            // lookup.
            switchID = m_Address;
            // Resets the source label, which the device read and the duplicate menu items change.
            txtSource.Text = "Current configuration is from the file";

            // if file does not have key create a new switch otherwise use the 
            // one in the file.
            try
            {
                // If the lookup throws, including when DALILine is null, a new CyvetiaSwitchECD
                // is used instead.
                ecg = (RenleLio.CyvetiaSwitchECD)m_DALILine.GetECGs(switchID, tocreate);
            }
            catch (Exception ee)
            {
                // A record of another type also fails the cast above and ends up here. The fresh
                // record supplies the values shown in the controls, and nothing is added to
                // DALILine at this point.
                ecg = new RenleLio.CyvetiaSwitchECD();
            }

            // These four switch-wide values are read once from the record and given unchanged to
            // all four controls below.
            seqOverrideSequenceID = (byte)ecg.switch_override_sequence;
            seqSwitchSequenceTrigger = (byte)ecg.switch_sequence_trigger;
            enableOnAndUp = (byte)ecg.switch_Enable_ONandUp;
            EnhancedToggleReset = (byte)ecg.switch_Enhanced_Toggle_Reset;

            // Profiles[0] belongs to switchProfile1, and so on up to Profiles[3] for
            // switchProfile4, matching the Profile numbers set in the constructor.
            profile = ecg.Profiles[0];
                st0_1 = profile.SwitchTargets[0].Target;
                st0_2 = profile.SwitchTargets[1].Target;
                st0_3 = profile.SwitchTargets[2].Target;
                st0_4 = profile.SwitchTargets[3].Target;
                // Each profile holds four switch targets, read from indices 0 to 3 and passed in
                // that order.
                switchProfile1.SwitchTargetsSet(st0_1, st0_2, st0_3, st0_4);

                functionType = (byte)profile.functionType;
                advancedFunction = (byte)profile.advancedFunction;
                ledBrightness = (byte)profile.ledBrightness;
                ledMode = (byte)profile.ledMode;
                // The four config values are cast to byte before they reach the control.
                switchProfile1.SwitchConfigSet(functionType, advancedFunction, ledBrightness, ledMode);

                a0 = (byte)profile.Actions[0].Action;
                a1 = (byte)profile.Actions[1].Action;
                a2 = (byte)profile.Actions[2].Action;
                a3 = (byte)profile.Actions[3].Action;
                // The four actions at indices 0 to 3 are passed to the control in index order.
                switchProfile1.SwitchActionsSet(a0, a1, a2, a3);

                swSeq = profile.ProfileSequence;
                // GetSeqence returns the first value, then the interval, then the remaining three.
                // SetProfileSeqence takes them in that same order.
                swSeq.GetSeqence(out seq0_1, out seq0_Interval, out seq0_2, out seq0_3, out seq0_4);
                switchProfile1.SetProfileSeqence(seq0_1, seq0_Interval, seq0_2, seq0_3, seq0_4);


                // The same switch-wide values go to each of the four controls, so every tab shows
                // the same settings.
                switchProfile1.SetOverrideSequenceID(seqOverrideSequenceID);
                switchProfile1.SetSequenceTrigger(seqSwitchSequenceTrigger);
                switchProfile1.SetEnableOnAndUp(enableOnAndUp);
                switchProfile1.SetEnhancedToggleReset(EnhancedToggleReset);

                // The override mode, unlike the values above, is kept per profile.
                seqOverrideMode0 = (byte)profile.SeqOverrideMode;
                switchProfile1.SetOverrideMode(seqOverrideMode0);


                // Profile 1 goes to the second tab, following the same steps as profile 0.
                profile = ecg.Profiles[1];
                st1_1 = profile.SwitchTargets[0].Target;
                st1_2 = profile.SwitchTargets[1].Target;
                st1_3 = profile.SwitchTargets[2].Target;
                st1_4 = profile.SwitchTargets[3].Target;
                switchProfile2.SwitchTargetsSet(st1_1, st1_2, st1_3, st1_4);

                functionType = (byte)profile.functionType;
                advancedFunction = (byte)profile.advancedFunction;
                ledBrightness = (byte)profile.ledBrightness;
                ledMode = (byte)profile.ledMode;
                switchProfile2.SwitchConfigSet(functionType, advancedFunction, ledBrightness, ledMode);
                a0 = (byte)profile.Actions[0].Action;
                a1 = (byte)profile.Actions[1].Action;
                a2 = (byte)profile.Actions[2].Action;
                a3 = (byte)profile.Actions[3].Action;
                switchProfile2.SwitchActionsSet(a0, a1, a2, a3);
                swSeq = profile.ProfileSequence;
                swSeq.GetSeqence(out seq1_1, out seq1_Interval, out seq1_2, out seq1_3, out seq1_4);
                switchProfile2.SetProfileSeqence(seq1_1, seq1_Interval, seq1_2, seq1_3, seq1_4);

                switchProfile2.SetOverrideSequenceID(seqOverrideSequenceID);
                switchProfile2.SetSequenceTrigger(seqSwitchSequenceTrigger);
                switchProfile2.SetEnableOnAndUp(enableOnAndUp);
                switchProfile2.SetEnhancedToggleReset(EnhancedToggleReset);

                seqOverrideMode1 = (byte)profile.SeqOverrideMode;
                switchProfile2.SetOverrideMode(seqOverrideMode1);

                // Profile 2 goes to the third tab.
                profile = ecg.Profiles[2];
                st2_1 = profile.SwitchTargets[0].Target;
                st2_2 = profile.SwitchTargets[1].Target;
                st2_3 = profile.SwitchTargets[2].Target;
                st2_4 = profile.SwitchTargets[3].Target;
                switchProfile3.SwitchTargetsSet(st2_1, st2_2, st2_3, st2_4);

                functionType = (byte)profile.functionType;
                advancedFunction = (byte)profile.advancedFunction;
                ledBrightness = (byte)profile.ledBrightness;
                ledMode = (byte)profile.ledMode;
                switchProfile3.SwitchConfigSet(functionType, advancedFunction, ledBrightness, ledMode);
                a0 = (byte)profile.Actions[0].Action;
                a1 = (byte)profile.Actions[1].Action;
                a2 = (byte)profile.Actions[2].Action;
                a3 = (byte)profile.Actions[3].Action;
                switchProfile3.SwitchActionsSet(a0, a1, a2, a3);
                swSeq = profile.ProfileSequence;
                swSeq.GetSeqence(out seq2_1, out seq2_Interval, out seq2_2, out seq2_3, out seq2_4);
                switchProfile3.SetProfileSeqence(seq2_1, seq2_Interval, seq2_2, seq2_3, seq2_4);

                switchProfile3.SetOverrideSequenceID(seqOverrideSequenceID);
                switchProfile3.SetSequenceTrigger(seqSwitchSequenceTrigger);
                switchProfile3.SetEnableOnAndUp(enableOnAndUp);
                switchProfile3.SetEnhancedToggleReset(EnhancedToggleReset);

                seqOverrideMode2 = (byte)profile.SeqOverrideMode;
                switchProfile3.SetOverrideMode(seqOverrideMode2);

                // Profile 3 goes to the fourth tab.
                profile = ecg.Profiles[3];
                st3_1 = profile.SwitchTargets[0].Target;
                st3_2 = profile.SwitchTargets[1].Target;
                st3_3 = profile.SwitchTargets[2].Target;
                st3_4 = profile.SwitchTargets[3].Target;
                switchProfile4.SwitchTargetsSet(st3_1, st3_2, st3_3, st3_4);

                functionType = (byte)profile.functionType;
                advancedFunction = (byte)profile.advancedFunction;
                ledBrightness = (byte)profile.ledBrightness;
                ledMode = (byte)profile.ledMode;
                switchProfile4.SwitchConfigSet(functionType, advancedFunction, ledBrightness, ledMode);
                a0 = (byte)profile.Actions[0].Action;
                a1 = (byte)profile.Actions[1].Action;
                a2 = (byte)profile.Actions[2].Action;
                a3 = (byte)profile.Actions[3].Action;
                switchProfile4.SwitchActionsSet(a0, a1, a2, a3);
                swSeq = profile.ProfileSequence;
                swSeq.GetSeqence(out seq3_1, out seq3_Interval, out seq3_2, out seq3_3, out seq3_4);
                switchProfile4.SetProfileSeqence(seq3_1, seq3_Interval, seq3_2, seq3_3, seq3_4);

                switchProfile4.SetOverrideSequenceID(seqOverrideSequenceID);
                switchProfile4.SetSequenceTrigger(seqSwitchSequenceTrigger);
                switchProfile4.SetEnableOnAndUp(enableOnAndUp);
                switchProfile4.SetEnhancedToggleReset(EnhancedToggleReset);

                seqOverrideMode3 = (byte)profile.SeqOverrideMode;
                switchProfile4.SetOverrideMode(seqOverrideMode3);

            // Only switchProfile1 holds the two user sequences; the first argument of SetSeqence
            // selects sequence 0 or 1.
            swSeq = ecg.UserSequences[0];
            swSeq.GetSeqence(out usrseq0_1, out usrseq0_Interval, out usrseq0_2, out usrseq0_3, out usrseq0_4);
            switchProfile1.SetSeqence(0, usrseq0_1, usrseq0_Interval, usrseq0_2, usrseq0_3, usrseq0_4);
            swSeq = ecg.UserSequences[1];
            swSeq.GetSeqence(out usrseq1_1, out usrseq1_Interval, out usrseq1_2, out usrseq1_3, out usrseq1_4);
            switchProfile1.SetSeqence(1, usrseq1_1, usrseq1_Interval, usrseq1_2, usrseq1_3, usrseq1_4);

            // The timing block is shared by the whole switch and is shown only through
            // switchProfile1.
            swTiming = ecg.SwitchTiming;
                debounce = swTiming.Debounce;
                shortPress = swTiming.ShortPress;
                longPressStart = swTiming.LongPressStart;
                longPressRepeat = swTiming.LongPressRepeat;
                releaseDebounce = swTiming.ReleaseDebounce;
                shortCurcuitTime = swTiming.ShortCurcuitTime;
                switchProfile1.SwitchTimingSet(debounce, shortPress, longPressStart, longPressRepeat, releaseDebounce, shortCurcuitTime);
        }


        /// <summary>
        /// Mirrors ReadFromFile in reverse. It fetches or creates the record, stamps its identity
        /// fields, copies the values of every control into it and passes it to DALILine with
        /// AddECGs. Both OK and Sync call it before any device write, so the stored record is
        /// updated even when no device is connected.
        /// </summary>
        private void SaveToFile()
        {
            UIHelper ui = new UIHelper();

            RenleLio.CyvetiaSwitchECD ecg;
            RenleLio.CyvetiaSwitchProfile profile;
            RenleLio.CyvetiaSwitchTiming swTiming;
            RenleLio.CyvetiaUserSequence swSeq;
            bool tocreate = true;
            byte switchID;
            byte st0_1, st0_2, st0_3, st0_4;
            byte st1_1, st1_2, st1_3, st1_4;
            byte st2_1, st2_2, st2_3, st2_4;
            byte st3_1, st3_2, st3_3, st3_4;
            byte functionType, advancedFunction, ledBrightness, ledMode;
            byte seq0_1, seq0_2, seq0_3, seq0_4;
            byte seq1_1, seq1_2, seq1_3, seq1_4;
            byte seq2_1, seq2_2, seq2_3, seq2_4;
            byte seq3_1, seq3_2, seq3_3, seq3_4;
            byte usrseq0_1, usrseq0_2, usrseq0_3, usrseq0_4;
            byte usrseq1_1, usrseq1_2, usrseq1_3, usrseq1_4;
            byte atClick0, atClick1, atClick2, atClick3;
            byte debounce = (byte)0, shortPress = (byte)0, longPressStart = (byte)0, longPressRepeat = (byte)0, releaseDebounce = (byte)0, shortCurcuitTime = (byte)0;
            byte snglEvent0, snglEvent1, snglEvent2, snglEvent3;
            byte seq0_Interval, seq1_Interval, seq2_Interval, seq3_Interval;
            byte usrseq0_Interval, usrseq1_Interval;
            byte seqOverrideSequenceID = (byte)0;
            byte seqSwitchSequenceTrigger = (byte)0;
            byte seqOverrideMode;
            byte enableOnAndUp = (byte)0;
            byte EnhancedToggleReset = (byte)0;


            // The same key and lookup as ReadFromFile, so the record that was loaded is the one
            // that gets updated.
            switchID = m_Address;

            // if file does not have key create a new switch otherwise use the 
            // one in the file. 
            try
            {
                ecg = (RenleLio.CyvetiaSwitchECD)m_DALILine.GetECGs(switchID, tocreate);
            }
            catch (Exception ee)
            {
                // When the lookup fails, this fresh record is filled in below and then handed to
                // AddECGs at the end.
                ecg = new RenleLio.CyvetiaSwitchECD();
            }

            // The record is stamped as an extended Cyvetia switch at this address with
            // QueryResult YES, even when it came from the catch branch.
            ecg.Extended = true;
            ecg.DeviceType = RenleLio.DeviceCode.DALI_CYVETIA_SWITCH;
            ecg.Address = m_Address;
            ecg.QueryResult = RenleLio.Queries.YES;
            // And it keeps the identity SensorMain handed in.
            ecg.SerialNumber = SerialNumber;
            // VersionNumber is stored as uint. SwitchCount is cast to byte, so 4 stays 4 and any
            // count above 255 wraps.
            ecg.VersionNumber = (uint)m_VersionNumber;
            ecg.SwitchCount = (byte)SwitchCount;
            ecg.SlaveType = m_SlaveType;

            // Each tab is copied into the profile with the same index: switchProfile1 goes into
            // Profiles[0], and so on.
            profile = ecg.Profiles[0];
            switchProfile1.SwitchTargetsGet(out st0_1, out st0_2, out st0_3, out st0_4);
            profile.SwitchTargets[0].Target = st0_1;
            profile.SwitchTargets[1].Target = st0_2;
            profile.SwitchTargets[2].Target = st0_3;
            profile.SwitchTargets[3].Target = st0_4;
            
            switchProfile1.SwitchConfigGet(out functionType, out advancedFunction, out ledBrightness, out ledMode);
            profile.functionType = functionType;
            profile.advancedFunction = advancedFunction;
            profile.ledBrightness = ledBrightness;
            profile.ledMode = ledMode;
            
            // The four values returned by SwitchActionsGet are stored in Actions[0] to Actions[3]
            // in the order they are returned.
            switchProfile1.SwitchActionsGet(out atClick0, out seq0_1, out seq0_Interval, out snglEvent0);
            profile.Actions[0].Action = atClick0;
            profile.Actions[1].Action = seq0_1;
            profile.Actions[2].Action = seq0_Interval;
            profile.Actions[3].Action = snglEvent0;

            // The four switch-wide values are chained: each control's getter receives the value
            // returned for the previous control, starting from the 0 set above for switchProfile1.
            // The values left after switchProfile4 are written to the record further down.
            seqOverrideSequenceID = switchProfile1.GetOverrideSequenceID(seqOverrideSequenceID);
            seqSwitchSequenceTrigger = switchProfile1.GetSequenceTrigger(seqSwitchSequenceTrigger);
            enableOnAndUp = switchProfile1.GetEnableOnAndUp(enableOnAndUp);
            EnhancedToggleReset = switchProfile1.GetEnhancedToggleReset(EnhancedToggleReset);
            seqOverrideMode = switchProfile1.GetOverrideMode();
            profile.SeqOverrideMode = seqOverrideMode;

            // The same local variables are reused as out targets. The five values land in
            // ProfileSequence in the same positions in which GetProfileSeqence returned them.
            switchProfile1.GetProfileSeqence(out atClick0, out seq0_2, out seq0_Interval, out seq0_3, out seq0_4);
            swSeq = profile.ProfileSequence;
            swSeq.SetSeqence(atClick0, seq0_2, seq0_Interval, seq0_3, seq0_4);

            // Profile 1 is taken from the second tab in the same way.
            profile = ecg.Profiles[1];
            switchProfile2.SwitchTargetsGet(out st1_1, out st1_2, out st1_3, out st1_4);
            profile.SwitchTargets[0].Target = st1_1;
            profile.SwitchTargets[1].Target = st1_2;
            profile.SwitchTargets[2].Target = st1_3;
            profile.SwitchTargets[3].Target = st1_4;
            switchProfile2.SwitchConfigGet(out functionType, out advancedFunction, out ledBrightness, out ledMode);
            profile.functionType = functionType;
            profile.advancedFunction = advancedFunction;
            profile.ledBrightness = ledBrightness;
            profile.ledMode = ledMode;
            switchProfile2.SwitchActionsGet(out atClick1, out seq1_1, out seq1_Interval, out snglEvent1);
            profile.Actions[0].Action = atClick1;
            profile.Actions[1].Action = seq1_1;
            profile.Actions[2].Action = seq1_Interval;
            profile.Actions[3].Action = snglEvent1;
            switchProfile2.GetProfileSeqence(out atClick1, out seq1_2, out seq1_Interval, out seq1_3, out seq1_4);
            swSeq = profile.ProfileSequence;
            swSeq.SetSeqence(atClick1, seq1_2, seq1_Interval, seq1_3, seq1_4);

            seqOverrideSequenceID = switchProfile2.GetOverrideSequenceID(seqOverrideSequenceID);
            seqSwitchSequenceTrigger = switchProfile2.GetSequenceTrigger(seqSwitchSequenceTrigger);
            enableOnAndUp = switchProfile2.GetEnableOnAndUp(enableOnAndUp);
            EnhancedToggleReset = switchProfile2.GetEnhancedToggleReset(EnhancedToggleReset);
            seqOverrideMode = switchProfile2.GetOverrideMode();
            profile.SeqOverrideMode = seqOverrideMode;

            // Profile 2 is taken from the third tab.
            profile = ecg.Profiles[2];
            switchProfile3.SwitchTargetsGet(out st2_1, out st2_2, out st2_3, out st2_4);
            profile.SwitchTargets[0].Target = st2_1;
            profile.SwitchTargets[1].Target = st2_2;
            profile.SwitchTargets[2].Target = st2_3;
            profile.SwitchTargets[3].Target = st2_4;
            switchProfile3.SwitchConfigGet(out functionType, out advancedFunction, out ledBrightness, out ledMode);
            profile.functionType = functionType;
            profile.advancedFunction = advancedFunction;
            profile.ledBrightness = ledBrightness;
            profile.ledMode = ledMode;
            switchProfile3.SwitchActionsGet(out atClick2, out seq2_1, out seq2_Interval, out snglEvent2);
            profile.Actions[0].Action = atClick2;
            profile.Actions[1].Action = seq2_1;
            profile.Actions[2].Action = seq2_Interval;
            profile.Actions[3].Action = snglEvent2;
            switchProfile3.GetProfileSeqence(out atClick2, out seq2_2, out seq2_Interval, out seq2_3, out seq2_4);
            swSeq = profile.ProfileSequence;
            swSeq.SetSeqence(atClick2, seq2_2, seq2_Interval, seq2_3, seq2_4);

            seqOverrideSequenceID = switchProfile3.GetOverrideSequenceID(seqOverrideSequenceID);
            seqSwitchSequenceTrigger = switchProfile3.GetSequenceTrigger(seqSwitchSequenceTrigger);
            enableOnAndUp = switchProfile3.GetEnableOnAndUp(enableOnAndUp);
            EnhancedToggleReset = switchProfile3.GetEnhancedToggleReset(EnhancedToggleReset);
            seqOverrideMode = switchProfile3.GetOverrideMode();
            profile.SeqOverrideMode = seqOverrideMode;

            // Profile 3 is taken from the fourth tab.
            profile = ecg.Profiles[3];
            switchProfile4.SwitchTargetsGet(out st3_1, out st3_2, out st3_3, out st3_4);
            profile.SwitchTargets[0].Target = st3_1;
            profile.SwitchTargets[1].Target = st3_2;
            profile.SwitchTargets[2].Target = st3_3;
            profile.SwitchTargets[3].Target = st3_4;
            switchProfile4.SwitchConfigGet(out functionType, out advancedFunction, out ledBrightness, out ledMode);
            profile.functionType = functionType;
            profile.advancedFunction = advancedFunction;
            profile.ledBrightness = ledBrightness;
            profile.ledMode = ledMode;
            switchProfile4.SwitchActionsGet(out atClick3, out seq3_1, out seq3_Interval, out snglEvent3);
            profile.Actions[0].Action = atClick3;
            profile.Actions[1].Action = seq3_1;
            profile.Actions[2].Action = seq3_Interval;
            profile.Actions[3].Action = snglEvent3;
            switchProfile4.GetProfileSeqence(out atClick3, out seq3_2, out seq3_Interval, out seq3_3, out seq3_4);
            swSeq = profile.ProfileSequence;
            swSeq.SetSeqence(atClick3, seq3_2, seq3_Interval, seq3_3, seq3_4);

            seqOverrideSequenceID = switchProfile4.GetOverrideSequenceID(seqOverrideSequenceID);
            seqSwitchSequenceTrigger = switchProfile4.GetSequenceTrigger(seqSwitchSequenceTrigger);
            enableOnAndUp = switchProfile4.GetEnableOnAndUp(enableOnAndUp);
            EnhancedToggleReset = switchProfile4.GetEnhancedToggleReset(EnhancedToggleReset);
            seqOverrideMode = switchProfile4.GetOverrideMode();
            profile.SeqOverrideMode = seqOverrideMode;

            // Written once, after all four controls have passed their values through the chain
            // above.
            ecg.switch_override_sequence = seqOverrideSequenceID;
            ecg.switch_sequence_trigger = seqSwitchSequenceTrigger;
            ecg.switch_Enable_ONandUp = enableOnAndUp;
            ecg.switch_Enhanced_Toggle_Reset = EnhancedToggleReset;

            // The two user sequences are taken from switchProfile1 only, just as ReadFromFile
            // loads them only there.
            switchProfile1.GetSeqence(0, out usrseq0_1, out usrseq0_Interval, out usrseq0_2, out usrseq0_3, out usrseq0_4);
            swSeq = ecg.UserSequences[0];
            swSeq.SetSeqence(usrseq0_1, usrseq0_Interval, usrseq0_2, usrseq0_3, usrseq0_4);

            switchProfile1.GetSeqence(1, out usrseq1_1, out usrseq1_Interval, out usrseq1_2, out usrseq1_3, out usrseq1_4);
            swSeq = ecg.UserSequences[1];
            swSeq.SetSeqence(usrseq1_1, usrseq1_Interval, usrseq1_2, usrseq1_3, usrseq1_4);

            // The timing is also taken from switchProfile1 alone.
            swTiming = ecg.SwitchTiming;
            switchProfile1.SwitchTimingGet(out debounce, out shortPress, out longPressStart, out longPressRepeat, out releaseDebounce, out shortCurcuitTime);
            swTiming.Debounce = debounce;
            swTiming.ShortPress = shortPress;
            swTiming.LongPressStart = longPressStart;
            swTiming.LongPressRepeat = longPressRepeat;
            swTiming.ReleaseDebounce = releaseDebounce;
            swTiming.ShortCurcuitTime = shortCurcuitTime;

            // The filled record is handed to DALILine, including a record that was created in the
            // catch branch.
            m_DALILine.AddECGs(ecg);

        }


        /// <summary>
        /// Closes without saving anything. The FormClosing handler stops both timers.
        /// </summary>
        private void cmdClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Starts the 26-step read sequence after checking that the device reports the expected
        /// type. The steps themselves run in tmrRead_Tick.
        /// </summary>
        private void cmdDeviceRead_Click(object sender, EventArgs e)
        {
            // The counter is reset before the type check, so it is 0 even when the read is
            // refused.
            m_Pos = 0;
            // The line is inhibited before the query. It is released with InhibitReset either on a
            // type mismatch or in the default case of tmrRead_Tick.
            m_Cyvetia.Inhibit();
            byte[] message;
            byte type;
            // Only a device that reports DALI_CYVETIA_SWITCH at this address is read. Anything
            // else releases the inhibit and leaves the controls unchanged.
            type = m_Cyvetia.QueryEnhancedDeviceType(m_Address, true, out message);
            if (type != RenleLio.DeviceCode.DALI_CYVETIA_SWITCH)
            {
                MessageBox.Show("Could not read a matching device type");
                m_Cyvetia.InhibitReset();
                return;
            }

            // Maximum equals the last numbered case, 26, so the 27th tick reaches the default
            // case.
            pbProgress.Maximum = 26;
            pbProgress.Value = 0;
            // The write timer is stopped before the read timer starts, so only the read sequence
            // advances m_Pos.
            tmrWrite.Enabled = false;
            tmrRead.Enabled = true;
            // OK and Sync stay disabled until the read finishes, so no write can start in the
            // middle of a read. The Read button itself stays enabled.
            cmdOK.Enabled = false;
            cmdSync.Enabled = false;
            m_Cyvetia.Inhibit();
            // Records the current profile before the first tick, which comes 20 ms later.
            m_Profile = m_Cyvetia.ProfileGet(m_Address);
        }

        /// <summary>
        /// Checks the device type, records the current profile and starts the 27-step write
        /// sequence in tmrWrite_Tick. When not connected it does nothing and shows no message.
        /// </summary>
        private void WriteToDevice()
        {
            if (m_Cyvetia.IsConnected())
            {
                m_Cyvetia.Inhibit();
                byte[] message;
                byte type;
                type = m_Cyvetia.QueryEnhancedDeviceType(m_Address, true, out message);
                if (type != RenleLio.DeviceCode.DALI_CYVETIA_SWITCH)
                {
                    MessageBox.Show("Could not read a matching device type");
                    m_Cyvetia.InhibitReset();
                    return;
                }
                // Recorded before any step runs; step 27 sends it back to the device.
                m_Profile = m_Cyvetia.ProfileGet(m_Address);

                // Here the counter is reset only after the type check has passed, unlike in the
                // read.
                m_Pos = 0;
                // Maximum equals the last numbered case, 27, so the 28th tick reaches the default
                // case.
                pbProgress.Maximum = 27;
                pbProgress.Value = 0;
                tmrWrite.Enabled = true;
                tmrRead.Enabled = false;
                txtSource.Text = "Writing to device";
            }
        }

 

        /// <summary>
        /// Reloads the controls from the stored record, overwriting whatever is currently in them.
        /// </summary>
        private void cmdFileRead_Click(object sender, EventArgs e)
        {
            ReadFromFile();
        }
        /// <summary>
        /// Saves the controls into the stored record without any device write.
        /// </summary>
        private void cmdFileWrite_Click(object sender, EventArgs e)
        {
            SaveToFile();
        }

        /// <summary>
        /// Performs one device call per tick; the 20 ms interval comes from the designer. The
        /// counter is advanced first, so each tick runs the next numbered case.
        /// </summary>
        private void tmrRead_Tick(object sender, EventArgs e)
        {
            m_Pos++;
            byte seq_1, seq_2, seq_3, seq_4, seq_Interval;
            byte overrideSequenceID = 0;
            byte trigger = 0;
            byte mode=0;
            byte en=0;
            byte EToggle=0;

            switch (m_Pos)
            {
                // Steps 1 to 12 read targets, config and actions, three per profile (the config
                // first: the switch type primes the action lists). The last argument is the
                // device profile index 0 to 3 that matches the control.
                case 1: switchProfile1.SwitchTargetsReadFromDevice(m_Address, true, 0); break;
                case 2: switchProfile1.SwitchConfigReadFromDevice(m_Address, true, 0); break;
                case 3: switchProfile1.SwitchActionsReadFromDevice(m_Address, true, 0); break;

                case 4: switchProfile2.SwitchTargetsReadFromDevice(m_Address, true, 1); break;
                case 5: switchProfile2.SwitchConfigReadFromDevice(m_Address, true, 1); break;
                case 6: switchProfile2.SwitchActionsReadFromDevice(m_Address, true, 1); break;

                case 7: switchProfile3.SwitchTargetsReadFromDevice(m_Address, true, 2); break;
                case 8: switchProfile3.SwitchConfigReadFromDevice(m_Address, true, 2); break;
                case 9: switchProfile3.SwitchActionsReadFromDevice(m_Address, true, 2); break;

                case 10: switchProfile4.SwitchTargetsReadFromDevice(m_Address, true, 3); break;
                case 11: switchProfile4.SwitchConfigReadFromDevice(m_Address, true, 3); break;
                case 12: switchProfile4.SwitchActionsReadFromDevice(m_Address, true, 3); break;

                // The user sequences read from the device go only to switchProfile1, the same
                // control that holds them in the file.
                case 13: 
                    m_Cyvetia.UserSequenceRead(m_Address, 0, out seq_1, out seq_Interval, out seq_2, out seq_3, out seq_4);
                    switchProfile1.SetSeqence(0, seq_1, seq_Interval, seq_2, seq_3, seq_4);
                    break;
                case 14:
                    m_Cyvetia.UserSequenceRead(m_Address, 1, out seq_1, out seq_Interval, out seq_2, out seq_3, out seq_4);
                    switchProfile1.SetSeqence(1, seq_1, seq_Interval, seq_2, seq_3, seq_4);
                    break;

                case 15:
                    // The second argument is the profile index 0 to 3, matching the tab that
                    // receives the sequence; the third argument is 1 in all four calls.
                    m_Cyvetia.ProfileSequenceRead(m_Address, 0, 1, out seq_1, out seq_Interval, out seq_2, out seq_3, out seq_4);
                    switchProfile1.SetProfileSeqence(seq_1, seq_Interval, seq_2, seq_3, seq_4);
                    break;
                case 16:
                    m_Cyvetia.ProfileSequenceRead(m_Address, 1, 1, out seq_1, out seq_Interval, out seq_2, out seq_3, out seq_4);
                    switchProfile2.SetProfileSeqence(seq_1, seq_Interval, seq_2, seq_3, seq_4);
                    break;
                case 17:
                    m_Cyvetia.ProfileSequenceRead(m_Address, 2, 1, out seq_1, out seq_Interval, out seq_2, out seq_3, out seq_4);
                    switchProfile3.SetProfileSeqence(seq_1, seq_Interval, seq_2, seq_3, seq_4);
                    break;
                case 18:
                    m_Cyvetia.ProfileSequenceRead(m_Address, 3, 1, out seq_1, out seq_Interval, out seq_2, out seq_3, out seq_4);
                    switchProfile4.SetProfileSeqence(seq_1, seq_Interval, seq_2, seq_3, seq_4);
                    break;
                case 19:
                    // These switch-wide values are read once and copied into all four controls, as
                    // in ReadFromFile.
                    overrideSequenceID = m_Cyvetia.SwitchOverrideSequenceRead(m_Address);
                    switchProfile1.SetOverrideSequenceID(overrideSequenceID);
                    switchProfile2.SetOverrideSequenceID(overrideSequenceID);
                    switchProfile3.SetOverrideSequenceID(overrideSequenceID);
                    switchProfile4.SetOverrideSequenceID(overrideSequenceID);
                    break;
                case 20:
                    trigger = m_Cyvetia.SwitchSequenceTriggerRead(m_Address);
                    switchProfile1.SetSequenceTrigger(trigger);
                    switchProfile2.SetSequenceTrigger(trigger);
                    switchProfile3.SetSequenceTrigger(trigger);
                    switchProfile4.SetSequenceTrigger(trigger);
                    break;

                case 21:
                    // Each override mode is read with its own profile index and goes only to the
                    // matching tab.
                    mode = m_Cyvetia.SwitchSequenceOverrideModeRead(m_Address, 0);
                    switchProfile1.SetOverrideMode(mode);
                    break;
                case 22:
                    mode = m_Cyvetia.SwitchSequenceOverrideModeRead(m_Address, 1);
                    switchProfile2.SetOverrideMode(mode);
                    break;
                case 23:
                    mode = m_Cyvetia.SwitchSequenceOverrideModeRead(m_Address, 2);
                    switchProfile3.SetOverrideMode(mode);
                    break;
                case 24:
                    mode = m_Cyvetia.SwitchSequenceOverrideModeRead(m_Address, 3);
                    switchProfile4.SetOverrideMode(mode);
                    break;

                case 25:
                    // Cyvetia is the property, so this is the same object as m_Cyvetia.
                    Cyvetia.SwitchEnableOnandUpRead(m_Address, out en);
                    switchProfile1.SetEnableOnAndUp(en);
                    switchProfile2.SetEnableOnAndUp(en);
                    switchProfile3.SetEnableOnAndUp(en);
                    switchProfile4.SetEnableOnAndUp(en);
                    break;

                case 26:
                    Cyvetia.SwitchEnhancedToggleResetRead(m_Address, out EToggle);
                    switchProfile1.SetEnhancedToggleReset(EToggle);
                    switchProfile2.SetEnhancedToggleReset(EToggle);
                    switchProfile3.SetEnhancedToggleReset(EToggle);
                    switchProfile4.SetEnhancedToggleReset(EToggle);
                    break;

                // Reached on the 27th tick. Setting m_Pos to Maximum (26) makes SetProgress show
                // 0, and OK and Sync are enabled again.
                default: 
                    tmrRead.Enabled = false;
                    cmdOK.Enabled = true;
                    cmdSync.Enabled = true;
                    m_Pos = pbProgress.Maximum;
                    m_Cyvetia.InhibitReset();
                    // Releases the inhibit three times with 200 ms pauses. The pauses block the UI
                    // thread for about 400 ms in total.
                    System.Threading.Thread.Sleep(200);
                    m_Cyvetia.InhibitReset();
                    System.Threading.Thread.Sleep(200);
                    m_Cyvetia.InhibitReset();
                    txtSource.Text = "Current configuration is from the device";
                    break;



            }
            // Runs on every tick, including the last one; step 13 of 26, for example, shows 13.
            SetProgress(m_Pos);
        }

        /// <summary>
        /// Writes to the device one step per tick. Per profile the order is targets, actions,
        /// config, which differs from the read order. Steps 1 to 18 depend on the dirty flags;
        /// steps 19 to 27 always run.
        /// </summary>
        private void tmrWrite_Tick(object sender, EventArgs e)
        {
            m_Pos++;
            byte seq_1, seq_2, seq_3, seq_4, seq_Interval;
            byte seqOverrideSequenceID=0;
            byte seqSwitchSequenceTrigger=0;
            byte SeqOverrideMode=0;
            byte EnableOnandUp = 0;
            byte EnhancedToggleReset = 0;
            switch (m_Pos)
            {
                // A clean profile skips its three steps, but each step still takes a tick and
                // advances m_Pos, so the step numbering stays fixed.
                case 1: if (switchProfile1.Dirty) switchProfile1.SwitchTargetsWriteToDevice(m_Address, true, 0); break;
                case 2: if (switchProfile1.Dirty) switchProfile1.SwitchActionsWriteToDevice(m_Address, true, 0); break;
                case 3: if (switchProfile1.Dirty) switchProfile1.SwitchConfigWriteToDevice(m_Address, true, 0); break;

                case 4: if (switchProfile2.Dirty) switchProfile2.SwitchTargetsWriteToDevice(m_Address, true, 1); break;
                case 5: if (switchProfile2.Dirty) switchProfile2.SwitchActionsWriteToDevice(m_Address, true, 1); break;
                case 6: if (switchProfile2.Dirty) switchProfile2.SwitchConfigWriteToDevice(m_Address, true, 1); break;

                case 7: if (switchProfile3.Dirty) switchProfile3.SwitchTargetsWriteToDevice(m_Address, true, 2); break;
                case 8: if (switchProfile3.Dirty) switchProfile3.SwitchActionsWriteToDevice(m_Address, true, 2); break;
                case 9: if (switchProfile3.Dirty) switchProfile3.SwitchConfigWriteToDevice(m_Address, true, 2); break;

                case 10: if (switchProfile4.Dirty) switchProfile4.SwitchTargetsWriteToDevice(m_Address, true, 3); break;
                case 11: if (switchProfile4.Dirty) switchProfile4.SwitchActionsWriteToDevice(m_Address, true, 3); break;
                case 12: if (switchProfile4.Dirty) switchProfile4.SwitchConfigWriteToDevice(m_Address, true, 3); break;

                // Both user-sequence steps depend on switchProfile1.Dirty alone, because only that
                // control holds the user sequences.
                case 13:
                    if (switchProfile1.Dirty)
                    {
                        switchProfile1.GetSeqence(0, out seq_1, out seq_Interval, out seq_2, out seq_3, out seq_4);
                        m_Cyvetia.UserSequenceWrite(m_Address, 0, seq_1, seq_Interval, seq_2, seq_3, seq_4);
                    }
                    break;
                case 14:
                    if (switchProfile1.Dirty)
                    {
                        switchProfile1.GetSeqence(1, out seq_1, out seq_Interval, out seq_2, out seq_3, out seq_4);
                        m_Cyvetia.UserSequenceWrite(m_Address, 1, seq_1, seq_Interval, seq_2, seq_3, seq_4);
                    }
                    break;

                // Profile sequences depend on their own ProfileSequenceDirty flag, not on Dirty.
                case 15: if (switchProfile1.ProfileSequenceDirty) switchProfile1.SwitchProfileSequenceWriteToDevice(m_Address, true, 0); break;
                case 16: if (switchProfile2.ProfileSequenceDirty) switchProfile2.SwitchProfileSequenceWriteToDevice(m_Address, true, 1); break;
                case 17: if (switchProfile3.ProfileSequenceDirty) switchProfile3.SwitchProfileSequenceWriteToDevice(m_Address, true, 2); break;
                case 18: if (switchProfile4.ProfileSequenceDirty) switchProfile4.SwitchProfileSequenceWriteToDevice(m_Address, true, 3); break;

                // Chained from 0 through the four controls in the same way as SaveToFile, and
                // written to the device as a single value.
                case 19:
                    seqOverrideSequenceID = 0;
                    seqOverrideSequenceID = switchProfile1.GetOverrideSequenceID(seqOverrideSequenceID);
                    seqOverrideSequenceID = switchProfile2.GetOverrideSequenceID(seqOverrideSequenceID);
                    seqOverrideSequenceID = switchProfile3.GetOverrideSequenceID(seqOverrideSequenceID);
                    seqOverrideSequenceID = switchProfile4.GetOverrideSequenceID(seqOverrideSequenceID);
                    m_Cyvetia.SwitchOverrideSequenceWrite(m_Address, seqOverrideSequenceID);
                    break;
                case 20:
                    seqSwitchSequenceTrigger = 0;
                    seqSwitchSequenceTrigger = switchProfile1.GetSequenceTrigger(seqSwitchSequenceTrigger);
                    seqSwitchSequenceTrigger = switchProfile2.GetSequenceTrigger(seqSwitchSequenceTrigger);
                    seqSwitchSequenceTrigger = switchProfile3.GetSequenceTrigger(seqSwitchSequenceTrigger);
                    seqSwitchSequenceTrigger = switchProfile4.GetSequenceTrigger(seqSwitchSequenceTrigger);
                    m_Cyvetia.SwitchSequenceTriggerWrite(m_Address, seqSwitchSequenceTrigger);
                    break;

                // The four override modes are written with no dirty check, each with its own
                // profile index.
                case 21:
                    SeqOverrideMode = switchProfile1.GetOverrideMode();
                    m_Cyvetia.SwitchSequenceOverrideModeWrite(m_Address, 0, SeqOverrideMode);
                    break;
                case 22:
                    SeqOverrideMode = switchProfile2.GetOverrideMode();
                    m_Cyvetia.SwitchSequenceOverrideModeWrite(m_Address, 1, SeqOverrideMode);
                    break;
                case 23:
                    SeqOverrideMode = switchProfile3.GetOverrideMode();
                    m_Cyvetia.SwitchSequenceOverrideModeWrite(m_Address, 2, SeqOverrideMode);
                    break;
                case 24:
                    SeqOverrideMode = switchProfile4.GetOverrideMode();
                    m_Cyvetia.SwitchSequenceOverrideModeWrite(m_Address, 3, SeqOverrideMode);
                    break;

                case 25:
                    // EnableOnandUp starts at 0 and is chained through the four controls before a
                    // single write.
                    EnableOnandUp = switchProfile1.GetEnableOnAndUp(EnableOnandUp);
                    EnableOnandUp = switchProfile2.GetEnableOnAndUp(EnableOnandUp);
                    EnableOnandUp = switchProfile3.GetEnableOnAndUp(EnableOnandUp);
                    EnableOnandUp = switchProfile4.GetEnableOnAndUp(EnableOnandUp);
                    Cyvetia.SwitchEnableOnandUpWrite(m_Address, EnableOnandUp);
                    break;
                case 26:
                    EnhancedToggleReset = switchProfile1.GetEnhancedToggleReset(EnhancedToggleReset);
                    EnhancedToggleReset = switchProfile2.GetEnhancedToggleReset(EnhancedToggleReset);
                    EnhancedToggleReset = switchProfile3.GetEnhancedToggleReset(EnhancedToggleReset);
                    EnhancedToggleReset = switchProfile4.GetEnhancedToggleReset(EnhancedToggleReset);
                    Cyvetia.SwitchEnhancedToggleResetWrite(m_Address, EnhancedToggleReset);
                    break;
                // Sends back the profile that WriteToDevice recorded before the first step.
                case 27:
                    m_Cyvetia.ProfileSet(m_Address, m_Profile);
                    break;

                default: 
                    tmrWrite.Enabled = false;
                    // Setting m_Pos to Maximum (27) makes SetProgress show 0 on this final tick.
                    m_Pos = pbProgress.Maximum;
                    // Releases the inhibit taken in WriteToDevice, three times with 200 ms pauses
                    // on the UI thread. Hide then hands control back to the caller with the write
                    // complete; Close ends the modal dialog with its owner enabled (Mono).
                    m_Cyvetia.InhibitReset();
                    System.Threading.Thread.Sleep(200);
                    m_Cyvetia.InhibitReset();
                    System.Threading.Thread.Sleep(200);
                    m_Cyvetia.InhibitReset();
                    this.Hide();
                    this.Close();
                    break;

            }
            // Runs on every tick. The default case closes the dialog before this call is reached.
            SetProgress(m_Pos);

        }

        /// <summary>
        /// Maps nValue into the range 0 to Maximum-1, the same as nValue % Maximum for values that
        /// are not negative. With Maximum 26: 13 gives remain 0 and shows 13; 26 gives remain 1 and
        /// sub 26, so it shows 0; 53 gives remain 2 and sub 52, so it shows 1.
        /// </summary>
        private void SetProgress(int nValue)
        {
            int lvalue;
            int remain;
            remain = (int)nValue / pbProgress.Maximum;
            if (remain > 0)
            {
                int sub = remain * pbProgress.Maximum;
                lvalue = nValue - sub;
            }
            else
            {
                lvalue = nValue;
            }
            pbProgress.Value = lvalue;
        }


        /// <summary>
        /// The dialog always opens with the stored record. The device is read only through the Read
        /// button or a switch change.
        /// </summary>
        private void dlgSwitch_Load(object sender, EventArgs e)
        {
            ReadFromFile();
        }

        /// <summary>
        /// The controls are always saved to the record first. With nothing dirty, the dialog is
        /// hidden and closed. Otherwise WriteToDevice starts the write when connected, and the
        /// write timer closes the dialog once it finishes; without a connection the dialog closes
        /// after the save alone.
        /// </summary>
        private void cmdOK_Click(object sender, EventArgs e)
        {
            SaveToFile();
            if (!IsAnylDirty())
            {
                this.Hide();
                this.Close();
            }
            WriteToDevice();

            if (!m_Cyvetia.IsConnected())
            {
                this.Hide();
                this.Close();
            }
            // All three device buttons are disabled, so no second read or write can start while
            // the write timer runs.
            cmdOK.Enabled = false;
            cmdSync.Enabled = false;
            cmdDeviceRead.Enabled = false;
        }

        /// <summary>
        /// Saves the record and then marks all eight flags dirty, so every guarded write step runs
        /// and the whole configuration is sent, whether or not anything was edited.
        /// </summary>
        private void cmdSync_Click(object sender, EventArgs e)
        {
            SaveToFile();
            SetAllDirty();
            WriteToDevice();
            if (!m_Cyvetia.IsConnected())
            {
                this.Hide();
                this.Close();
            }
            cmdOK.Enabled = false;
            cmdSync.Enabled = false;
            cmdDeviceRead.Enabled = false;
        }

        /// <summary>
        /// Checks both kinds of flag, because tmrWrite_Tick guards its steps with both. Returns
        /// true at the first flag that is set.
        /// </summary>
        private bool IsAnylDirty()
        {
            if (switchProfile1.Dirty) return true;
            if (switchProfile2.Dirty) return true;
            if (switchProfile3.Dirty) return true;
            if (switchProfile4.Dirty) return true;
            if (switchProfile1.ProfileSequenceDirty) return true;
            if (switchProfile2.ProfileSequenceDirty) return true;
            if (switchProfile3.ProfileSequenceDirty) return true;
            if (switchProfile4.ProfileSequenceDirty) return true;
            return false;
        }

        /// <summary>
        /// Sets all eight flags, so that steps 1 to 18 of the write sequence all run.
        /// </summary>
        private void SetAllDirty()
        {
            switchProfile1.Dirty = true;
            switchProfile2.Dirty = true;
            switchProfile3.Dirty = true;
            switchProfile4.Dirty = true;

            switchProfile1.ProfileSequenceDirty = true;
            switchProfile2.ProfileSequenceDirty = true;
            switchProfile3.ProfileSequenceDirty = true;
            switchProfile4.ProfileSequenceDirty = true;
        }

        /// <summary>
        /// Called when Cyvetia is assigned.
        /// </summary>
        private void SetAllClean()
        {
            // The designer starts all eight flags as true. Clearing them here leaves only later
            // changes to mark a profile as dirty.
            switchProfile1.Dirty = false;
            switchProfile2.Dirty = false;
            switchProfile3.Dirty = false;
            switchProfile4.Dirty = false;

            switchProfile1.ProfileSequenceDirty = false;
            switchProfile2.ProfileSequenceDirty = false;
            switchProfile3.ProfileSequenceDirty = false;
            switchProfile4.ProfileSequenceDirty = false;
        }

        /// <summary>
        /// Copies the targets of profile 0 in the stored record, not any unsaved edits in
        /// switchProfile1, into profiles 1 to 3 of that record, and shows them on all four tabs.
        /// </summary>
        private void mnuSwitchDupTargets_Click(object sender, EventArgs e)
        {
            RenleLio.CyvetiaSwitchProfile profile;
            RenleLio.CyvetiaSwitchECD ecg;
            bool tocreate = true;
            byte st0_1, st0_2, st0_3, st0_4;
            byte switchID;

            switchID = m_Address;
            // Replaces the source label, which otherwise shows whether the values came from the
            // file or the device.
            txtSource.Text = "From File";

            // if file does not have key create a new switch otherwise use the
            // one in the file.
            try
            {
                ecg = (RenleLio.CyvetiaSwitchECD)m_DALILine.GetECGs(switchID, tocreate);
            }
            catch (Exception ee)
            {
                ecg = new RenleLio.CyvetiaSwitchECD();
            }

            // These four targets are the source for the other three profiles.
            profile = ecg.Profiles[0];
            st0_1 = profile.SwitchTargets[0].Target;
            st0_2 = profile.SwitchTargets[1].Target;
            st0_3 = profile.SwitchTargets[2].Target;
            st0_4 = profile.SwitchTargets[3].Target;
            // switchProfile1 is set as well, so its tab shows the stored targets and any unsaved
            // edits to them are lost.
            switchProfile1.SwitchTargetsSet(st0_1, st0_2, st0_3, st0_4);

            profile = ecg.Profiles[1];
            profile.SwitchTargets[0].Target = st0_1;
            profile.SwitchTargets[1].Target = st0_2;
            profile.SwitchTargets[2].Target = st0_3;
            profile.SwitchTargets[3].Target = st0_4;
            switchProfile2.SwitchTargetsSet(st0_1, st0_2, st0_3, st0_4);

            profile = ecg.Profiles[2];
            profile.SwitchTargets[0].Target = st0_1;
            profile.SwitchTargets[1].Target = st0_2;
            profile.SwitchTargets[2].Target = st0_3;
            profile.SwitchTargets[3].Target = st0_4;
            switchProfile3.SwitchTargetsSet(st0_1, st0_2, st0_3, st0_4);

            profile = ecg.Profiles[3];
            profile.SwitchTargets[0].Target = st0_1;
            profile.SwitchTargets[1].Target = st0_2;
            profile.SwitchTargets[2].Target = st0_3;
            profile.SwitchTargets[3].Target = st0_4;
            switchProfile4.SwitchTargetsSet(st0_1, st0_2, st0_3, st0_4);
     
       }

        /// <summary>
        /// Copies the config of profile 0 in the stored record into profiles 1 to 3 of that record
        /// and into tabs 2 to 4. Unlike the targets copy, switchProfile1 is left as it is.
        /// </summary>
        private void mnuSwitchDuplicateConfig_Click(object sender, EventArgs e)
        {
            UIHelper ui = new UIHelper();

            RenleLio.CyvetiaSwitchECD ecg;
            RenleLio.CyvetiaSwitchProfile profile;
            bool tocreate = true;
            byte switchID;
            byte functionType, advancedFunction, ledBrightness, ledMode;

            switchID = m_Address;
            txtSource.Text = "From File";

            // if file does not have key create a new switch otherwise use the 
            // one in the file.
            try
            {
                ecg = (RenleLio.CyvetiaSwitchECD)m_DALILine.GetECGs(switchID, tocreate);
            }
            catch (Exception ee)
            {
                ecg = new RenleLio.CyvetiaSwitchECD();
            }


            // The four config values are read from profile 0 before any profile is changed.
            profile = ecg.Profiles[0];
            functionType = (byte)profile.functionType;
            advancedFunction = (byte)profile.advancedFunction;
            ledBrightness = (byte)profile.ledBrightness;
            ledMode = (byte)profile.ledMode;

            profile = ecg.Profiles[1];
            profile.functionType = functionType;
            profile.advancedFunction = advancedFunction;
            profile.ledBrightness = ledBrightness;
            profile.ledMode = ledMode;
            switchProfile2.SwitchConfigSet(functionType, advancedFunction, ledBrightness, ledMode);

            profile = ecg.Profiles[2];
            profile.functionType = functionType;
            profile.advancedFunction = advancedFunction;
            profile.ledBrightness = ledBrightness;
            profile.ledMode = ledMode;
            switchProfile3.SwitchConfigSet(functionType, advancedFunction, ledBrightness, ledMode);

            profile = ecg.Profiles[3];
            profile.functionType = functionType;
            profile.advancedFunction = advancedFunction;
            profile.ledBrightness = ledBrightness;
            profile.ledMode = ledMode;
            switchProfile4.SwitchConfigSet(functionType, advancedFunction, ledBrightness, ledMode);
        }

        /// <summary>
        /// Stops both timers, so a read or write in progress takes no further step once the dialog
        /// closes, and the default case of that sequence does not run.
        /// </summary>
        private void dlgSwitch_FormClosing(object sender, FormClosingEventArgs e)
        {
            tmrRead.Enabled = false;
            tmrWrite.Enabled = false;
        }
    }
}
