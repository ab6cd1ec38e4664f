/*
 * Holds the stored settings of a sensor device: device-wide scene, lux-following and twilight
 * fields, plus four CyvetiaPEProfile entries, each with its own ratio, step, tolerance,
 * action-time, twilight and lux-sensor settings and four CyvetiaTarget slots. Both non-copy
 * constructors of CyvetiaPEECD fill the profile list before any use. The copy constructors walk
 * the whole tree, cloning every profile and, inside it, every target, so a copy shares no profile
 * or target object with its source. Outside code reaches the private ArrayLists only through the
 * public array properties, and those properties are what XmlSerializer reads and writes for the
 * lists.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
using System.Collections;

namespace RenleLio
{
    /// <summary>
    /// Cyvetia PE device data
    /// </summary>
    public class CyvetiaPEECD : ECG
    {
        /// <summary>
        /// Number of profiles the two non-copy constructors create; the Profiles setter does not
        /// enforce it, so an assigned or deserialized array can leave a different count.
        /// </summary>
        public const int MAX_PROFILES = 4;

        /// <summary>
        /// Backing store for Profiles, holding CyvetiaPEProfile objects; every constructor creates
        /// it, so it is never null afterwards.
        /// </summary>
        ArrayList listProfiles ; 

        [XmlElement("S_PEOffOnScene")]
        public int sensor_PE_OffOnScence ;

        /// <summary>
        /// Starts at 0xff and has no XML attribute, so XmlSerializer writes this public field as a
        /// child element named after the field.
        /// </summary>
        public int sensor_last_on = 0xff;

        [XmlAttribute("S_PE_LuxFollowing")]
        public int sensor_Lux_Following = 0x0F;

        [XmlAttribute("S_PE_Twilight_Enabled")]
        public int sensor_Lux_TwilightEnabled;

        /// <summary>
        /// Device-level twilight pair with defaults of 100 and 300, the same values each
        /// CyvetiaPEProfile starts with in m_PE_TwilightOn and m_PE_TwilightOff; nothing shown
        /// keeps the two levels in step.
        /// </summary>
        [XmlAttribute("S_PE_Twilight_On")]
        public int sensor_Lux_TwilightOn = 100;

        [XmlAttribute("S_PE_Twilight_Off")]
        public int sensor_Lux_TwilightOff = 300;

        [XmlAttribute("S_PE_Twilight_Use_Pir")]
        public int sensor_Lux_TwilightUsePir;

 

        /// <summary>
        /// constructor
        /// </summary>
        public CyvetiaPEECD()
        {
            // The list is built here rather than in a field initializer, so each constructor must
            // create it; when XmlSerializer builds the object through this constructor, the four
            // default profiles stay unless the Profiles setter replaces them.
            listProfiles = new ArrayList();
            for (int i=0; i<MAX_PROFILES;i++)
            {
                listProfiles.Add(new CyvetiaPEProfile());
            }
            

        } //CyvetiaPEECD

        /// <summary>
        /// constructor
        /// </summary>
        public CyvetiaPEECD(byte bAddress, bool bExtended)
        {
            // Sets the base class's Address and Extended, then builds the same four default
            // profiles as the parameterless constructor.
            Address = bAddress;
            Extended = bExtended;
            listProfiles = new ArrayList();
            for (int i=0; i<MAX_PROFILES;i++)
            {
                listProfiles.Add(new CyvetiaPEProfile());
            }
            
        } //CyvetiaPEECD

        /// <summary>
        /// Deep copy: base(other) runs first, then the fields below are copied and each profile is
        /// cloned, so edits to the copy's profiles or their targets never reach other.
        /// </summary>
        public CyvetiaPEECD(CyvetiaPEECD other)
            : base(other)
        {
            // The sensor and twilight fields and the profiles are copied here beyond what the
            // base copies.
            sensor_PE_OffOnScence = other.sensor_PE_OffOnScence;
            sensor_last_on = other.sensor_last_on;
            sensor_Lux_Following = other.sensor_Lux_Following;
            sensor_Lux_TwilightEnabled = other.sensor_Lux_TwilightEnabled;
            sensor_Lux_TwilightOn = other.sensor_Lux_TwilightOn;
            sensor_Lux_TwilightOff = other.sensor_Lux_TwilightOff;
            sensor_Lux_TwilightUsePir = other.sensor_Lux_TwilightUsePir;
            // Reading other.Profiles yields a fresh array of other's own profile objects, and each
            // one is cloned here; a null element stored through the setter would throw at the
            // Clone call.
            listProfiles = new ArrayList();
            foreach (CyvetiaPEProfile profile in other.Profiles)
            {
                listProfiles.Add(profile.Clone());
            }
        }

        [XmlElement("Profiles")]
        public CyvetiaPEProfile[] Profiles
        {
            get
            {
                // Each get returns a new array over the same profile objects: changing a profile's
                // fields changes this device, but replacing a slot in the returned array does not.
                CyvetiaPEProfile[] profiles = new CyvetiaPEProfile[listProfiles.Count];
                listProfiles.CopyTo(profiles);
                return profiles;
            }

            set
            {
                // A null assignment is ignored and keeps the current profiles rather than clearing
                // them.
                if (value == null)
                {
                    return;
                }

                CyvetiaPEProfile[] profilParam = (CyvetiaPEProfile[])value;

                // The list is cleared and refilled with the given references, not copies, so its
                // count follows the input: an empty array leaves zero profiles and six elements
                // leave six.
                listProfiles.Clear();
                foreach (CyvetiaPEProfile profile in profilParam)
                {
                    listProfiles.Add(profile);
                }
            }
        } //Profiles

        
    }

    /// <summary>
    /// One profile. The four ratio bytes, step, tolerance, action time and twilight values move as
    /// a group through Prime and Extract; the sensor mode moves separately through PrimeFlags and
    /// ExtractFlags; the remaining lux-sensor fields and the target slots are set directly.
    /// </summary>
    public class CyvetiaPEProfile : ICloneable
    {
        /// <summary>
        /// Number of target slots the parameterless constructor creates; the PETargets setter
        /// accepts an array of any length.
        /// </summary>
        public const int MAX_ACTIONS = 4;

        [XmlAttribute("RatioTarget1")]
        public byte m_RatioTarget1;

        [XmlAttribute("RatioTarget2")]
        public byte m_RatioTarget2;

        [XmlAttribute("RatioTarget3")]
        public byte m_RatioTarget3;

        [XmlAttribute("RatioTarget4")]
        public byte m_RatioTarget4;


        [XmlAttribute("PEStep")]        
        public byte m_PE_Step;

        [XmlAttribute("Tolerance")]
        public byte m_PE_Tolerance = 1; // in percent  default= 1%

        [XmlAttribute("ActionTime")]
        public byte m_PE_ActionTime = 30; // slow default = 30
                
        [XmlAttribute("TwilightOff")]
        public int m_PE_TwilightOff = 300;

        [XmlAttribute("TwilightOn")]
        public int m_PE_TwilightOn = 100;

        ArrayList listPETargets;

        [XmlElement("PETargets")]
        public CyvetiaTarget[] PETargets
        {
            get
            {
                // Returns a new array each call but the same CyvetiaTarget objects, so setting
                // Target on an element changes this profile.
                CyvetiaTarget[] PETarget = new CyvetiaTarget[listPETargets.Count];
                listPETargets.CopyTo(PETarget);
                return PETarget;
            }

            set
            {
                // Null leaves the existing targets in place; any other array replaces them by
                // reference.
                if (value == null)
                {
                    return;
                }

                CyvetiaTarget[] targetParam = (CyvetiaTarget[])value;

                listPETargets.Clear();
                foreach (CyvetiaTarget entry in targetParam)
                {
                    listPETargets.Add(entry);
                }
            }
        }

        /// <summary>
        /// Stored as int but passed as a byte by PrimeFlags and ExtractFlags.
        /// </summary>
        [XmlAttribute("S_Mode")]
        public int _sensor_mode = 2; //no pe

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

        public CyvetiaPEProfile()
        {
            // These assignments repeat the values the field initializers already give; m_PE_Step
            // gets its default of 4 only here.
            m_RatioTarget1 = 0;
            m_RatioTarget2 = 0;
            m_RatioTarget3 = 0;
            m_RatioTarget4 = 0;
            m_PE_Step = 4; // 0-7  medium
            m_PE_Tolerance = 1; // in percent  default= 1%
            m_PE_ActionTime = 30; // slow default = 30
            m_PE_TwilightOn = 100;
            m_PE_TwilightOff = 300;

            listPETargets = new ArrayList();
            // One target slot per action index, so the first slot gets 255 and the rest 0 through
            // CyvetiaTarget(int).
            for (int i = 0; i < MAX_ACTIONS; i++)
            {
                listPETargets.Add(new CyvetiaTarget(i));
            }


        } //CyvetiaPEProfile

        public CyvetiaPEProfile(CyvetiaPEProfile other)
        {
            // The ratio, step, tolerance, action-time and twilight fields, the sensor mode, the
            // sensor settings and the targets are copied.
            m_RatioTarget1 = other.m_RatioTarget1;
            m_RatioTarget2 = other.m_RatioTarget2;
            m_RatioTarget3 = other.m_RatioTarget3;
            m_RatioTarget4 = other.m_RatioTarget4;
            m_PE_Step = other.m_PE_Step;
            m_PE_Tolerance = other.m_PE_Tolerance;
            m_PE_ActionTime = other.m_PE_ActionTime;
            m_PE_TwilightOff = other.m_PE_TwilightOff;
            m_PE_TwilightOn = other.m_PE_TwilightOn;
            _sensor_mode = other._sensor_mode;
            sensor_target_lux_hb = other.sensor_target_lux_hb;
            sensor_target_lux_lb = other.sensor_target_lux_lb;
            sensor_lux_tolerance = other.sensor_lux_tolerance;
            sensor_light_action_time = other.sensor_light_action_time;
            sensor_light_step_time = other.sensor_light_step_time;
            sensor_query_status = other.sensor_query_status;
            sensor_comfort_level = other.sensor_comfort_level;
            lux_sensor_range = other.lux_sensor_range;

            // Each target is cloned rather than shared, so changing a copy's targets leaves other
            // untouched.
            listPETargets = new ArrayList();
            foreach (CyvetiaTarget target in other.PETargets)
            {
                listPETargets.Add(target.Clone());
            }
        }



        /// <summary>
        /// Writes the nine grouped values in one call and is the inverse of Extract: priming with
        /// 10, 20, 30, 40, 4, 1, 30, 300, 100 and then extracting returns those same nine values.
        /// The twilight pair is passed Off before On. The sensor mode, the other sensor fields and
        /// the targets are not touched.
        /// </summary>
        public void Prime(byte Target1, byte Target2, byte Target3, byte Target4
                            , byte btStep, byte btTolerance, byte btActionTime, int TwilightOff, int TwilightOn)
        {
            m_RatioTarget1 = Target1;
            m_RatioTarget2 = Target2;
            m_RatioTarget3 = Target3;
            m_RatioTarget4 = Target4;
            m_PE_Step = btStep;
            m_PE_Tolerance = btTolerance;
            m_PE_ActionTime = btActionTime;
            m_PE_TwilightOff = TwilightOff;
            m_PE_TwilightOn = TwilightOn;

        }

        /// <summary>
        /// Reads back exactly the fields Prime writes, in the same argument order.
        /// </summary>
        public void Extract(out byte Target1, out byte Target2, out byte Target3, out byte Target4
                            , out byte btStep, out byte btTolerance, out byte btActionTime, out int TwilightOff, out int TwilightOn)
        {
            Target1 = m_RatioTarget1;
            Target2 = m_RatioTarget2;
            Target3 = m_RatioTarget3;
            Target4 = m_RatioTarget4;
            btStep = m_PE_Step;
            btTolerance = m_PE_Tolerance;
            btActionTime = m_PE_ActionTime;
            TwilightOff = m_PE_TwilightOff;
            TwilightOn = m_PE_TwilightOn;
        }

        /// <summary>
        /// The byte widens to int, so any value from 0 to 255 is stored unchanged.
        /// </summary>
        public void PrimeFlags(byte sensorMode)
        {
            _sensor_mode = sensorMode;
        }

        /// <summary>
        /// The cast keeps only the low eight bits: a stored 2 returns 2, and a stored 258 also
        /// returns 2.
        /// </summary>
        public void ExtractFlags(out byte sensorMode)
        {
            sensorMode = (byte)_sensor_mode;
        }

        #region ICloneable Members

        /// <summary>
        /// Delegates to the copy constructor and returns object, so callers cast the result back to
        /// CyvetiaPEProfile.
        /// </summary>
        public object Clone()
        {
            return new CyvetiaPEProfile(this);
        }

        #endregion
    } //CyvetiaPEProfile
}
