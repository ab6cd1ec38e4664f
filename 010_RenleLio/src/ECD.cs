/*
 * Holds the settings of up to 64 plain and 64 extended devices as lists of ECG entries, and saves
 * and loads them, or a single switch or sensor template, as XML files through XmlSerializer. ECGs
 * keeps two ArrayLists in which an entry's index equals its Address. Its constructor and Reset
 * methods fill both lists with placeholder ECG objects whose DeviceType 0xFF marks an empty slot,
 * and AddECGs and GetECGs read and replace slots by that index. The array properties copy each
 * list out for serialization and refill it on load. The XmlInclude attributes let the serializer
 * write and read CyvetiaSwitchECD, CyvetiaDC0402ECD and CyvetiaSensorECD objects in place of base
 * entries, and their constructors fill profile, action, target and sequence lists with default
 * entries.
 */
using System;
using System.Collections;
using System.Xml;
using System.Xml.Serialization;
using System.IO;

namespace RenleLio
{
	/// <summary>
	/// Root object of the device XML file; XmlSerializer needs its public parameterless constructor
	/// and public array properties, and the XmlInclude list names every ECG subclass that may
	/// appear in either list.
	/// </summary>
	[XmlInclude(typeof(CyvetiaSwitchECD)), XmlInclude(typeof(CyvetiaDC0402ECD)), XmlInclude(typeof(CyvetiaSensorECD))]
	public class ECGs
	{



		//////////////////////////////////////////////////////////////////////////

		private const int MAX_DEVICES = 64;

		//////////////////////////////////////////////////////////////////////////
		private FileStream m_File;
		/// <summary>
		/// Plain entries, one per address 0 to 63 after a reset; GetECGStats reads exactly the
		/// first MAX_DEVICES of them.
		/// </summary>
		private ArrayList listECGs;
		/// <summary>
		/// Extended entries, chosen over listECGs by the Extended flag in AddECGs and GetECGs;
		/// FindControllingSwitch and SetSensorverrideTime search only this list.
		/// </summary>
		private ArrayList listECDs;
		//////////////////////////////////////////////////////////////////////////
		public ECGs()
		{
			// Both lists start full so that access by address works before any file is loaded.
			ResetECDList();
			ResetECGList();
		}
		public void ResetECDList()
		{
			listECDs = new ArrayList();
			// Add 64 extended ECG entries to array list
			for (byte bCount = 0; bCount < MAX_DEVICES; bCount ++) 
			{
				// Each slot gets Address equal to its index and Extended set, so
				// listECDs[n].Address == n, which AddECGs and GetECGs depend on.
				ECG newECG = new ECG(bCount, true);
				listECDs.Add(newECG);
			}	
		}

		public void ResetECGList()
		{
			listECGs = new ArrayList();
			// Add 64 ECG entries to array list
			for (byte bCount = 0; bCount < MAX_DEVICES; bCount ++) 
			{
				// Same layout as ResetECDList but with Extended false; a new list replaces the old
				// one, so objects taken earlier from GetECGs no longer belong to it.
				ECG newECG = new ECG(bCount, false);
				listECGs.Add(newECG);
			}	
		}

		[XmlElement("ECGList")]
		public ECG [] ECGList
		{
			// Returns a new array on each call, but its elements are the stored ECG objects, so
			// editing an element edits the list while replacing an array slot does not.
			get 
			{
				ECG [] listArrayProfiles = new ECG[listECGs.Count];
				listECGs.CopyTo(listArrayProfiles);
				return listArrayProfiles;
			}
			set 
			{
				// A null value leaves the current entries in place; otherwise the list takes the
				// given entries in order, whatever their number, so after a load the
				// index-equals-address layout holds only if the file kept it.
				if(value == null) return; 
				ECG [] listArrayProfiles = (ECG [])value; 
				listECGs.Clear(); 
				foreach (ECG advProfile in listArrayProfiles) 
					listECGs.Add(advProfile); 
			}
		}
		/// <summary>
		/// Scans the first 64 plain entries, treating DeviceType 255 as empty, and reports the
		/// lowest and highest used index and the count; used slots 3, 5 and 9 give start 3, end 9,
		/// count 3, and no used slot leaves start 255, end 0, count 0. The list needs at least 64
		/// entries or the indexer throws.
		/// </summary>
		public void GetECGStats( out int btStart, out int btEnd, out int btCount )
		{
			btStart = 255;
			btEnd = 0;
			btCount = 0;
			for ( byte i = 0; i < MAX_DEVICES; i ++)
			{
				ECG ecgTemp = (ECG)this.listECGs[i];
				// btStart still holding 255 means no used slot has been seen yet, so only the
				// first hit sets it.
				if ( ecgTemp.DeviceType != 255 && btStart == 255 )
				{
					btStart = (int)i;
				}
				if ( ecgTemp.DeviceType != 255 )
				{
					btEnd = i;
					btCount ++;
				}
			}
		}

		/// <summary>
		/// Changes every sensor profile whose off mode is 17, 18 or 19 to 16, the default set in
		/// the CyvetiaSensorProfile constructor; other values are kept.
		/// </summary>
		public void SetSensorverrideTime()
		{
			// Only extended entries are checked; the is test skips placeholders and other device
			// kinds.
			foreach(ECG ecg in listECDs)
			{
				if(ecg is CyvetiaSensorECD)
				{
					CyvetiaSensorECD sensor = (CyvetiaSensorECD)ecg;

					// Profiles returns a fresh array holding the stored profile objects, so the
					// change below reaches the device even though the array is discarded.
					foreach(CyvetiaSensorProfile profile in sensor.Profiles)
					{
						// The byte cast keeps the low eight bits, so a stored 273 compares as 17
						// and is reset too.
						byte secondsMode = (byte)profile.sensor_off_mode;
						if((secondsMode == 17) || (secondsMode == 18) || (secondsMode == 19))
						{
							profile.sensor_off_mode = 16;
						}
					}
				}
			}
		}

		[XmlElement("ECDList")]
		public ECG [] ECDList
		{
			// Same copy-out and refill pattern as ECGList, for the extended entries.
			get 
			{
				ECG [] listArrayProfiles = new ECG[listECDs.Count];
				listECDs.CopyTo(listArrayProfiles);
				return listArrayProfiles;
			}
			set 
			{
				if(value == null) return; 
				ECG [] listArrayProfiles = (ECG [])value; 
				listECDs.Clear(); 
				foreach (ECG advProfile in listArrayProfiles) 
					listECDs.Add(advProfile); 
			}
		}
		/// <summary>
		/// Serializes the object passed in, not this one, and overwrites any existing file. Errors
		/// are written to the console and thrown on to the caller.
		/// </summary>
		public void PageHomeSave(ECGs DC, string flieName)
		{
			// m_File holds the stream of the last PageHomeLoad; it is closed and cleared before
			// writing, and any error from that Close is ignored.
			if (m_File != null) {
				try {m_File.Close();m_File = null;} catch (Exception) {}
			}

			try 
			{
				// Serializing as typeof(ECGs) makes the XmlInclude list apply, so subclass entries
				// are written with their own fields and a type marker.
				XmlSerializer serializer = new XmlSerializer (typeof(ECGs));
				// FileMode.Create truncates an existing file or makes a new one.
				FileStream fs = new FileStream(flieName, FileMode.Create);
				serializer.Serialize(fs, DC);
				fs.Close();
			} 
			catch (Exception e) 
			{
				Console.WriteLine(e.Message);
				// throw without an argument passes the same exception on with its original stack
				// trace.
				throw;
			}
		}

		/// <summary>
		/// Returns a new ECGs and leaves this instance's lists unchanged, so callers must use the
		/// returned object.
		/// </summary>
		public ECGs PageHomeLoad(string fileName)
		{
			ECGs newECGs;
			try 
			{
				XmlSerializer deserializer = new XmlSerializer(typeof(RenleLio.ECGs));
				m_File = new FileStream(fileName,FileMode.Open);
				// XmlSerializer builds the result with the parameterless constructor, which fills
				// 128 placeholders, then replaces each list through its setter; a list missing
				// from the file keeps its 64 placeholders.
				newECGs = (ECGs)deserializer.Deserialize(m_File);
				m_File.Close();
				return newECGs;
			} 
			catch (Exception)
			{
				// Any failure, such as a missing file or malformed XML, yields a new object with
				// placeholder lists instead of an exception.
				newECGs = new ECGs();
			}
			return newECGs;
		}

		/// <summary>
		/// Same load as above, but reports the outcome through the return value: true with the
		/// loaded object, or false with obj set to null.
		/// </summary>
		public bool PageHomeLoad(string fileName, out ECGs obj)
		{
			try 
			{
				XmlSerializer deserializer = new XmlSerializer(typeof(RenleLio.ECGs));
				m_File = new FileStream(fileName,FileMode.Open);
				obj = (ECGs)deserializer.Deserialize(m_File);
				m_File.Close();
				return true;
			} 
			catch (Exception)
			{
				obj = null;
			}
			return false;
		}
		public void AddECGs(ECG newECG)
		{
			// The entry's flag picks the list and its Address is the index, so an Address at or
			// past the list's count throws ArgumentOutOfRangeException; the old entry in that slot
			// is dropped.
			if(newECG.Extended)
			{
				listECDs[newECG.Address] = newECG;
			}
			else
			{
				listECGs[newECG.Address] = newECG;
			}
		}

		/// <summary>
		/// Exchanges the contents of two plain slots while each slot keeps its address: with nTo 2
		/// and nFrom 5 holding Address 2 and 5, slot 2 receives a copy of entry 5 given Address 2,
		/// and slot 5 a copy of entry 2 given Address 5.
		/// </summary>
		public void SwapAddress(int nTo, int nFrom)
		{
			// The ECG copy constructor builds base ECG objects, so only the eleven base fields
			// move; the original objects are replaced, not edited.
			ECG ecgTo = new ECG((ECG)listECGs[nTo]);
			ECG ecgFrom = new ECG((ECG)listECGs[nFrom]);

			byte btTo = ecgFrom.Address;
			byte btFrom = ecgTo.Address;

			ecgTo.Address = btTo;
			ecgFrom.Address = btFrom;
			listECGs[nTo] = ecgFrom;
			listECGs[nFrom] = ecgTo;
		}

		/// <summary>
		/// Returns the stored object itself, not a copy, so changes to it show in the list and in
		/// the next save; an Address past the list's count throws.
		/// </summary>
		public ECG GetECGs( byte Address, bool bExtended)
		{
			ECG m_newECG;
			if( bExtended )
			{
				m_newECG =(ECG)listECDs[Address];
			}
			else
			{
				m_newECG = (RenleLio.ECG)listECGs[Address];
			}
			return m_newECG;
		}

		public FoundSeq FindControllingSwitch(byte GroupID)
		{
			// Sets bit 7 and bit 0 around GroupID shifted left once, so GroupID 3 gives 6 | 128 |
			// 1 = 135; the byte cast keeps the low eight bits, so GroupID 64 gives 129, the same
			// as GroupID 0.
			byte seqNum = (byte)((GroupID << 1) | 128 | 1);
			// Extended entries are scanned in list order and the first matching switch is
			// returned.
			foreach(ECG ecg in listECDs)
			{
				if(ecg is CyvetiaSwitchECD)
				{
					CyvetiaSwitchECD switchECD = (CyvetiaSwitchECD)ecg;
					// Only the first profile of each switch is examined, and it must have at least
					// four targets and two actions or the indexing throws.
					CyvetiaSwitchProfile profile = switchECD.Profiles[0];
					if
						(
						profile.SwitchTargets[0].Target == seqNum ||
						profile.SwitchTargets[1].Target == seqNum ||
						profile.SwitchTargets[2].Target == seqNum ||
						profile.SwitchTargets[3].Target == seqNum
						)
                    {
						// Action 144 in either of the first two action slots ties the switch to
						// user sequence 0, and 145 to sequence 1; a default profile holds actions
						// 5 and 0 there, so it never matches.
						if(profile.Actions[0].Action == 144 || profile.Actions[1].Action == 144)
						{
							// The sequence must also hold 233 and 234 in its second and third
							// action fields; if this check fails, the 145 branch below is still
							// tried.
							if(
								(switchECD.UserSequences[0].m_Action02 == 233)&&
								(switchECD.UserSequences[0].m_Action03 == 234)
							)
							{
								return new FoundSeq(ecg.Address, 0);
							}
						}
						if(profile.Actions[0].Action == 145 || profile.Actions[1].Action == 145)
						{
							if(
								(switchECD.UserSequences[1].m_Action02 == 233)&&
								(switchECD.UserSequences[1].m_Action03 == 234)
							)
							{
								return new FoundSeq(ecg.Address, 1);
							}
						}
					}
				}
			}
			// No switch matched, so a FoundSeq built with no arguments is returned.
			return new FoundSeq();
		}
	}

	/// <summary>
	/// Wraps one CyvetiaSwitchECD so that a single switch setup can be saved to and loaded from its
	/// own XML file; unlike ECGs.PageHomeSave, saving here serializes this instance and only prints
	/// errors.
	/// </summary>
	[XmlInclude(typeof(CyvetiaSwitchECD)), XmlInclude(typeof(CyvetiaDC0402ECD)), XmlInclude(typeof(CyvetiaSensorECD))]
	public class ECGTemplate
	{
		private CyvetiaSwitchECD tempECG;
		private FileStream m_File; 
		public ECGTemplate()
		{
			tempECG = null;
		}

		//Add ECD attribute
		[XmlElement("ECDtemplate")]
		public CyvetiaSwitchECD ECDItem
		{
			get 
			{
				return tempECG;
			}
			set 
			{
				tempECG = value;
			}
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
				catch (Exception) 
				{}
			}

			try 
			{
				// typeof(ECGTemplate) serializes the wrapper, so the switch appears under an
				// ECDtemplate element, and a null ECDItem is left out.
				XmlSerializer serializer = new XmlSerializer (typeof(RenleLio.ECGTemplate));
				FileStream fs = new FileStream(flieName, FileMode.Create);
				serializer.Serialize(fs, this);
				fs.Close();
			} 
			catch (Exception e) 
			{
				// The error is printed and not rethrown, so the caller gets no sign of a failed
				// save.
				Console.WriteLine(e.Message);
			}
		}
		
		/// <summary>
		/// Returns the loaded template, or null on any failure; this instance's ECDItem is not
		/// changed.
		/// </summary>
		public ECGTemplate PageHomeLoad(string fileName)
		{
			ECGTemplate tempECGTemplate;
			try 
			{
				XmlSerializer deserializer = new XmlSerializer(typeof(RenleLio.ECGTemplate));
				m_File = new FileStream(fileName,FileMode.Open);
				tempECGTemplate = (ECGTemplate)deserializer.Deserialize(m_File);
				m_File.Close();
				return tempECGTemplate;
			} 
			catch (Exception)
			{
				tempECGTemplate = null;
			}
			return tempECGTemplate;
		}
	}

	/// <summary>
	/// Same save and load pattern as ECGTemplate, for one CyvetiaSensorECD under an
	/// ECGSensorTemplate element.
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

		//Add ECD attribute
		[XmlElement("ECGSensorTemplate")]
		public CyvetiaSensorECD ECDItem
		{
			get 
			{
				return tempECG;
			}
			set 
			{
				tempECG = value;
			}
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
				catch (Exception) 
				{}
			}

			try 
			{
				XmlSerializer serializer = new XmlSerializer (typeof(RenleLio.ECGSensorTemplate));
				FileStream fs = new FileStream(flieName, FileMode.Create);
				serializer.Serialize(fs, this);
				fs.Close();
			} 
			catch (Exception e) 
			{
				Console.WriteLine(e.Message);
			}
		}
		
		public ECGSensorTemplate PageHomeLoad(string fileName)
		{
			ECGSensorTemplate tempECGTemplate;
			try 
			{
				XmlSerializer deserializer = new XmlSerializer(typeof(RenleLio.ECGSensorTemplate));
				m_File = new FileStream(fileName,FileMode.Open);
				tempECGTemplate = (ECGSensorTemplate)deserializer.Deserialize(m_File);
				m_File.Close();
				return tempECGTemplate;
			} 
			catch (Exception)
			{
				tempECGTemplate = null;
			}
			return tempECGTemplate;
		}
	}

	/// <summary>
	/// Base entry for one device slot; every field is an XML attribute, and DeviceType 0xFF marks
	/// the slot as unused for GetECGStats.
	/// </summary>
	public class ECG : ICloneable
	{
		/// <summary>
		/// SwitchCount value that IsDC0402 checks and that the CyvetiaDC0402ECD constructors set.
		/// </summary>
		public const byte DC0402_SWITCH_COUNT = 4;

		[XmlAttribute("Extended")]
		public bool Extended;

		[XmlAttribute("QueryResult")]
		public byte QueryResult;		

		[XmlAttribute("Address")]
		public byte Address;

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

		[XmlAttribute("FirmwareVersion")]
		public uint VersionNumber; // Firmware version 0x0102

		[XmlAttribute("SwitchCount")]
		public byte SwitchCount;

		/// <summary>
		/// Used by XmlSerializer and, implicitly, by each subclass constructor that names no base
		/// constructor, so those objects start with DeviceType 0xFF, VersionNumber 0x102 and
		/// QueryResult 0.
		/// </summary>
		public ECG()
		{		
			DeviceType			= 0xFF;
			VersionNumber		= 0x102;
			SwitchCount = 0;
		}
		/// <summary>
		/// Builds the placeholders for ResetECDList and ResetECGList; VersionNumber stays 0 here,
		/// unlike in the parameterless constructor, and QueryResult is 0x02.
		/// </summary>
		public ECG(byte bAddress, bool bExtended)
		{
			Address = bAddress;
			Extended = bExtended;
			DeviceType = 0xFF;
			this.QueryResult = 0x02;
			SwitchCount = 0;
		}
		/// <summary>
		/// Copies the eleven base fields into a new base ECG even when other is a subclass, so
		/// subclass data is not carried over.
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
		}

		public bool IsDC0402()
		{
			return (SwitchCount == DC0402_SWITCH_COUNT);
		}


        /// <summary>
        /// MemberwiseClone copies fields only, so the copy shares any referenced objects;
        /// CyvetiaSwitchECD and CyvetiaDC0402ECD override this, while CyvetiaSensorECD does not, so
        /// its clone shares its profile and sequence lists.
        /// </summary>
        virtual public Object Clone() 
        {
			Object returnval = this.MemberwiseClone();
			return returnval;
		}
	}
		
	/// <summary>
	/// Six switch timing values with the defaults below; because every field is a byte, the copy
	/// constructor and Clone give a fully separate copy.
	/// </summary>
	public class CyvetiaSwitchTiming : ICloneable
	{
		[XmlAttribute("Debounce")]
		public byte Debounce;

		[XmlAttribute("ShortPress")]
		public byte ShortPress; // default is 25 -25 = 0.250 seconds

		[XmlAttribute("LongPressStart")]
		public byte LongPressStart;

		[XmlAttribute("LongPressRepeat")]
		public byte LongPressRepeat;

		[XmlAttribute("ReleaseDebounce")]
		public byte ReleaseDebounce; // default is 10

		[XmlAttribute("ShortCurcuitTime")]
		public byte ShortCurcuitTime;

		public CyvetiaSwitchTiming()
		{
			Debounce = 5;
			ShortPress = 25;
			LongPressStart = 41;
			LongPressRepeat = 1;
			ReleaseDebounce = 10;
			ShortCurcuitTime = 8;
		}
		public CyvetiaSwitchTiming(CyvetiaSwitchTiming other)
		{
			Debounce = other.Debounce;
			ShortPress = other.ShortPress;
			LongPressStart = other.LongPressStart;
			LongPressRepeat = other.LongPressRepeat;
			ReleaseDebounce = other.ReleaseDebounce;
			ShortCurcuitTime = other.ShortCurcuitTime;
		}
		public Object Clone()
		{
			CyvetiaSwitchTiming newCyvetiaSwitchTiming = new CyvetiaSwitchTiming(this);
			return newCyvetiaSwitchTiming;
		}
	}

	/// <summary>
	/// Device holding four CyvetiaSwitchECD entries and marked by SwitchCount 4, so IsDC0402
	/// returns true for it.
	/// </summary>
	public class CyvetiaDC0402ECD : ECG
	{
		private CyvetiaSwitchECD[] _ListOfSwitches;
		public CyvetiaDC0402ECD() 
		{
			this.SwitchCount = 4;
			this._ListOfSwitches = new CyvetiaSwitchECD[4];
			// Create four of them by default
			for ( int i = 0; i < 4; i ++)
			{
				_ListOfSwitches[i] = new CyvetiaSwitchECD();
			}
		}
		/// <summary>
		/// Like the parameterless constructor but with address and list flag set; the base fields
		/// come from ECG(), not from ECG(byte, bool).
		/// </summary>
		public CyvetiaDC0402ECD(byte bAddress, bool bExtended)
		{
			this.SwitchCount = 4;
			Address = bAddress;
			Extended = bExtended;
			this._ListOfSwitches = new CyvetiaSwitchECD[4];
			// Create four of them by default
			for ( int i = 0; i < 4; i ++)
			{
				_ListOfSwitches[i] = new CyvetiaSwitchECD();
			}
		}
		/// <summary>
		/// The new array holds the same switch objects as other, so a change to a switch reached
		/// through either device shows in both; only the array is separate.
		/// </summary>
		public CyvetiaDC0402ECD(CyvetiaDC0402ECD other) : base( (ECG)other)
		{
			this._ListOfSwitches = new CyvetiaSwitchECD[other._ListOfSwitches.Length];
			other._ListOfSwitches.CopyTo(this._ListOfSwitches, 0);
		}
		[XmlElement("Switches")]
		public CyvetiaSwitchECD[] Profiles
		{
			// Returns the backing array itself, so assigning into it changes this device directly.
			get 
			{  
				return _ListOfSwitches;
			}
			set 
			{
				_ListOfSwitches = value;
			}
		}
		override public Object Clone() 
		{
			return new CyvetiaDC0402ECD(this);
		}
	}

	/// <summary>
	/// Sensor device with four CyvetiaSensorProfile entries, two user sequences, an embedded
	/// CyvetiaSwitchECD and sensor-wide settings; the field initializers, such as 0xFF and the
	/// twilight values 100 and 300, run before every constructor body.
	/// </summary>
	public class CyvetiaSensorECD : ECG
	{
		public const int MAX_PROFILES = 4;
		public const int MAX_USER_SEQUENCES = 2;

        private ArrayList listProfiles;	// 4 Profiles: 0 to 3
        private ArrayList listSequenes;	// 2 User Sequences 0,1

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

		[XmlElement("S_triggered_by_others")]
		public int sensor_triggered_by_others = 0xFF;

		[XmlElement("S_last_on")]
		public int sensor_last_on = 0xFF;

		[XmlAttribute("S_AllcTarget")]
		public int sensor_allc_target;

		[XmlAttribute("S_ComfortTargets")]
		public int sensor_comfort_target;

		[XmlAttribute("S_PE_LuxFollowing")]
		public int sensor_Lux_Following = 15;

		[XmlElement("S_PEOffOnScene")]
		public int sensor_PE_OffOnScence;

		[XmlAttribute("S_PE_Twilight_Enabled")]
		public int sensor_Lux_TwilightEnabled;

		[XmlAttribute("S_PE_Twilight_On")]
		public int sensor_Lux_TwilightOn = 100;

		[XmlAttribute("S_PE_Twilight_Off")]
		public int sensor_Lux_TwilightOff = 300;

		[XmlElement("SensorSwitch")]
		public CyvetiaSwitchECD m_SensorSwitch;
		[XmlElement("S_Enable_Motion_On")]
		public int sensor_motion_on;

		public CyvetiaSensorECD() 
		{
			listProfiles = new ArrayList();

			// Add 4 ec with class CyvetiaSensorProfile to array list
			for (int i = 0; i < MAX_PROFILES; i++) 
			{
				CyvetiaSensorProfile newProfile = new CyvetiaSensorProfile();
				listProfiles.Add(newProfile);
			}			

			listSequenes = new ArrayList();
			for (int i = 0; i < MAX_USER_SEQUENCES; i++) 
			{
				CyvetiaUserSequence newSequence = new CyvetiaUserSequence();
				listSequenes.Add(newSequence);
			}
			// The embedded switch comes from CyvetiaSwitchECD's parameterless constructor, so it
			// carries timing and sequence defaults.
			m_SensorSwitch = new CyvetiaSwitchECD();
		}
		public CyvetiaSensorECD(byte bAddress, bool bExtended)
		{
			Address = bAddress;
			Extended = bExtended;
			listProfiles = new ArrayList();
			// Add 4 ec with class CyvetiaSensorProfile to array list
			for (int i = 0; i < MAX_PROFILES; i++)
			{
				CyvetiaSensorProfile newProfile = new CyvetiaSensorProfile();
				listProfiles.Add(newProfile);
			}
			listSequenes= new ArrayList();
			for (int i = 0; i < MAX_USER_SEQUENCES; i++) 
			{
				CyvetiaUserSequence newSequence = new CyvetiaUserSequence();
				listSequenes.Add(newSequence);
			}
		}
		/// <summary>
		/// Copies the base fields and the six switch-timing values from other.
		/// </summary>
		public CyvetiaSensorECD(CyvetiaSensorECD other) : base( (ECG)other)
		{
			DebounceT = other.DebounceT;
			spDebounceT = other.spDebounceT;
			debounceReleaseT = other.debounceReleaseT;
			shortTime = other.shortTime;
			longPressStart = other.longPressStart;
			longPressRepeatRate = other.longPressRepeatRate;
		}

		[XmlElement("Profiles")]
		public CyvetiaSensorProfile [] Profiles
		{
			// On get a new array of the stored profile objects is returned; on set a null is
			// ignored and any other array replaces the list contents.
			get 
			{
				CyvetiaSensorProfile [] listArrayProfiles = new CyvetiaSensorProfile[listProfiles.Count];
				listProfiles.CopyTo(listArrayProfiles);
				return listArrayProfiles;
			}
			set 
			{
				if(value == null) return; 
				CyvetiaSensorProfile [] listArrayProfiles = (CyvetiaSensorProfile [])value; 
				listProfiles.Clear(); 
				foreach (CyvetiaSensorProfile advProfile in listArrayProfiles) 
					listProfiles.Add(advProfile); 
			}

		}
		[XmlElement("UserSequences")]
		public CyvetiaUserSequence [] UserSequences
		{
			get 
			{
				CyvetiaUserSequence [] listArraySequences = new CyvetiaUserSequence[listSequenes.Count];
				listSequenes.CopyTo(listArraySequences);
				return listArraySequences;
			}
			set 
			{
				if(value == null) return; 
				CyvetiaUserSequence [] listArraySequences = (CyvetiaUserSequence [])value; 
				listSequenes.Clear(); 
				foreach (CyvetiaUserSequence advSequence in listArraySequences) 
					listSequenes.Add(advSequence); 
			}
		}
	}
	/// <summary>
	/// Settings for one sensor profile; the constructor overwrites several field initializers, so
	/// sensor_off_mode ends at 16 rather than 3, and XmlSerializer keeps these constructor values
	/// for any attribute missing from a file.
	/// </summary>
	public class CyvetiaSensorProfile 
	{
		public const int MAX_ACTIONS = 4;
		public const int MAX_TARGETS = 4;

        private ArrayList listActions;
        private ArrayList listSensorTargets;

        [XmlAttribute("AdvFunction")]
        public int advancedFunction;

        [XmlAttribute("S_OverrideTime")]
        public int sensor_override_time = 1;

		[XmlAttribute("S_PowerOnMode")]
		public int sensor_power_on_mode;

		[XmlAttribute("S_PIR_Sensitivity")]
		public int sensor_pir_sensitivity = 5;

		[XmlAttribute("S_IdleOffTime")]
		public int sensor_idle_off_time = 20;

		[XmlAttribute("S_OffTime")]
		public int sensor_off_mode = 3;
		[XmlAttribute("S_On_Level")]
		public int sensor_on_lvl;

		[XmlAttribute("S_OnMode")]
		public int sensor_on_mode;

		[XmlAttribute("S_ListenOffMode")]
		public int sensor_listen_off_mode;

		[XmlAttribute("S_ListenOnMode")]
		public int sensor_listen_on_mode;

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

		[XmlAttribute("S_Mode")]
		public int sensor_mode;

		[XmlElement("S_PE_SETTINGS")]
		public CyvetiaPE PESettings;

		public CyvetiaSensorProfile()
		{
            advancedFunction = 0;

            sensor_override_time = 1;

			sensor_power_on_mode = 0;

			sensor_pir_sensitivity = 5;

			sensor_idle_off_time = 20;

			sensor_off_mode = 16;
			sensor_on_mode = 1;
			sensor_on_lvl = 254;

			sensor_listen_off_mode = 5;
			sensor_listen_on_mode = 2;

			sensor_target_lux_hb = 1000;
			sensor_target_lux_lb = 0;
			sensor_lux_tolerance = 0;

			sensor_light_action_time = 0;
			sensor_light_step_time = 0;
			
			sensor_query_status = 0;
			
			sensor_comfort_level = 0;

			sensor_mode = 2; // mode 1 = pir, mode 2 = pir & lux

			lux_sensor_range = 0;

			listActions = new ArrayList();

			// Add 4 actions with class CyvetiaAction to array list
            for (int i = 0; i < MAX_ACTIONS; i++) 
            {
                CyvetiaAction newAction = new CyvetiaAction();
                listActions.Add(newAction);
            }

			listSensorTargets = new ArrayList();

			// Add 4 targets with class CyvetiaTarget to array list
            for (int i = 0; i < MAX_TARGETS; i++) 
            {
                // Each target is built with its index, 0 to 3.
                CyvetiaTarget newTarget = new CyvetiaTarget(i);
                listSensorTargets.Add(newTarget);
            }

			PESettings = new CyvetiaPE();
		}

        /// <summary>
        /// Same copy-out and refill pattern as the other list properties: shared elements, new
        /// array.
        /// </summary>
        [XmlElement("SensorTargets")]
        public CyvetiaTarget [] SensorTargets
        {
            get 
            {
                CyvetiaTarget [] listArrayTargets = new CyvetiaTarget[listSensorTargets.Count];
                listSensorTargets.CopyTo(listArrayTargets);
                return listArrayTargets;
            }
            set 
            {
                if(value == null) return; 
                CyvetiaTarget [] listArrayTargets = (CyvetiaTarget [])value; 
                listSensorTargets.Clear(); 
                foreach (CyvetiaTarget advTarget in listArrayTargets) 
                    listSensorTargets.Add(advTarget); 
            }
        }
	}

	/// <summary>
	/// Switch device with four profiles, two user sequences and a CyvetiaSwitchTiming;
	/// FindControllingSwitch reads its first profile and both user sequences.
	/// </summary>
	public class CyvetiaSwitchECD : ECG
	{
		public const int MAX_PROFILES = 4;
		public const int MAX_USER_SEQUENCES = 2;

		private ArrayList listProfiles;	// 4 Profiles: 0 to 3
		private ArrayList listSequenes;	// 2 User Sequences 0,1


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

		public CyvetiaSwitchECD() 
		{
			// These four defaults are set only by this constructor; the address constructor leaves
			// them at 0.
			this.switch_override_sequence = 0xFF;
			this.switch_sequence_trigger = 0xFF;
			this.switch_Enable_ONandUp = 0x00;
			this.switch_Enhanced_Toggle_Reset = 0x0F;
			listProfiles = new ArrayList();

			// Add 4 ec with class CyvetiaSwitchProfile to array list
			for (int i = 0; i < MAX_PROFILES; i++) 
			{
				CyvetiaSwitchProfile newProfile = new CyvetiaSwitchProfile();
				listProfiles.Add(newProfile);
			}			

			listSequenes = new ArrayList();
			for (int i = 0; i < MAX_USER_SEQUENCES; i++) 
			{
				CyvetiaUserSequence newSequence = new CyvetiaUserSequence();
				listSequenes.Add(newSequence);
			}
			SwitchTiming = new CyvetiaSwitchTiming();
		}
		/// <summary>
		/// This constructor skips SwitchTiming and the sequence defaults, so SwitchTiming stays
		/// null.
		/// </summary>
		public CyvetiaSwitchECD(byte bAddress, bool bExtended)
		{
			Address = bAddress;
			Extended = bExtended;
			listProfiles= new ArrayList();
			// Add 4 ec with class CyvetiaSwitchProfile to array list
			for (int i = 0; i < MAX_PROFILES; i++) 
			{
				CyvetiaSwitchProfile newProfile = new CyvetiaSwitchProfile();
				listProfiles.Add(newProfile);
			}
			listSequenes= new ArrayList();
			for (int i = 0; i < MAX_USER_SEQUENCES; i++) 
			{
				CyvetiaUserSequence newSequence = new CyvetiaUserSequence();
				listSequenes.Add(newSequence);
			}
		}
		public CyvetiaSwitchECD(CyvetiaSwitchECD other) : base( (ECG)other)
        {
            DebounceT = other.DebounceT;
            spDebounceT = other.spDebounceT;
            debounceReleaseT = other.debounceReleaseT;
            shortTime = other.shortTime;
            longPressStart = other.longPressStart;
            longPressRepeatRate = other.longPressRepeatRate;
            sensor_allc_target = other.sensor_allc_target;
            sensor_comfort_target = other.sensor_comfort_target;
            // A null SwitchTiming, as left by the address constructor, stays null instead of
            // throwing.
            SwitchTiming = (other.SwitchTiming == null) ? null : (CyvetiaSwitchTiming)other.SwitchTiming.Clone();
            switch_override_sequence = other.switch_override_sequence;
            switch_sequence_trigger = other.switch_sequence_trigger;
            switch_Enable_ONandUp = other.switch_Enable_ONandUp;
            switch_Enhanced_Toggle_Reset = other.switch_Enhanced_Toggle_Reset;

            // Profiles are rebuilt from clones made by the CyvetiaSwitchProfile copy constructor,
            // so the copy and the original can be edited apart.
            this.listProfiles = new ArrayList();
            foreach (CyvetiaSwitchProfile profile in other.Profiles)
            {
                this.listProfiles.Add(profile.Clone());
            }

            this.listSequenes = new ArrayList();
            // The private list of other is read directly, and each sequence is added as returned
            // by its Clone.
            foreach (CyvetiaUserSequence seq in other.listSequenes)
            {
                this.listSequenes.Add(seq.Clone());
            }
        }

		[XmlElement("Profiles")]
		public CyvetiaSwitchProfile [] Profiles
		{
			get 
			{
				CyvetiaSwitchProfile [] listArrayProfiles = new CyvetiaSwitchProfile[listProfiles.Count];
				listProfiles.CopyTo(listArrayProfiles);
				return listArrayProfiles;
			}
			set 
			{
				if(value == null) return; 
				CyvetiaSwitchProfile [] listArrayProfiles = (CyvetiaSwitchProfile [])value; 
				listProfiles.Clear(); 
				foreach (CyvetiaSwitchProfile advProfile in listArrayProfiles) 
					listProfiles.Add(advProfile); 
			}

		}
		[XmlElement("UserSequences")]
		public CyvetiaUserSequence [] UserSequences
		{
			get 
			{
				CyvetiaUserSequence [] listArraySequences = new CyvetiaUserSequence[listSequenes.Count];
				listSequenes.CopyTo(listArraySequences);
				return listArraySequences;
			}
			set 
			{
				if(value == null) return; 
				CyvetiaUserSequence [] listArraySequences = (CyvetiaUserSequence [])value; 
				listSequenes.Clear(); 
				foreach (CyvetiaUserSequence advSequence in listArraySequences) 
					listSequenes.Add(advSequence); 
			}
		}
		/// <summary>
		/// Returns a copy built by the copy constructor, with cloned profiles and timing rather
		/// than shared ones.
		/// </summary>
		override public Object Clone() 
		{
			return new CyvetiaSwitchECD(this);
		}
	}
	
	/// <summary>
	/// One of a switch's four profiles: function and LED settings, four actions, four targets and a
	/// per-profile sequence.
	/// </summary>
	public class CyvetiaSwitchProfile : ICloneable
	{
		public const int MAX_ACTIONS = 4;
		public const int MAX_TARGETS = 4;

		private ArrayList listActions;
		private ArrayList listSwitchTargets;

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

		[XmlElement("ProfileSequence")]
		public CyvetiaUserSequence ProfileSequence;

		[XmlAttribute("IsPresenceSensor")]
		public bool IsPresenceSensor;

		[XmlAttribute("IsInverted")]
		public bool IsInverted;

		public CyvetiaSwitchProfile()
		{
            functionType = 2;

			ledBrightness = 255;

            ledMode = 1;

            advancedFunction = 0;

		    SeqOverrideTime = 0;

		    SeqOverrideMode = 0xFF;

		    listActions = new ArrayList();

		    // Action order matters: FindControllingSwitch checks only slots 0 and 1 for 144 or
		    // 145.
		    listActions.Add(new CyvetiaAction(5)); // -5 = short-long presses
		    listActions.Add(new CyvetiaAction(0)); // 0 = short press
		    listActions.Add(new CyvetiaAction(1)); // 1 = long press start
		    listActions.Add(new CyvetiaAction(2)); // 2 = long press repeat
            listSwitchTargets = new ArrayList();
            for (int i = 0; i < MAX_TARGETS; i++) 
            {
                CyvetiaTarget newTarget = new CyvetiaTarget(i);
                listSwitchTargets.Add(newTarget);
            }
            ProfileSequence = new CyvetiaUserSequence();
            // All five fields of this per-profile sequence start at 0xFF, while the switch's user
            // sequences keep whatever CyvetiaUserSequence's constructor sets.
            ProfileSequence.m_Action01 = 0xFF;
            ProfileSequence.m_Action02 = 0xFF;
            ProfileSequence.m_Action03 = 0xFF;
            ProfileSequence.m_Delay01 = 0xFF;
            ProfileSequence.m_Delay02 = 0xFF;
		}

		public CyvetiaSwitchProfile(CyvetiaSwitchProfile other)
		{
			functionType = other.functionType;
			ledBrightness = other.ledBrightness;
			ledMode = other.ledMode;
			advancedFunction = other.advancedFunction;
			SeqOverrideTime = other.SeqOverrideTime;
			SeqOverrideMode = other.SeqOverrideMode;
			InvertedSensor = other.InvertedSensor;
			// other.ProfileSequence must not be null, or this line throws NullReferenceException.
			ProfileSequence = (CyvetiaUserSequence)other.ProfileSequence.Clone();
			IsPresenceSensor = other.IsPresenceSensor;
			IsInverted = other.IsInverted;

            this.listActions = new ArrayList();
            // Actions and targets are rebuilt in order, each added as returned by its Clone.
            foreach (CyvetiaAction action in other.Actions)
            {
                this.listActions.Add(action.Clone());
            }

			listSwitchTargets = new ArrayList();
			foreach (CyvetiaTarget target in other.SwitchTargets)
			{
				this.listSwitchTargets.Add(target.Clone());
			}		
		}

		[XmlElement("Actions")]
		public CyvetiaAction [] Actions
		{
			get 
			{
				CyvetiaAction [] listArrayActions = new CyvetiaAction[listActions.Count];
				listActions.CopyTo(listArrayActions);
				return listArrayActions;
			}
			set 
			{
				if(value == null) return; 
				CyvetiaAction [] listArrayActions = (CyvetiaAction [])value; 
				listActions.Clear(); 
				foreach (CyvetiaAction advAction in listArrayActions) 
					listActions.Add(advAction); 
			}
		}
		[XmlElement("SwitchTargets")]
		public CyvetiaTarget [] SwitchTargets
		{
			get 
			{
				CyvetiaTarget [] listArrayTargets = new CyvetiaTarget[listSwitchTargets.Count];
				listSwitchTargets.CopyTo(listArrayTargets);
				return listArrayTargets;
			}
			set 
			{
				if(value == null) return; 
				CyvetiaTarget [] listArrayTargets = (CyvetiaTarget [])value; 
				listSwitchTargets.Clear(); 
				foreach (CyvetiaTarget advTarget in listArrayTargets) 
					listSwitchTargets.Add(advTarget); 
			}
		}
		/// <summary>
		/// Delegates to the copy constructor, so the result has its own action and target lists
		/// instead of the shared ones a MemberwiseClone would give.
		/// </summary>
		public Object Clone()
		{
			CyvetiaSwitchProfile newCyvetiaSwitchProfile = new CyvetiaSwitchProfile(this);
			return newCyvetiaSwitchProfile;
		}
	}
}
