/*
 * Edits the four profiles of one enhanced sensor through per-profile controls and moves the same
 * settings between three places: the line's record, the controls and the device. ForEachControl
 * pushes the address, version and connection to every control, and each control's Dirty flag
 * records whether its profile has changed since the last load. Settings kept once per device are
 * handled apart from the per-profile ones: the occupancy flags and the shared light-level values.
 * Only profile 0's light-level control holds the shared light-level values. ShortAddress, DALILine
 * and Cyvetia must be set before the dialog is shown, because Load reads the record at once.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using RenleLio;

namespace SensorEdit
{
    /// <summary>
    /// The editor of one enhanced sensor, a tab per profile: an occupancy part (SensorControl) for
    /// the sensor and the PIR, a light-level part (PeControl) for the sensor (as its LuxControl)
    /// and the light-level sensor (with its own targets). Load shows the line's record; Read takes
    /// the device's configuration; OK saves the record and, when connected, writes the changed
    /// profiles and the shared flags to the device; Sync writes everything.
    /// </summary>
    public class SensorDialog : Form
    {
        /// <summary>
        /// Sizes the tab set and both control arrays; profile indexes 0 to 3 appear as tabs
        /// "Profile 1" to "Profile 4".
        /// </summary>
        const int PROFILES = 4;

        /// <summary>
        /// Compared with the device's answer in BeginDevice and written into the record by
        /// SaveToFile.
        /// </summary>
        readonly byte m_DeviceType;
        /// <summary>
        /// A slot stays null when the dialog has no occupancy part, so every loop checks it;
        /// m_Pir[0] being null is how the code recognises the light-level-only editor.
        /// </summary>
        readonly SensorControl[] m_Pir = new SensorControl[PROFILES];
        /// <summary>
        /// Null in a PIR-only editor; m_Pe[0] decides whether the shared light-level settings are
        /// read, saved and written at all.
        /// </summary>
        readonly PeControl[] m_Pe = new PeControl[PROFILES];
        readonly Button cmdRead = new Button(), cmdSync = new Button(), cmdOK = new Button();
        /// <summary>
        /// Shows whether the values on screen came from the line file or from the device.
        /// </summary>
        readonly Label txtSource = new Label();
        byte m_Address;
        int m_VersionNumber;
        /// <summary>
        /// Null until Cyvetia is set; IsConnected treats null as not connected.
        /// </summary>
        Comms m_Cyvetia;

        /// <summary>
        /// Protected, so only the subclasses choose the device type and which parts exist.
        /// </summary>
        protected SensorDialog(byte deviceType, bool hasPir, bool hasPe, string title)
        {
            m_DeviceType = deviceType;
            Text = title;
            TabControl tabs = new TabControl();
            Size part = Size.Empty;
            for (byte p = 0; p < PROFILES; p++)
            {
                TabPage page = new TabPage("Profile " + (p + 1));
                // The light-level control is made before the occupancy one so that LuxControl can
                // point at it; in a PIR-only editor LuxControl is set to null.
                if (hasPe)
                {
                    m_Pe[p] = new PeControl();
                    m_Pe[p].Profile = p;
                    // Targets are shown only in the light-level-only editor; the combined sensor
                    // edits its targets in the occupancy control.
                    m_Pe[p].ShowTargets = !hasPir;
                    page.Controls.Add(m_Pe[p]);
                }
                if (hasPir)
                {
                    m_Pir[p] = new SensorControl();
                    m_Pir[p].Profile = p;
                    m_Pir[p].LuxControl = m_Pe[p];
                    page.Controls.Add(m_Pir[p]);
                    // Places the light-level part directly to the right of the occupancy part on
                    // the same page.
                    if (hasPe)
                        m_Pe[p].Left = m_Pir[p].Right;
                }
                // The controls come scaled to the screen's font; the tabs take their size.
                foreach (Control c in page.Controls)
                    part = new Size(Math.Max(part.Width, c.Right), Math.Max(part.Height, c.Bottom));
                tabs.TabPages.Add(page);
            }
            // At least 660 wide: a page 700 wide gives 708, one 500 wide gives 660.
            int width = Math.Max(part.Width + 8, 660);
            // Adds room for the tab headers; the button row starts at this y.
            int bottom = part.Height + 34;
            tabs.SetBounds(0, 0, width, bottom);
            Controls.Add(tabs);

            // Read and Sync sit at the left, each 75 wide; the source label starts after Sync ends
            // at 164.
            AddButton(cmdRead, "Read", 8, bottom, cmdRead_Click);
            AddButton(cmdSync, "Sync", 89, bottom, cmdSync_Click);
            txtSource.BorderStyle = BorderStyle.Fixed3D;
            txtSource.SetBounds(176, bottom + 10, 300, 18);
            Controls.Add(txtSource);
            Button cmdCancel = new Button();
            // OK and Cancel are right-aligned: with width 660, OK is at 496 and Cancel at 577,
            // ending at 652.
            AddButton(cmdOK, "OK", width - 164, bottom, cmdOK_Click);
            // Cancel closes without saving anything; as the CancelButton it also answers Escape.
            AddButton(cmdCancel, "Cancel", width - 83, bottom, (s, e) => Close());
            CancelButton = cmdCancel;
            // Leaves 40 pixels under the tabs for the buttons, which sit 8 below bottom and are 23
            // high.
            ClientSize = new Size(width, bottom + 40);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            // The record is read when the form loads, so DALILine and ShortAddress must already be
            // set.
            Load += (s, e) => ReadFromFile();
        }

        /// <summary>
        /// Every button is 75 by 23, and 8 pixels below the y it is given.
        /// </summary>
        void AddButton(Button button, string text, int x, int y, EventHandler click)
        {
            button.Text = text;
            button.SetBounds(x, y + 8, 75, 23);
            button.Click += click;
            Controls.Add(button);
        }

        public byte ShortAddress
        {
            get { return m_Address; }
            set
            {
                m_Address = value;
                // Keeps the text before the first colon and appends the two-digit address, so
                // "Sensor settings" with address 7 becomes "Sensor settings:07"; setting it again
                // replaces the suffix.
                Text = Text.Split(':')[0] + ":" + value.ToString("00");
                ForEachControl(c => c.ShortAddress = value, c => c.ShortAddress = value);
            }
        }

        public int VersionNumber
        {
            get { return m_VersionNumber; }
            set
            {
                m_VersionNumber = value;
                // The occupancy control takes the value as VersionNumber and the light-level
                // control as Version.
                ForEachControl(c => c.VersionNumber = value, c => c.Version = value);
            }
        }

        /// <summary>Read and Sync are offered only when the line controller is connected.</summary>
        public Comms Cyvetia
        {
            get { return m_Cyvetia; }
            set
            {
                m_Cyvetia = value;
                ForEachControl(c => c.Cyvetia = value, c => c.Cyvetia = value);
                // Read and Sync are enabled only according to the connection state at the moment
                // of assignment; a later connect or disconnect does not update them.
                cmdRead.Enabled = cmdSync.Enabled = IsConnected;
            }
        }

        /// <summary>
        /// The line's records; GetRecord reads from it and SaveToFile adds the edited record back.
        /// </summary>
        public ECGs DALILine { get; set; }

        /// <summary>
        /// Copied into the record on save.
        /// </summary>
        public uint SerialNumber { get; set; }

        bool IsConnected
        {
            get { return m_Cyvetia != null && m_Cyvetia.IsConnected(); }
        }

        /// <summary>
        /// Visits the profiles in order, the occupancy control before the light-level one, and
        /// skips missing parts.
        /// </summary>
        void ForEachControl(Action<SensorControl> pir, Action<PeControl> pe)
        {
            for (int p = 0; p < PROFILES; p++)
            {
                if (m_Pir[p] != null) pir(m_Pir[p]);
                if (m_Pe[p] != null) pe(m_Pe[p]);
            }
        }

        void SetAllDirty(bool dirty)
        {
            ForEachControl(c => c.Dirty = dirty, c => c.Dirty = dirty);
        }

        /// <summary>
        /// A profile counts as changed when either of its parts is dirty; WriteToDevice writes only
        /// such profiles.
        /// </summary>
        bool IsProfileDirty(int p)
        {
            return (m_Pir[p] != null && m_Pir[p].Dirty) || (m_Pe[p] != null && m_Pe[p].Dirty);
        }

        #region Line file
        /// <summary>The record of this address: a sensor record for an occupancy sensor, else a PE record.</summary>
        ECG GetRecord()
        {
            // Any failure of the lookup is treated as no record, and a record of the wrong type is
            // replaced by a new one. An occupancy editor always gets a sensor record and a
            // light-level editor a PE record, so the result is never null. A new record reaches
            // the line only when SaveToFile adds it.
            ECG ecg = null;
            try
            {
                ecg = DALILine.GetECGs(m_Address, true);
            }
            catch (Exception)
            {
            }
            if (m_Pir[0] != null)
                return ecg as CyvetiaSensorECD ?? new CyvetiaSensorECD();
            return ecg as CyvetiaPEECD ?? new CyvetiaPEECD();
        }

        void ReadFromFile()
        {
            ECG ecg = GetRecord();
            // Exactly one of these is non-null: sensor for the sensor and PIR editors, pe for the
            // light-level editor.
            CyvetiaSensorECD sensor = ecg as CyvetiaSensorECD;
            CyvetiaPEECD pe = ecg as CyvetiaPEECD;

            for (int p = 0; p < PROFILES; p++)
            {
                SensorControl sc = m_Pir[p];
                if (sc != null)
                {
                    // The motion flag first: the detection mode is derived from it.
                    sc.SetEnableMotionOn((byte)sensor.sensor_motion_on);
                    // These flags are stored once per record but are shown on every profile's
                    // control.
                    sc.SetEnableSensorPing((byte)sensor.sensor_Ping);
                    sc.SetTriggeredByOthers((byte)sensor.sensor_triggered_by_others);
                    sc.SetSensorLastOn((byte)sensor.sensor_last_on);
                    CyvetiaSensorProfile prof = sensor.Profiles[p];
                    sc.SensorConfigPrime((byte)prof.sensor_mode, (byte)prof.sensor_off_mode, (byte)prof.sensor_on_mode,
                        (byte)prof.sensor_idle_off_time, (byte)prof.sensor_on_lvl, (byte)prof.advancedFunction,
                        (byte)prof.sensor_override_time, (byte)prof.sensor_warnmode);
                    CyvetiaTarget[] t = prof.SensorTargets;
                    sc.SensorTargetsSet(t[0].Target, t[1].Target, t[2].Target, t[3].Target);
                    sc.SensorAdvancedSet((byte)prof.sensor_power_on_mode, (byte)prof.sensor_listen_off_mode,
                        (byte)prof.sensor_listen_on_mode, (byte)prof.sensor_pir_sensitivity,
                        (byte)sensor.sensor_PermmisionMode, 0, (byte)sensor.sensor_PowerOnMode);
                }
                PeControl pc = m_Pe[p];
                if (pc != null)
                {
                    // The combined sensor keeps its light-level profile inside the sensor profile;
                    // the light-level sensor keeps it directly in its PE record.
                    CyvetiaPEProfile peProf = sensor != null ? sensor.Profiles[p].PeProfileSettings : pe.Profiles[p];
                    pc.PESet(sensor != null ? sensor.Profiles[p].sensor_target_lux_hb : peProf.sensor_target_lux_hb);
                    // Only a PE record has light-level targets and enable flags of its own.
                    if (pe != null)
                    {
                        CyvetiaTarget[] t = peProf.PETargets;
                        pc.PETargetsSet(t[0].Target, t[1].Target, t[2].Target, t[3].Target);
                        byte mode;
                        peProf.ExtractFlags(out mode);
                        pc.EnabledFlags = mode;
                    }
                    // Built for every profile from the same record, so each profile's control
                    // receives the same shared values.
                    PeShared shared = new PeShared(ecg);
                    pc.SetEnableLuxFollowing(shared.Following);
                    pc.SetEnableSceneLock(shared.SceneLock);
                    pc.SetEnableTwilight(shared.Twilight);
                    // The shared light-level settings (the four ALLC values, step rate, tolerance,
                    // action time and the twilight levels) are kept once, on profile 0's control,
                    // which is where SaveToFile and WriteToDevice take them from.
                    if (p == 0)
                    {
                        byte r1, r2, r3, r4, step, tolerance, time;
                        int off, on;
                        peProf.Extract(out r1, out r2, out r3, out r4, out step, out tolerance, out time, out off, out on);
                        pc.Prime(r1, r2, r3, r4, step, tolerance, time, shared.TwilightOff, shared.TwilightOn, shared.UsePir);
                    }
                }
            }
            // Filling the controls must not count as an edit; clearing here means only later
            // changes are written to the device.
            SetAllDirty(false);
            txtSource.Text = SwitchConst.TEXT_CONFIG_FILE_ORIGINAL;
        }

        void SaveToFile()
        {
            ECG ecg = GetRecord();
            CyvetiaSensorECD sensor = ecg as CyvetiaSensorECD;
            CyvetiaPEECD pe = ecg as CyvetiaPEECD;
            // Each Get call below receives the value gathered from the profiles before it and
            // returns the value to carry on; the record keeps only the result of the last call.
            byte motion = 0, ping = 0, triggered = 0, lastOn = 0, following = 0, sceneLock = 0, twilight = 0;
            // Starts with zero and false values; it is filled from the controls and stored only
            // when there is a light-level part.
            PeShared shared = new PeShared();

            ecg.Extended = true;
            ecg.DeviceType = m_DeviceType;
            ecg.Address = m_Address;
            // Saving marks the device as found, even when the record was newly created.
            ecg.QueryResult = Queries.YES;
            ecg.SerialNumber = SerialNumber;
            ecg.VersionNumber = (uint)m_VersionNumber;

            for (int p = 0; p < PROFILES; p++)
            {
                SensorControl sc = m_Pir[p];
                if (sc != null)
                {
                    // sensor is non-null here, because an editor with an occupancy part always
                    // gets a sensor record from GetRecord.
                    CyvetiaSensorProfile prof = sensor.Profiles[p];
                    byte mode, idleOff, onMode, idleTime, onLevel, advanced, external, warn;
                    sc.SensorConfigRead(out mode, out idleOff, out onMode, out idleTime, out onLevel, out advanced, out external, out warn);
                    prof.sensor_mode = mode;
                    prof.sensor_off_mode = idleOff;
                    prof.sensor_on_mode = onMode;
                    prof.sensor_idle_off_time = idleTime;
                    prof.sensor_on_lvl = onLevel;
                    prof.advancedFunction = advanced;
                    prof.sensor_override_time = external;
                    prof.sensor_warnmode = warn;
                    byte t1, t2, t3, t4;
                    sc.SensorTargetsGet(out t1, out t2, out t3, out t4);
                    SetTargets(prof.SensorTargets, t1, t2, t3, t4);
                    byte powerOn, receivedOff, receivedOn, sensitivity, permission, pingDelay, powerOnMode;
                    sc.SensorAdvancedGet(out powerOn, out receivedOff, out receivedOn, out sensitivity, out permission, out pingDelay, out powerOnMode);
                    prof.sensor_power_on_mode = powerOn;
                    prof.sensor_listen_off_mode = receivedOff;
                    prof.sensor_listen_on_mode = receivedOn;
                    prof.sensor_pir_sensitivity = sensitivity;
                    // Permission and power-on mode are one value per record, so only profile 0's
                    // control supplies them; the values from the other profiles are dropped.
                    if (p == 0)
                    {
                        sensor.sensor_PermmisionMode = permission;
                        sensor.sensor_PowerOnMode = powerOnMode;
                    }
                    motion = sc.GetEnableMotionOn(motion);
                    ping = sc.GetEnableSensorPing(ping);
                    triggered = sc.GetTriggeredByOthers(triggered);
                    lastOn = sc.GetSensorLastOn(lastOn);
                }
                PeControl pc = m_Pe[p];
                if (pc != null)
                {
                    CyvetiaPEProfile peProf = sensor != null ? sensor.Profiles[p].PeProfileSettings : pe.Profiles[p];
                    float lux;
                    pc.PEGet(out lux);
                    // The combined sensor stores the lux target on its sensor profile, and the
                    // light-level sensor stores it on its PE profile together with that profile's
                    // targets and enable flags.
                    if (sensor != null)
                        sensor.Profiles[p].sensor_target_lux_hb = lux;
                    else
                    {
                        peProf.sensor_target_lux_hb = lux;
                        byte t1, t2, t3, t4;
                        pc.PETargetsGet(out t1, out t2, out t3, out t4);
                        SetTargets(peProf.PETargets, t1, t2, t3, t4);
                        peProf.PrimeFlags(pc.EnabledFlags);
                    }
                    following = pc.GetEnableLuxFollowing(following);
                    sceneLock = pc.GetEnableSceneLock(sceneLock);
                    twilight = pc.GetEnableTwilight(twilight);
                    // The shared settings come from profile 0's control only. The twilight levels
                    // and the PIR choice go both into shared and into profile 0's PE profile.
                    if (p == 0)
                    {
                        byte r1, r2, r3, r4, step, tolerance, time;
                        pc.Extract(out r1, out r2, out r3, out r4, out step, out tolerance, out time,
                            out shared.TwilightOff, out shared.TwilightOn, out shared.UsePir);
                        peProf.Prime(r1, r2, r3, r4, step, tolerance, time, shared.TwilightOff, shared.TwilightOn);
                    }
                }
            }
            // Only a sensor record holds the occupancy flags.
            if (sensor != null)
            {
                sensor.sensor_motion_on = motion;
                sensor.sensor_Ping = ping;
                sensor.sensor_triggered_by_others = triggered;
                sensor.sensor_last_on = lastOn;
            }
            // Without a light-level part, the record's shared light-level fields keep the values
            // it was loaded with.
            if (m_Pe[0] != null)
            {
                shared.Following = following;
                shared.SceneLock = sceneLock;
                shared.Twilight = twilight;
                shared.Store(ecg);
            }
            // The record goes back to the line whether it was found or newly made.
            DALILine.AddECGs(ecg);
        }

        /// <summary>
        /// Each target array must hold at least four entries; they are filled in order.
        /// </summary>
        static void SetTargets(CyvetiaTarget[] targets, byte t1, byte t2, byte t3, byte t4)
        {
            targets[0].Target = t1;
            targets[1].Target = t2;
            targets[2].Target = t3;
            targets[3].Target = t4;
        }

        /// <summary>The light-level settings a sensor record and a PE record both hold once per device.</summary>
        class PeShared
        {
            public byte Following, SceneLock, Twilight;
            public int TwilightOn, TwilightOff;
            public bool UsePir;

            /// <summary>
            /// All fields start at zero or false, for use as an accumulator.
            /// </summary>
            public PeShared()
            {
            }

            /// <summary>
            /// Reads from the sensor record if the record is one, else from the PE record;
            /// GetRecord always supplies one of the two.
            /// </summary>
            public PeShared(ECG ecg)
            {
                CyvetiaSensorECD s = ecg as CyvetiaSensorECD;
                CyvetiaPEECD p = ecg as CyvetiaPEECD;
                Following = (byte)(s != null ? s.sensor_Lux_Following : p.sensor_Lux_Following);
                SceneLock = (byte)(s != null ? s.sensor_PE_OffOnScence : p.sensor_PE_OffOnScence);
                Twilight = (byte)(s != null ? s.sensor_Lux_TwilightEnabled : p.sensor_Lux_TwilightEnabled);
                TwilightOn = s != null ? s.sensor_Lux_TwilightOn : p.sensor_Lux_TwilightOn;
                TwilightOff = s != null ? s.sensor_Lux_TwilightOff : p.sensor_Lux_TwilightOff;
                UsePir = (s != null ? s.sensor_Lux_TwilightUsePir : p.sensor_Lux_TwilightUsePir) != 0;
            }

            /// <summary>
            /// Any record that is not a sensor record is written as a PE record.
            /// </summary>
            public void Store(ECG ecg)
            {
                CyvetiaSensorECD s = ecg as CyvetiaSensorECD;
                CyvetiaPEECD p = ecg as CyvetiaPEECD;
                if (s != null)
                {
                    s.sensor_Lux_Following = Following;
                    s.sensor_PE_OffOnScence = SceneLock;
                    s.sensor_Lux_TwilightEnabled = Twilight;
                    s.sensor_Lux_TwilightOn = TwilightOn;
                    s.sensor_Lux_TwilightOff = TwilightOff;
                    s.sensor_Lux_TwilightUsePir = UsePir ? 1 : 0;
                }
                else
                {
                    p.sensor_Lux_Following = Following;
                    p.sensor_PE_OffOnScence = SceneLock;
                    p.sensor_Lux_TwilightEnabled = Twilight;
                    p.sensor_Lux_TwilightOn = TwilightOn;
                    p.sensor_Lux_TwilightOff = TwilightOff;
                    p.sensor_Lux_TwilightUsePir = UsePir ? 1 : 0;
                }
            }
        }
        #endregion

        #region Device
        /// <summary>
        /// Takes the device with the other devices inhibited, when it answers with this editor's
        /// device type; else says so and returns false.
        /// </summary>
        bool BeginDevice()
        {
            byte[] message;
            // The other devices are inhibited before the type query, and are released again at
            // once when the type does not match, so a failed check leaves nothing inhibited. After
            // success the caller must end with EndDevice.
            m_Cyvetia.Inhibit();
            if (m_Cyvetia.QueryEnhancedDeviceType(m_Address, true, out message) != m_DeviceType)
            {
                m_Cyvetia.InhibitReset();
                MessageBox.Show("Could not read a matching device type");
                return false;
            }
            // The wait cursor stays until EndDevice.
            Cursor = Cursors.WaitCursor;
            return true;
        }

        void EndDevice()
        {
            m_Cyvetia.InhibitReset();
            Cursor = Cursors.Default;
        }

        private void cmdRead_Click(object sender, EventArgs e)
        {
            if (!BeginDevice())
                return;
            try
            {
                // These stay 0 when there is no occupancy part. The flags are read once for the
                // device and then given to every profile's control.
                byte motion = 0, triggered = 0, lastOn = 0, ping = 0;
                if (m_Pir[0] != null)
                {
                    m_Cyvetia.SensorMotionTurnOnRead(m_Address, out motion);
                    m_Cyvetia.SensorTriggeredByOthersRead(m_Address, out triggered);
                    m_Cyvetia.SensorLastOnRead(m_Address, out lastOn);
                    ping = m_Cyvetia.SensorPingRead(m_Address);
                }
                PeShared shared = new PeShared();
                byte r1 = 0, r2 = 0, r3 = 0, r4 = 0, step = 0, tolerance = 0, time = 0;
                if (m_Pe[0] != null)
                {
                    float on, off;
                    shared.Following = m_Cyvetia.PELuxFollowingRead(m_Address);
                    m_Cyvetia.SensorOffOnSceneRead(m_Address, out shared.SceneLock);
                    shared.Twilight = m_Cyvetia.SensorPETwilightEnableRead(m_Address);
                    // Twilight levels come back as float and are truncated to int, so 12.7 is
                    // stored as 12.
                    m_Cyvetia.SensorLuxTwiligthOnRead(m_Address, out on);
                    m_Cyvetia.SensorLuxTwiligthOffRead(m_Address, out off);
                    shared.TwilightOn = (int)on;
                    shared.TwilightOff = (int)off;
                    shared.UsePir = m_Cyvetia.SensorPETwilightPirModeRead(m_Address) != 0;
                    // ALLC registers are numbered 1 to 4 and fill r1 to r4.
                    m_Cyvetia.SensorPEALLCRead(m_Address, 1, out r1);
                    m_Cyvetia.SensorPEALLCRead(m_Address, 2, out r2);
                    m_Cyvetia.SensorPEALLCRead(m_Address, 3, out r3);
                    m_Cyvetia.SensorPEALLCRead(m_Address, 4, out r4);
                    m_Cyvetia.SensorPEStepRateRead(m_Address, out step);
                    m_Cyvetia.SensorPELuxToleranceRead(m_Address, out tolerance);
                    m_Cyvetia.SensorPELightActionTimeRead(m_Address, out time);
                }
                for (byte p = 0; p < PROFILES; p++)
                {
                    SensorControl sc = m_Pir[p];
                    if (sc != null)
                    {
                        // The motion flag first: the detection mode is derived from it.
                        sc.SetEnableMotionOn(motion);
                        sc.SetEnableSensorPing(ping);
                        sc.SetTriggeredByOthers(triggered);
                        sc.SetSensorLastOn(lastOn);
                        // Each control reads its own profile from the device, addressed by the
                        // short address and the profile index.
                        sc.SensorConfigReadFromDevice(m_Address, true, p);
                        sc.SensorTargetsReadFromDevice(m_Address, true, p);
                    }
                    PeControl pc = m_Pe[p];
                    if (pc != null)
                    {
                        // The last argument tells the control whether it is the light-level-only
                        // device; only then are the light-level targets read separately.
                        pc.PEConfigReadFromDevice(m_Address, p, sc == null);
                        if (sc == null)
                            pc.PETargetsReadFromDevice(m_Address, true, p);
                        pc.SetEnableLuxFollowing(shared.Following);
                        pc.SetEnableSceneLock(shared.SceneLock);
                        pc.SetEnableTwilight(shared.Twilight);
                        // The shared light-level settings go to profile 0's control only, as in
                        // ReadFromFile.
                        if (p == 0)
                            pc.Prime(r1, r2, r3, r4, step, tolerance, time, shared.TwilightOff, shared.TwilightOn, shared.UsePir);
                    }
                }
                // Values just taken from the device are unchanged, so no profile is marked dirty.
                SetAllDirty(false);
                txtSource.Text = SwitchConst.TEXT_CONFIG_DEVICE_ORIGINAL;
            }
            catch (ArgumentException ex)
            {
                // A value the device returned that a box of the editor can't take.
                MessageBox.Show("The device holds a setting this editor does not know: " + ex.Message);
            }
            finally
            {
                // Runs after any exception as well, so the line is released and the cursor
                // restored; only ArgumentException is reported here, and any other exception
                // passes on to the caller.
                EndDevice();
            }
        }

        /// <summary>Writes the dirty profiles, then (if any was) the flags and settings shared by all.</summary>
        void WriteToDevice()
        {
            // Without a connection, OK only saves the file. A device-type mismatch also stops the
            // write, after BeginDevice has shown its message.
            if (!IsConnected || !BeginDevice())
                return;
            bool any = false;
            byte motion = 0, triggered = 0, lastOn = 0, ping = 0, following = 0, sceneLock = 0, twilight = 0;
            for (byte p = 0; p < PROFILES; p++)
            {
                SensorControl sc = m_Pir[p];
                PeControl pc = m_Pe[p];
                // Only dirty profiles are written, but the flags below are gathered from every
                // profile's control.
                if (IsProfileDirty(p))
                {
                    any = true;
                    if (sc != null)
                    {
                        sc.SensorConfigWriteToDevice(m_Address, true, p);
                        sc.SensorTargetsWriteToDevice(m_Address, true, p);
                    }
                    if (pc != null)
                    {
                        pc.PEConfigWriteToDevice(m_Address, p, sc == null);
                        if (sc == null)
                            pc.PETargetsWriteToDevice(m_Address, true, p);
                    }
                }
                if (sc != null)
                {
                    motion = sc.GetEnableMotionOn(motion);
                    triggered = sc.GetTriggeredByOthers(triggered);
                    lastOn = sc.GetSensorLastOn(lastOn);
                    ping = sc.GetEnableSensorPing(ping);
                }
                if (pc != null)
                {
                    following = pc.GetEnableLuxFollowing(following);
                    sceneLock = pc.GetEnableSceneLock(sceneLock);
                    twilight = pc.GetEnableTwilight(twilight);
                }
            }
            // The flags and shared settings are written only when at least one profile was
            // written; with no edits nothing reaches the device.
            if (any && m_Pir[0] != null)
            {
                m_Cyvetia.SensorMotionTurnOnWrite(m_Address, motion);
                m_Cyvetia.SensorTriggeredByOthersWrite(m_Address, triggered);
                m_Cyvetia.SensorLastOnWrite(m_Address, lastOn);
                m_Cyvetia.SensorPingWrite(m_Address, ping);
            }
            if (any && m_Pe[0] != null)
            {
                byte r1, r2, r3, r4, step, tolerance, time;
                int off, on;
                bool usePir;
                // The shared light-level settings are taken from profile 0's control, the only one
                // primed with them.
                m_Pe[0].Extract(out r1, out r2, out r3, out r4, out step, out tolerance, out time, out off, out on, out usePir);
                m_Cyvetia.PELuxFollowingWrite(m_Address, following);
                m_Cyvetia.SensorOffOnSceneWrite(m_Address, sceneLock);
                m_Cyvetia.SensorPETwilightEnableWrite(m_Address, twilight);
                m_Cyvetia.SensorLuxTwiligthOnTargetWrite(m_Address, on);
                m_Cyvetia.SensorLuxTwiligthOffTargetWrite(m_Address, off);
                m_Cyvetia.SensorPETwilightPirModeWrite(m_Address, (byte)(usePir ? 1 : 0));
                m_Cyvetia.SensorPEALLCWrite(m_Address, 1, r1);
                m_Cyvetia.SensorPEALLCWrite(m_Address, 2, r2);
                m_Cyvetia.SensorPEALLCWrite(m_Address, 3, r3);
                m_Cyvetia.SensorPEALLCWrite(m_Address, 4, r4);
                m_Cyvetia.SensorPEStepRateWrite(m_Address, step);
                m_Cyvetia.SensorPELuxToleranceWrite(m_Address, tolerance);
                m_Cyvetia.SensorPELightActionTimeWrite(m_Address, time);
            }
            // Ends the inhibit and restores the cursor that BeginDevice set.
            EndDevice();
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            // Saving first keeps the edits in the line file even when the device write is skipped
            // or refused.
            SaveToFile();
            WriteToDevice();
            Close();
        }

        private void cmdSync_Click(object sender, EventArgs e)
        {
            SaveToFile();
            // Marks every profile dirty after saving, so every profile and all shared settings are
            // written to the device, not only the edited ones.
            SetAllDirty(true);
            WriteToDevice();
            Close();
        }
        #endregion
    }

    /// <summary>The occupancy and light-level sensor.</summary>
    public class dlgSensor : SensorDialog
    {
        /// <summary>
        /// The occupancy part uses a sensor record; the light-level part hides its targets.
        /// </summary>
        public dlgSensor() : base(DeviceCode.DALI_CYVETIA_SENSOR, true, true, "Sensor settings")
        {
        }

        /// <summary>The wizard's quick-configuration setting; this editor shows the same either way.</summary>
        public bool Peek { get; set; }
    }

    /// <summary>The occupancy (PIR) sensor.</summary>
    public class dlgPIR : SensorDialog
    {
        /// <summary>
        /// Only the occupancy part is built, so the shared light-level settings are neither saved
        /// nor written.
        /// </summary>
        public dlgPIR() : base(DeviceCode.DALI_CYVETIA_PIR, true, false, "PIR settings")
        {
        }
    }

    /// <summary>The light-level (PE) sensor, with its own targets.</summary>
    public class DlgPe : SensorDialog
    {
        /// <summary>
        /// Only the light-level part is built; it shows its own targets and uses a PE record.
        /// </summary>
        public DlgPe() : base(DeviceCode.DALI_CYVETIA_PE, false, true, "Light level settings")
        {
        }

        /// <summary>
        /// A second name for DALILine; both read and write the same property.
        /// </summary>
        public ECGs DaliLine
        {
            get { return DALILine; }
            set { DALILine = value; }
        }
    }
}
