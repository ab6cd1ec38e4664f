/*
 * Holds the stored settings of a switch device and the pieces its profiles are built from.
 * CyvetiaSwitchECD keeps debounce and press timing values; sensor, sequence, LED and buzzer
 * settings; a CyvetiaSwitchTiming object; four CyvetiaSwitchProfile entries; and two
 * CyvetiaUserSequence entries. Each profile in turn holds four CyvetiaAction entries, four
 * CyvetiaTarget slots and its own CyvetiaUserSequence. Every class here has a copy constructor
 * that its Clone calls, so cloning the device copies the whole tree down to each action and
 * target. The array properties copy the private ArrayLists out and replace their contents, and
 * they are the members XmlSerializer uses for the lists.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
using System.Collections;

namespace RenleLio
{
    public class CyvetiaSwitchECD : ECG
    {
        /// <summary>
        /// Count of profiles the two non-copy constructors create; the Profiles setter accepts any
        /// length.
        /// </summary>
        public const int MAX_PROFILES = 4;

        /// <summary>
        /// Count of user sequences the two non-copy constructors create; the UserSequences setter
        /// accepts any length.
        /// </summary>
        public const int MAX_USER_SEQUENCES = 2;

        [XmlAttribute("DebounceTime")]
        public int DebounceT;

        [XmlAttribute("SpDebounceTime")]
        public int spDebounceT;

        [XmlAttribute("DebounceReleaseTime")]
        public int debounceReleaseT;

        [XmlAttribute("ShortTime")]
        public int shortTime;

        [XmlAttribute("LongPressStart")]
        public int longPressStart;

        [XmlAttribute("LongPressRepeat")]
        public int longPressRepeatRate;

        [XmlAttribute("S_AllcTarget")]
        public int sensor_allc_target;

        [XmlAttribute("S_ComfortTargets")]
        public int sensor_comfort_target;

        /// <summary>
        /// Created in both non-copy constructors and cloned in the copy constructor, which
        /// therefore needs other.SwitchTiming to be non-null.
        /// </summary>
        [XmlElement("CyvetiaSwitchTiming")]
        public CyvetiaSwitchTiming SwitchTiming;

        [XmlAttribute("S_SequenceOverride")]
        public int switch_override_sequence;

        [XmlAttribute("S_SequenceTrigger")]
        public int switch_sequence_trigger;

        [XmlAttribute("S_EnableOnandUP")]
        public int switch_Enable_ONandUp;

        [XmlAttribute("S_EnhancedToggleReset")]
        public int switch_Enhanced_Toggle_Reset;

        [XmlAttribute("S_LedColor")]
        public int switch_LedColor;

        [XmlAttribute("buzzer_BuzzPress")]
        public int buzzer_Press;

        [XmlAttribute("buzzer_BuzzProfile")]
        public int buzzer_Profile;

        [XmlAttribute("buzzer_BuzzVolume")]
        public int buzzer_Volume;

        [XmlAttribute("buzzer_BuzzDim")]
        public int buzzer_Dim;
      
        /// <summary>
        /// Backing stores for Profiles and UserSequences; every constructor creates both lists.
        /// </summary>
        ArrayList listProfiles;
        ArrayList listSequenes;

        public CyvetiaSwitchECD()
        {
            // Only the parameterless constructor sets these five fields. The address constructor
            // leaves all of them at 0, so override and trigger differ by construction path (255
            // against 0), and so does the toggle reset (15 against 0).
            switch_override_sequence = 255;
            switch_sequence_trigger = 255;
            switch_LedColor = 0;
            switch_Enable_ONandUp = 0;
            switch_Enhanced_Toggle_Reset = 15;

            listProfiles = new ArrayList();
            for (int i = 0; i < MAX_PROFILES; i++)
            {
                listProfiles.Add(new CyvetiaSwitchProfile());
            }

            listSequenes = new ArrayList();
            for (int i = 0; i < MAX_USER_SEQUENCES; i++)
            {
                listSequenes.Add(new CyvetiaUserSequence());
            }

            SwitchTiming = new CyvetiaSwitchTiming();
        }

        /// <summary>
        /// Sets the base Address and Extended, then builds the same profile and sequence lists and
        /// the same timing object as the parameterless constructor.
        /// </summary>
        public CyvetiaSwitchECD(byte bAddress, bool bExtended)
        {
            Address = bAddress;
            Extended = bExtended;

            listProfiles = new ArrayList();
            for (int i = 0; i < MAX_PROFILES; i++)
            {
                listProfiles.Add(new CyvetiaSwitchProfile());
            } // for

            listSequenes = new ArrayList();
            for (int i = 0; i < MAX_USER_SEQUENCES; i++)
            {
                listSequenes.Add(new CyvetiaUserSequence());
            }

            SwitchTiming = new CyvetiaSwitchTiming();
        }

        /// <summary>
        /// Deep copy after base(other): scalar fields are copied, while SwitchTiming, each profile
        /// and each user sequence are cloned, so the copy shares no nested object with other.
        /// SlaveType, a base member, is also assigned here.
        /// </summary>
        public CyvetiaSwitchECD(CyvetiaSwitchECD other)
            : base(other)
        {
            this.DebounceT = other.DebounceT;
            this.spDebounceT = other.spDebounceT;
            this.debounceReleaseT = other.debounceReleaseT;
            this.shortTime = other.shortTime;
            this.longPressStart = other.longPressStart;
            this.longPressRepeatRate = other.longPressRepeatRate;
            this.sensor_allc_target = other.sensor_allc_target;
            this.sensor_comfort_target = other.sensor_comfort_target;
            this.SwitchTiming = (CyvetiaSwitchTiming)other.SwitchTiming.Clone();
            this.switch_override_sequence = other.switch_override_sequence;
            this.switch_sequence_trigger = other.switch_sequence_trigger;
            this.switch_LedColor = other.switch_LedColor;
            SlaveType = other.SlaveType;
            this.switch_Enable_ONandUp = other.switch_Enable_ONandUp;
            this.switch_Enhanced_Toggle_Reset = other.switch_Enhanced_Toggle_Reset;

            this.buzzer_Dim = other.buzzer_Dim;
            this.buzzer_Press = other.buzzer_Press;
            this.buzzer_Profile = other.buzzer_Profile;
            this.buzzer_Volume = other.buzzer_Volume;

            listProfiles = new ArrayList();
            foreach (CyvetiaSwitchProfile profile in other.Profiles)
            {
                listProfiles.Add(profile.Clone());
            } // for

            listSequenes = new ArrayList();
            // Iterates other's private list directly instead of going through UserSequences; this
            // visits the same elements without building the extra array.
            foreach (CyvetiaUserSequence userSeq in other.listSequenes)
            {
                listSequenes.Add(userSeq.Clone());
            }
        }
        
        [XmlElement("Profiles")]
        public CyvetiaSwitchProfile [] Profiles
        {
            get
            {
                // Each get returns a new array over the same profile objects, so editing an
                // element's fields edits this device.
                CyvetiaSwitchProfile [] profile = new CyvetiaSwitchProfile[listProfiles.Count];
                listProfiles.CopyTo(profile);
                return profile;
            }

            set
            {
                // Null is ignored and the current profiles stay.
                if (value == null)
                {
                    return;
                }

                CyvetiaSwitchProfile[] profileParam = (CyvetiaSwitchProfile[])value;

                // Clears the list and stores the given references, not copies, so the profile
                // count becomes the input length.
                listProfiles.Clear();
                foreach (CyvetiaSwitchProfile profile in profileParam)
                {
                    listProfiles.Add(profile);
                }
            }
        } //Profiles

        [XmlElement("UserSequences")]
        public CyvetiaUserSequence[] UserSequences
        {
            get
            {
                // Same pattern as Profiles: a fresh array over the shared sequence objects.
                CyvetiaUserSequence[] seq = new CyvetiaUserSequence[listSequenes.Count];
                listSequenes.CopyTo(seq);
                return seq;
            }

            set
            {
                // Null keeps the existing sequences, and any other array replaces them by
                // reference.
                if (value == null)
                {
                    return;
                }

                CyvetiaUserSequence[] seqParam = (CyvetiaUserSequence[])value;

                listSequenes.Clear();
                foreach (CyvetiaUserSequence seq in seqParam)
                {
                    listSequenes.Add(seq);
                }
            }
        } //Sequences

        /// <summary>
        /// Overrides the base Clone, so cloning a device held as ECG still yields a full
        /// CyvetiaSwitchECD with its own profiles and sequences.
        /// </summary>
        public override object Clone()
        {
            return new CyvetiaSwitchECD(this);
        }
    }
    /// <summary>
    /// One switch profile: mode, LED and sequence-override settings, a list of actions, a list of
    /// target slots and a sequence object that belongs only to this profile.
    /// </summary>
    public class CyvetiaSwitchProfile : ICloneable
    {
        public const int MAX_ACTIONS = 4 ;
        /// <summary>
        /// Number of target slots the parameterless constructor creates.
        /// </summary>
        public const int MAX_TARGETS = 4;

        ArrayList listActions;
        ArrayList listSwitchTargets;
        
        [XmlAttribute("FunctionType")]       
         public int functionType;

         [XmlAttribute("LEDBrightness")]       
         public int ledBrightness;

         [XmlAttribute("LEDMode")]       
         public int ledMode;

         [XmlAttribute("AdvFunction")]       
         public int advancedFunction;


         [XmlAttribute("SeqOverrideTime")]
         public int SeqOverrideTime;

         [XmlAttribute("SeqOverrideMode")]
         public int SeqOverrideMode;

         [XmlAttribute("InvertedSensor")]
         public int InvertedSensor;

         /// <summary>
         /// Each profile owns its sequence object. The parameterless constructor sets all five of
         /// its bytes to 255 instead of the CyvetiaUserSequence defaults of 5, 1, 6, 1 and 0, and
         /// the copy constructor clones it.
         /// </summary>
         [XmlElement("ProfileSequence")]        
         public CyvetiaUserSequence ProfileSequence;

         [XmlAttribute("IsPresenceSensor")]
         public bool IsPresenceSensor;

         [XmlAttribute("IsInverted")]
         public bool IsInverted;

        

        public CyvetiaSwitchProfile()
        {
            // InvertedSensor, IsPresenceSensor and IsInverted are not set here, so they stay at 0
            // and false.
            functionType = 2;
            ledBrightness = 255;
            ledMode = 1;
            advancedFunction = 0;
            SeqOverrideTime = 0;
            SeqOverrideMode = 255;            


            listActions = new ArrayList();
            // create the default actions
            listActions.Add(new CyvetiaAction(5));
            listActions.Add(new CyvetiaAction(0));
            listActions.Add(new CyvetiaAction(1));
            listActions.Add(new CyvetiaAction(2));

            listSwitchTargets = new ArrayList();

            // Create the default targes .
            for (int i = 0; i < MAX_TARGETS; i++)
            {
                // CyvetiaTarget(i) gives slot 0 the value 255 and the other three slots 0.
                listSwitchTargets.Add(new CyvetiaTarget(i));
            } // for

            ProfileSequence = new CyvetiaUserSequence();
            ProfileSequence.m_Action01 = 255;
            ProfileSequence.m_Action02 = 255;
            ProfileSequence.m_Action03 = 255;
            ProfileSequence.m_Delay01 = 255;
            ProfileSequence.m_Delay02 = 255;


        } //CyvetiaSwitchProfile

        /// <summary>
        /// ProfileSequence, each action and each target are cloned, so editing the copy leaves
        /// other untouched; the ProfileSequence.Clone call needs other.ProfileSequence to be
        /// non-null.
        /// </summary>
        public CyvetiaSwitchProfile(CyvetiaSwitchProfile other)
        {
            this.functionType = other.functionType;
            this.ledBrightness = other.ledBrightness;
            this.ledMode = other.ledMode;
            this.advancedFunction = other.advancedFunction;
            this.SeqOverrideTime = other.SeqOverrideTime;
            this.SeqOverrideMode = other.SeqOverrideMode;
            this.InvertedSensor = other.InvertedSensor;
            this.ProfileSequence = (CyvetiaUserSequence)other.ProfileSequence.Clone();
            this.IsPresenceSensor = other.IsPresenceSensor;
            this.IsInverted = other.IsInverted;

            listActions = new ArrayList();
            foreach (CyvetiaAction action in other.Actions)
            {
                listActions.Add(action.Clone());
            }

            listSwitchTargets = new ArrayList();
            foreach (CyvetiaTarget target in other.SwitchTargets)
            {
                listSwitchTargets.Add(target.Clone());
            }
        }
        
        [XmlElement("Actions")]
        public CyvetiaAction [] Actions
        {
            get
            {
                // Returns a new array over the same CyvetiaAction objects, so setting Action on an
                // element changes this profile.
                CyvetiaAction[] action = new CyvetiaAction[listActions.Count];
                listActions.CopyTo(action);
                return action;
            }

            set
            {
                // Null keeps the current actions; otherwise the list takes the given references
                // and their count.
                if (value == null)
                {
                    return;
                }

                CyvetiaAction[] actionParam = (CyvetiaAction[])value;

                listActions.Clear();
                foreach (CyvetiaAction action in actionParam)
                {
                    listActions.Add(action);
                }
            }
        } //Actions

        [XmlElement("SwitchTargets")]
        public CyvetiaTarget[] SwitchTargets
        {
            get
            {
                // A fresh array over the shared target objects, the same as Actions.
                CyvetiaTarget[] targets = new CyvetiaTarget[listSwitchTargets.Count];
                listSwitchTargets.CopyTo(targets);
                return targets;
            }

            set
            {
                // Null keeps the current targets; otherwise the list is replaced by reference with
                // any number of targets.
                if (value == null)
                {
                    return;
                }

                CyvetiaTarget[] profileParam = (CyvetiaTarget[])value;

                listSwitchTargets.Clear();
                foreach (CyvetiaTarget target in profileParam)
                {
                    listSwitchTargets.Add(target);
                }
            }
        } //SwitchTargets


        #region ICloneable Members

        public object Clone()
        {
            return new CyvetiaSwitchProfile(this);
        }

        #endregion
    }
    /// <summary>
    /// Wraps a single int action code; the parameterless constructor leaves it at 0.
    /// </summary>
    public class CyvetiaAction : ICloneable
    {
        [XmlAttribute("DALIAction")]       
         private int m_Action;        

         public CyvetiaAction()  {}

         public CyvetiaAction(int Action)
         {
             m_Action = Action;
         }

         public CyvetiaAction(CyvetiaAction other)
         {
             m_Action = other.m_Action;
         }

         public int Action
         {
             get { return m_Action; }
             set { m_Action = value; }
         }

        #region ICloneable Members

        /// <summary>
        /// Copies the code into a new object through the copy constructor.
        /// </summary>
        public object Clone()
        {
            return new CyvetiaAction(this);
        }
        #endregion
    }
    /// <summary>
    /// Wraps a one-byte target code, either set directly through Target or built by SetTarget.
    /// </summary>
    public class CyvetiaTarget : ICloneable
    {
        [XmlAttribute("DALITarget")]
        private byte m_Target;

        public CyvetiaTarget() { }

        /// <summary>
        /// Index-based default: index 0 gives 255, and any other index, negative ones included,
        /// gives 0. Both profile classes call this with their slot index.
        /// </summary>
        public CyvetiaTarget(int i)
        {
            if (i == 0)
            {
                m_Target = 255;
            }
            else
            {
                            
                m_Target = 0;
            }

        }

        public CyvetiaTarget(CyvetiaTarget other)
        {
            m_Target = other.m_Target;
        }


        public byte Target
        {
            get { return m_Target; }
            set { m_Target = value; }
        }

        /// <summary>
        /// Builds the code: addrType 0 gives 254, and any other addrType gives Address * 2, plus
        /// 128 when addrType is 1; an indirect target (bDirect false) then adds 1. For example,
        /// addrType 1 with Address 5 gives 10 + 128 = 138 when direct and 139 when indirect;
        /// addrType 2 with Address 5 gives 11 when indirect; addrType 0 gives 255 when indirect.
        /// </summary>
        public void SetTarget(byte addrType, byte Address, bool bDirect)
        {

            if (addrType == 0)
            {
                m_Target = 254;
            }
            else
            {
                // The cast keeps the low eight bits, so a large Address wraps: 130 * 2 = 260
                // becomes 4. With Address 64 and addrType 1, the += 128 turns 128 into 256, which
                // wraps to 0 in the default unchecked context.
                m_Target = (byte)(Address * 2);
                if (addrType == 1)
                {
                    m_Target += 128;
                }
            }


            // indirect via dapc
            if (!bDirect)
            {
                // Every direct result is even (254, or an even value plus 128 modulo 256), so this
                // +1 makes every indirect result odd and the lowest bit alone records bDirect.
                m_Target = (byte)((m_Target) + 1);
            }


        }
        #region ICloneable Members

        public object Clone()
        {
            return new CyvetiaTarget(this);
        }
        #endregion
    }
}
