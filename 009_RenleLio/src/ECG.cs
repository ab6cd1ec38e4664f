/*
 * Defines device records and the wrappers that write one record to an XML file and read it back.
 * ECG holds the plain attributes shared by every device, and CyvetiaDC0402ECD and CyvetiaSensorECD
 * extend it with arrays of switches, profiles and user sequences. CyvetiaSensorProfile nests
 * targets and light-sensor settings inside each sensor profile. Each template class wraps a single
 * record, writes itself with XmlSerializer in PageHomeSave and returns a fresh instance from
 * PageHomeLoad, so callers must use the returned object. The XmlInclude attributes let the
 * serializer write and rebuild the listed subclasses where a base type is declared.
 */
using System;
using System.Collections;
using System.Xml.Serialization;
using System.IO;



namespace RenleLio
{
    /// <summary>
    /// ECS
    /// </summary>
    [XmlInclude(typeof(CyvetiaSwitchECD)), XmlInclude(typeof(CyvetiaDC0402ECD)), XmlInclude(typeof(CyvetiaSensorECD))]
    public class ECGTemplate
    {
        /// <summary>
        /// The one record this wrapper saves; null until set through ECDItem.
        /// </summary>
        private CyvetiaSwitchECD tempECG;
        /// <summary>
        /// Stream opened by PageHomeLoad; PageHomeSave closes it if one is still held before
        /// writing.
        /// </summary>
        private FileStream m_File;

        public ECGTemplate()
        {
            tempECG = null;
        }

        [XmlElement("ECDtemplate")]
        public CyvetiaSwitchECD ECDItem
        {
            get { return tempECG; }
            set { tempECG = value; }
        }

        /// <summary>
        /// Serializes this whole wrapper to flieName, replacing any existing file because
        /// FileMode.Create truncates it; errors are only printed to the console, and the method
        /// returns normally after a failure.
        /// </summary>
        public void PageHomeSave(string flieName)
        {
            // Closes and forgets any stream still held in m_File before the file is opened for
            // writing; a failure to close is ignored.
            if (m_File != null)
            {
                try
                {
                    m_File.Close();
                    m_File = null;
                }
                catch (Exception) { }
            }

            try
            {
                XmlSerializer obj = new XmlSerializer(typeof(ECGTemplate));
                FileStream fs = new FileStream(flieName, FileMode.Create);
                obj.Serialize(fs, this);
                fs.Close();
            }
            catch (Exception dumpEx)
            {
                Console.WriteLine(dumpEx.Message);
            }
        }

        /// <summary>
        /// Reads a wrapper from fileName and returns it as a new object, leaving this instance's
        /// ECDItem unchanged; any failure, such as a missing file or XML that does not match the
        /// type, yields null.
        /// </summary>
        public ECGTemplate PageHomeLoad(string fileName)
        {           
            try
            {
                XmlSerializer obj = new XmlSerializer(typeof(ECGTemplate));
                m_File = new FileStream(fileName, FileMode.Open);
                ECGTemplate createdECD = (ECGTemplate)obj.Deserialize(m_File);
                m_File.Close();
                return createdECD;
            }
            catch (Exception)
            {
             }

            return null;
        }
    }

    /// <summary>
    /// Wraps one device of any type named in XmlInclude through the base-typed Device property;
    /// XmlRoot gives its files the same ECGTemplate root name that ECGTemplate writes, though the
    /// child element here is Device rather than ECDtemplate.
    /// </summary>
    [XmlInclude(typeof(CyvetiaSwitchECD)), XmlInclude(typeof(CyvetiaDC0402ECD)), XmlInclude(typeof(CyvetiaSensorECD))]
    [XmlRoot("ECGTemplate")]
    public class DeviceTemplate
    {
        private ECG tempECG;
        private FileStream m_File;

        public DeviceTemplate()
        {
            tempECG = null;
        }

        /// <summary>
        /// A subclass stored here is written with an xsi:type attribute so that loading recreates
        /// the same subclass; a subclass not listed in XmlInclude makes Serialize throw, which is
        /// caught and printed.
        /// </summary>
        [XmlElement("Device")]
        public ECG Device
        {
            get { return tempECG; }
            set { tempECG = value; }
        }

        /// <summary>
        /// Same steps as ECGTemplate.PageHomeSave but with a DeviceTemplate serializer; errors
        /// reach only the console.
        /// </summary>
        public void PageHomeSave(string flieName)
        {
            if (m_File != null)
            {
                try
                {
                    m_File.Close();
                    m_File = null;
                }
                catch (Exception) { }
            }

            try
            {
                XmlSerializer obj = new XmlSerializer(typeof(DeviceTemplate));
                FileStream fs = new FileStream(flieName, FileMode.Create);
                obj.Serialize(fs, this);
                fs.Close();
            }
            catch (Exception dumpEx)
            {
                Console.WriteLine(dumpEx.Message);
            }
        }

        /// <summary>
        /// Returns a new DeviceTemplate read from fileName, or null on any failure.
        /// </summary>
        public DeviceTemplate PageHomeLoad(string fileName)
        {
            try
            {
                XmlSerializer obj = new XmlSerializer(typeof(DeviceTemplate));
                m_File = new FileStream(fileName, FileMode.Open);
                DeviceTemplate createdECD = (DeviceTemplate)obj.Deserialize(m_File);
                m_File.Close();
                return createdECD;
            }
            catch (Exception)
            {
            }

            return null;
        }
    }

    /// <summary>
    /// Single-record wrapper for a sensor device, saved under its own ECGSensorTemplate element.
    /// </summary>
    [XmlInclude(typeof(CyvetiaSensorECD))]
    public class ECGSensorTemplate
    {
        private CyvetiaSensorECD tempECG;
        private FileStream m_File;

        public ECGSensorTemplate()
        {
            tempECG = null;
        }

        [XmlElement("ECGSensorTemplate")]
        public CyvetiaSensorECD ECDItem
        {
            get { return tempECG; }
            set { tempECG = value; }
        }

        public void PageHomeSave(string flieName)
        {
            if (m_File != null)
            {
                try
                {
                    m_File.Close();
                    m_File = null;
                }
                catch (Exception) { }
            }

            try
            {
                XmlSerializer obj = new XmlSerializer(typeof(ECGSensorTemplate));
                FileStream fs = new FileStream(flieName, FileMode.Create);
                obj.Serialize(fs, this);
                fs.Close();
            }
            catch (Exception dumpEx)
            {
                Console.WriteLine(dumpEx.Message);
            }
        }

        /// <summary>
        /// Returns a new ECGSensorTemplate read from fileName, or null on any failure.
        /// </summary>
        public ECGSensorTemplate PageHomeLoad(string fileName)
        {
            try
            {
                XmlSerializer obj = new XmlSerializer(typeof(ECGSensorTemplate));
                m_File = new FileStream(fileName, FileMode.Open);
                ECGSensorTemplate createdECD = (ECGSensorTemplate)obj.Deserialize(m_File);
                m_File.Close();
                return createdECD;
            }
            catch (Exception)
            {
            }

            return null;
        }
    }

    /// <summary>
    /// Base record for one device address; its fields are all value types, so MemberwiseClone in
    /// Clone already gives an independent copy of them.
    /// </summary>
    public class ECG
        : ICloneable
    {
        // 00h = single slave 
        // 01h = double slave 
        // 02h = rotary slave 
        // FFh = disabled slave 

        public enum SLAVE_TYPE : int
        {
            SingleSlave = 0,
            DoubleSlave = 1,
            RotarySlave = 2,
            /// <summary>
            /// SlaveType is stored as a byte, so comparing it with these values needs a cast; 255
            /// matches the 0xFF the non-copy constructors put into SlaveType.
            /// </summary>
            Disabled = 255
        }

        /// <summary>
        /// IsDC0402 compares SwitchCount with this, and CyvetiaDC0402ECD sizes its switch array by
        /// it.
        /// </summary>
        public const byte DC0402_SWITCH_COUNT = 4;

        // store below these are the atrributes not the sub class instances.
        // that means copy constructor need not worry abt deep cloning.
        [XmlAttribute("Extended")]
        public bool Extended;

        [XmlAttribute("QueryResult")]
        public byte QueryResult;

        /// <summary>
        /// Used by ECGs.AddECGs and ECGs.GetECGs directly as the list position, so it must be below
        /// the list size.
        /// </summary>
        [XmlAttribute("Address")]
        public byte Address;

        /// <summary>
        /// 0xFF marks an empty slot: ECGs.GetECGStats counts only records whose DeviceType differs
        /// from 255.
        /// </summary>
        [XmlAttribute("DeviceType")]
        public byte DeviceType;

        [XmlAttribute("Version")]
        public byte Version;

        [XmlAttribute("Status")]
        public byte Status;

        [XmlAttribute("Status2")]
        public byte Status2;

        [XmlAttribute("Groups")]
        public ushort Groups;

        [XmlAttribute("SerialNumber")]
        public uint SerialNumber;

        /// <summary>
        /// Stored in XML under the attribute name FirmwareVersion, so saved files depend on that
        /// attribute name rather than on this field name.
        /// </summary>
        [XmlAttribute("FirmwareVersion")]
        public uint VersionNumber;

        [XmlAttribute("ExtendedVersion")]
        public uint ExtendedVersion;

        // for 0402.

        [XmlAttribute("SwitchCount")]
        public byte SwitchCount;

        [XmlAttribute("SlaveType")]
        public byte SlaveType;

        /// <summary>
        /// Parameterless form needed by XmlSerializer; it marks the record empty with DeviceType
        /// 0xFF and sets VersionNumber to 0x0102, which the address constructor leaves at zero.
        /// </summary>
        public ECG()
        {
            DeviceType = 0xFF;
            VersionNumber = 0x0102;
            SlaveType = 0xFF;
            SwitchCount = 0;
        }

        /// <summary>
        /// Builds the empty placeholder that ECGs puts in each slot; bExtended decides which of its
        /// two lists the record belongs to.
        /// </summary>
        public ECG(byte bAddress, bool bExtended)
        {
            Address = bAddress;
            Extended = bExtended;
            DeviceType = 0xFF;
            SlaveType = 0xFF;
            QueryResult = 2; /*none type*/
            SwitchCount = 0;
        }

        /// <summary>
        /// Copies the fields one by one into a plain ECG, so calling it directly on a subclass
        /// keeps only the base fields; subclass copy constructors call it through base(other).
        /// </summary>
        public ECG(ECG other)
        {
            Extended = other.Extended;
            QueryResult = other.QueryResult;
            Address = other.Address;
            DeviceType = other.DeviceType;
            Version = other.Version;
            Status = other.Status;
            Status2 = other.Status2;
            Groups = other.Groups;
            SerialNumber = other.SerialNumber;
            VersionNumber = other.VersionNumber;
            SwitchCount = other.SwitchCount;
            SlaveType = other.SlaveType;
        }

        /// <summary>
        /// True only when SwitchCount is exactly 4, as set by the CyvetiaDC0402ECD constructors;
        /// the base constructors leave 0, and the copy constructor copies it, so a base copy of a
        /// 0402 record still answers true.
        /// </summary>
        public bool IsDC0402()
        {
            return SwitchCount == DC0402_SWITCH_COUNT;
        }

        #region ICloneable Members

        /// <summary>
        /// Copy of the runtime type: value fields are duplicated, while a subclass that does not
        /// override this shares any arrays or lists with the original.
        /// </summary>
        public virtual object Clone()
        {
            return MemberwiseClone();
        }

        #endregion
    }

    #region CYVETIA SWITCH
    /*WORKING CLASSES FOR CYVETIA USER*/
    public class CyvetiaSwitchTiming : ICloneable
    {
        #region Members

        [XmlAttribute("Debounce")]
        public byte Debounce;

        [XmlAttribute("ShortPress")]
        public byte ShortPress;

        [XmlAttribute("LongPressStart")]
        public byte LongPressStart;

        [XmlAttribute("LongPressRepeat")]
        public byte LongPressRepeat;

        [XmlAttribute("ReleaseDebounce")]
        public byte ReleaseDebounce;

        [XmlAttribute("ShortCurcuitTime")]
        public byte ShortCurcuitTime;

        #endregion

        #region Constructor

        public CyvetiaSwitchTiming()
        {
            this.Debounce = 5;
            this.ShortPress = 25;
            this.LongPressStart = 41;
            this.LongPressRepeat = 1;
            this.ReleaseDebounce = 10;
            this.ShortCurcuitTime = 8;
        }

        public CyvetiaSwitchTiming(CyvetiaSwitchTiming other)
        {
            this.Debounce = other.Debounce;
            this.ShortPress = other.ShortPress;
            this.LongPressStart = other.LongPressStart;
            this.LongPressRepeat = other.LongPressRepeat;
            this.ReleaseDebounce = other.ReleaseDebounce;
            this.ShortCurcuitTime = other.ShortCurcuitTime;
        }

        #endregion

        #region ICloneable Members

        /// <summary>
        /// Goes through the copy constructor; with only byte fields the clone shares nothing with
        /// the original.
        /// </summary>
        public object Clone()
        {
            return new CyvetiaSwitchTiming(this);
        }

        #endregion
    }

    #endregion

    #region MECH 0402
    /*FOR 0402*/
    public class CyvetiaDC0402ECD
        : ECG
    {
        /// <summary>
        /// Holds four switch records after either constructor; the Profiles setter can replace it
        /// with an array of any length or with null, and nothing here resizes it back.
        /// </summary>
        private CyvetiaSwitchECD[] _ListOfSwitches;

        /// <summary>
        /// Used by XmlSerializer; SwitchCount becomes 4 so IsDC0402 answers true, and each of the
        /// four slots gets its own new switch. DeviceType, SlaveType and VersionNumber come from
        /// the implicit ECG() call.
        /// </summary>
        public CyvetiaDC0402ECD()
        {
            this.SwitchCount = DC0402_SWITCH_COUNT;
            this._ListOfSwitches = new CyvetiaSwitchECD[DC0402_SWITCH_COUNT];
            for (int i = 0; i < DC0402_SWITCH_COUNT; i++)
            {
                _ListOfSwitches[i] = new CyvetiaSwitchECD();
            }
        }

        /// <summary>
        /// Calls the parameterless base constructor, not ECG(byte, bool), so Address and Extended
        /// are set here and QueryResult stays 0 rather than 2.
        /// </summary>
        public CyvetiaDC0402ECD(byte bAddress, bool bExtended)
        {
            this.SwitchCount = DC0402_SWITCH_COUNT;
            this.Address = bAddress;
            this.Extended = bExtended;
            this._ListOfSwitches = new CyvetiaSwitchECD[DC0402_SWITCH_COUNT];
            for (int i = 0; i < DC0402_SWITCH_COUNT; i++)
            {
                _ListOfSwitches[i] = new CyvetiaSwitchECD();
            }
        }

        /// <summary>
        /// The new array holds the same CyvetiaSwitchECD objects as the source, because CopyTo
        /// copies references: editing a switch through either record changes both, while replacing
        /// an array slot affects only one. If the source has no array, this copy's array stays
        /// null.
        /// </summary>
        public CyvetiaDC0402ECD(CyvetiaDC0402ECD other)
            : base(other)
        {
            if (other._ListOfSwitches != null)
            {
                this._ListOfSwitches = new CyvetiaSwitchECD[other._ListOfSwitches.Length];
                other._ListOfSwitches.CopyTo(this._ListOfSwitches, 0);
            }
        }

        /// <summary>
        /// Written as repeated Switches elements directly inside the device element, with no
        /// wrapping element, because XmlElement is applied to an array.
        /// </summary>
        [XmlElement("Switches")]
        public CyvetiaSwitchECD[] Profiles
        {
            get { return _ListOfSwitches; }
            set { _ListOfSwitches = value; }
        }

        #region ICloneable Members

        /// <summary>
        /// Builds the clone through the copy constructor, so it shares its switch objects with the
        /// original.
        /// </summary>
        public override object Clone()
        {
            return new CyvetiaDC0402ECD(this);
        }

        #endregion
    }

        #endregion

    #region CYVETIA SENSOR
    /// <summary>
    /// Sensor record whose profiles and user sequences live in ArrayLists and are exposed as typed
    /// arrays so XmlSerializer can write and read them with their element types.
    /// </summary>
    public class CyvetiaSensorECD
        : ECG
    {
        #region Class Members
        public const int DefaultModPermmisionMode   = 0;
        public const int DefaultModPowerOnMode      = 0;
        /// <summary>
        /// Number of profiles each constructor creates; a later Profiles assignment can leave a
        /// different count.
        /// </summary>
        public const int MAX_PROFILES = 4;
        public const int MAX_USER_SEQUENCES = 2;

        /// <summary>
        /// Field initializers run before the constructor body and before XmlSerializer applies
        /// attributes, so these values remain only when the XML omits the attribute.
        /// </summary>
        [XmlAttribute("SensorPing")]
        public int sensor_Ping = 0x1;
        
        [XmlAttribute("SensorPowerOnMode")]
        public int sensor_PowerOnMode = 0x1;

        [XmlAttribute("PermissionMode")]
        public int sensor_PermmisionMode = 0xFF;

        [XmlAttribute("DebounceTime")]
        public int  DebounceT;

        [XmlAttribute("SpDebounceTime")]
        public int  spDebounceT;

        [XmlAttribute("DebounceReleaseTime")]
        public int  debounceReleaseT;

        [XmlAttribute("ShortTime")]
        public int shortTime;

        [XmlAttribute("LongPressStart")]
        public int  longPressStart;

        [XmlAttribute("LongPressRepeat")]
        public int  longPressRepeatRate;

        /// <summary>
        /// Written as child elements, not attributes like the neighbouring settings, so changing
        /// the attribute kind changes the file layout.
        /// </summary>
        [XmlElement("S_Enable_Motion_On")]
        public int sensor_motion_on = 0xFF;
        
        [XmlElement("S_triggered_by_others")]
        public int sensor_triggered_by_others = 0xFF;

        [XmlElement("S_last_on")]
        public int sensor_last_on = 0xFF;

        [XmlAttribute("S_AllcTarget")]
        public int sensor_allc_target;

        [XmlAttribute("S_ComfortTargets")]
        public int sensor_comfort_target;

        /// <summary>
        /// The lux defaults 15, 100 and 300 come only from these initializers; neither address nor
        /// parameterless constructor changes them.
        /// </summary>
        [XmlAttribute("S_PE_LuxFollowing")]
        public int sensor_Lux_Following = 15;

        [XmlAttribute("S_PE_Twilight_On")]
        public int sensor_Lux_TwilightOn = 100;

        [XmlAttribute("S_PE_Twilight_Off")]
        public int sensor_Lux_TwilightOff = 300;

        /// <summary>
        /// Nested switch record serialized as a SensorSwitch child element.
        /// </summary>
        [XmlElement("SensorSwitch")]
        public CyvetiaSwitchECD m_SensorSwitch;

        [XmlElement("S_PEOffOnScene")]
        public int sensor_PE_OffOnScence;

        [XmlAttribute("S_PE_Twilight_Enabled")]
        public int sensor_Lux_TwilightEnabled = 0;

        [XmlAttribute("S_PE_Twilight_Use_Pir")]
        public int sensor_Lux_TwilightUsePir = 0;
        #endregion

        /// <summary>
        /// Builds four default profiles, two default user sequences and the nested switch;
        /// XmlSerializer calls this before applying file values, and the Profiles and UserSequences
        /// setters then replace the default lists.
        /// </summary>
        public CyvetiaSensorECD()
        {
            listProfiles = new ArrayList();

            for (int counter = 0; counter < MAX_PROFILES; counter++)
            {
                listProfiles.Add(new CyvetiaSensorProfile());
            }

            listSequenes = new ArrayList();

            for (int counter = 0; counter <MAX_USER_SEQUENCES; counter++)
            {
                listSequenes.Add(new CyvetiaUserSequence());
            }

            m_SensorSwitch= new CyvetiaSwitchECD();
        }

        /// <summary>
        /// Builds the same two lists with Address and Extended set; the implicit base call is
        /// ECG(), so DeviceType is 0xFF and QueryResult stays 0.
        /// </summary>
        public CyvetiaSensorECD(byte bAddress, bool bExtended)
        {
            Address = bAddress;
            Extended = bExtended;
            listProfiles = new ArrayList();

            for (int counter = 0; counter < MAX_PROFILES; counter++)
            {
                  listProfiles.Add(new CyvetiaSensorProfile());
            }

            listSequenes = new ArrayList();

            for (int counter = 0; counter < MAX_USER_SEQUENCES; counter++)
            {
                listSequenes.Add(new CyvetiaUserSequence());
            }
        }

        public CyvetiaSensorECD(CyvetiaSensorECD other)
            : base(other)
        {
            this.DebounceT = other.DebounceT;
            this.spDebounceT = other.spDebounceT;
            this.debounceReleaseT = other.debounceReleaseT;
            this.shortTime = other.shortTime;
            this.longPressStart = other.longPressStart;
            this.longPressRepeatRate = other.longPressRepeatRate;
        }

        /// <summary>
        /// Backing list for Profiles; it receives entries only from the constructors and the
        /// setter.
        /// </summary>
        private ArrayList listProfiles;
        [XmlElement("Profiles")]
        public CyvetiaSensorProfile[] Profiles
        {
            // Returns a new array on every read whose elements are the stored profile objects:
            // editing a profile's fields through it changes this record, but replacing an array
            // element does not. ECGs.SetSensorverrideTime relies on the first behavior.
            get
            {
                CyvetiaSensorProfile[] profileList = new CyvetiaSensorProfile[listProfiles.Count];

                listProfiles.CopyTo(profileList);

                return profileList;
            }
            // Null is ignored and keeps the current profiles; any other array replaces every entry
            // in order, so an array of 2 leaves 2 profiles.
            set
            {
                if (value == null) return;
                CyvetiaSensorProfile[] profileList = (CyvetiaSensorProfile[])value;
                listProfiles.Clear();

                foreach (CyvetiaSensorProfile Obj in profileList)
                    listProfiles.Add(Obj);
            }
        }

        /// <summary>
        /// Backing list for UserSequences, filled by the constructors with MAX_USER_SEQUENCES
        /// entries.
        /// </summary>
        private ArrayList listSequenes;
        [XmlElement("UserSequences")]
        public CyvetiaUserSequence[] UserSequences
        {
            // Same copy-on-read behavior as Profiles: a new array each time holding the stored
            // sequence objects.
            get
            {
                CyvetiaUserSequence[] seqList = new CyvetiaUserSequence[listSequenes.Count];

                listSequenes.CopyTo(seqList);

                return seqList;
            }
            // Null keeps the list as it is; otherwise the list is cleared and refilled from the
            // array in order.
            set
            {
                if (value == null) return;
                CyvetiaUserSequence[] seqList = (CyvetiaUserSequence[])value;
                listSequenes.Clear();

                foreach (CyvetiaUserSequence Obj in seqList)
                    listSequenes.Add(Obj);
            }
        }
    }

    /// <summary>
    /// Settings for one sensor profile: timing and mode values, lux targets, four targets and
    /// nested PE settings.
    /// </summary>
    public class CyvetiaSensorProfile
    {
        public const int DefaultModSensitivity      = 0x2;
        public const int DefaultMSSensitivity       = 0x5;
        
        public const int DefaultModListenOff = 0x3;
        public const int DefaultModListenOn  = 0x5;
        public const int MAX_ACTIONS = 4;
        public const int MAX_TARGETS= 4;
        /// <summary>
        /// Where a field has both an initializer and a constructor assignment, the constructor
        /// value is the one that remains.
        /// </summary>
        [XmlAttribute("AdvFunction")]
        public int advancedFunction;

        [XmlAttribute("S_OverrideTime")]
        public int sensor_override_time = 0x1;
        
        [XmlAttribute("S_PowerOnMode")]
        public int sensor_power_on_mode;
        
        [XmlAttribute("S_IdleOffTime")]
        public int sensor_idle_off_time = 0x14;

        [XmlAttribute("S_OffTime")]
        public int sensor_off_mode = 0x3;

        [XmlAttribute("S_OnMode")]
        public int sensor_on_mode;

        [XmlAttribute("S_On_Level")]
        public int sensor_on_lvl=0xFE;

        [XmlAttribute("S_ListenOffMode")]
        public int sensor_listen_off_mode;

        [XmlAttribute("S_ListenOnMode")]
        public int sensor_listen_on_mode;

        [XmlAttribute("S_PIR_Sensitivity")]
        public int sensor_pir_sensitivity = 0x5;
        
        [XmlAttribute("S_Mode")]
        public int sensor_mode = 0x2;

        [XmlAttribute("S_TargetLuxHB")]
        public float sensor_target_lux_hb;

        [XmlAttribute("S_TargetLuxLB")]
        public int sensor_target_lux_lb;

        [XmlAttribute("S_LUX_Tolerance")]
        public int sensor_lux_tolerance;

        [XmlAttribute("S_LightActionTime")]
        public int sensor_light_action_time;

        [XmlAttribute("S_LightStepTime")]
        public int sensor_light_step_time;

        [XmlAttribute("S_QueryStatus")]
        public int sensor_query_status;

        [XmlAttribute("S_ComfortLevel")]
        public int sensor_comfort_level;

        [XmlAttribute("S_LUX_Range")]
        public int lux_sensor_range;

        [XmlAttribute("S_WARN_MODE")]
        public int sensor_warnmode;

        [XmlElement("S_PE_SETTINGS")]
        public CyvetiaPEProfile PeProfileSettings;


        /// <summary>
        /// Runs after the field initializers, so its values decide the defaults: sensor_off_mode
        /// ends at 16 rather than the initializer's 3, and sensor_idle_off_time at 20, equal to the
        /// initializer's 0x14.
        /// </summary>
        public CyvetiaSensorProfile()
        {
            advancedFunction = 0;
            sensor_override_time = 1;
            sensor_power_on_mode = 0;
            sensor_pir_sensitivity = 5;
            sensor_idle_off_time = 20;
            sensor_off_mode = 16;
            sensor_on_mode = 1;
            sensor_on_lvl = 0xFE;
            sensor_listen_off_mode = 5;
            sensor_listen_on_mode = 2;

            sensor_target_lux_hb = 1000;
            sensor_target_lux_lb = 0;
            sensor_lux_tolerance = 0;
            sensor_light_action_time = 0;
            sensor_light_step_time = 0;
            sensor_query_status = 0;
            sensor_comfort_level = 0;
            sensor_mode = 0x2;
            lux_sensor_range = 0;

            listActions = new ArrayList();
            listActions.Add(new CyvetiaAction());
            listActions.Add(new CyvetiaAction());
            listActions.Add(new CyvetiaAction());
            listActions.Add(new CyvetiaAction());

            listSensorTargets = new ArrayList();
            // Targets are built with the arguments 0 to 3, matching their list positions.
            listSensorTargets.Add(new CyvetiaTarget(0));
            listSensorTargets.Add(new CyvetiaTarget(1));
            listSensorTargets.Add(new CyvetiaTarget(2));
            listSensorTargets.Add(new CyvetiaTarget(3));

            PeProfileSettings = new CyvetiaPEProfile();

        }

        private ArrayList listActions;

        private ArrayList listSensorTargets;
        [XmlElement("SensorTargets")]
        public CyvetiaTarget[] SensorTargets
        {
            // Returns a new array on each read, holding the stored target objects.
            get
            {
                CyvetiaTarget[] targetsFinal = new CyvetiaTarget[listSensorTargets.Count];

                listSensorTargets.CopyTo(targetsFinal);

                return targetsFinal;
            }
            // Null is ignored; otherwise the targets are replaced in array order, so the count may
            // differ from MAX_TARGETS.
            set
            {
                if (value == null) return;
                CyvetiaTarget[] targetList = (CyvetiaTarget[])value;
                listSensorTargets.Clear();

                foreach (CyvetiaTarget Obj1 in targetList)
                    listSensorTargets.Add(Obj1);
            }
        }
    }

    #endregion
}
