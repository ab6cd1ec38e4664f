/*
 * Keeps device records in two address-indexed lists, one for records with Extended false and one
 * for Extended true, and saves or loads the whole set as one XML file. The constructor and the
 * Reset methods fill all 64 slots of each list with empty ECG placeholders, so a lookup by address
 * finds a placeholder rather than nothing. AddECGs and GetECGs replace and read slots by Address,
 * while GetECGStats, SwapAddress and FindControllingSwitch scan or rearrange them. PageHomeLoad
 * returns a new ECGs object rather than filling this one.
 */
using System;
using System.Collections;
using System.Xml.Serialization;
using System.IO;

namespace RenleLio
{
	/// <summary>
	/// Summary description for ECGs.
	/// </summary>
    [XmlInclude(typeof(CyvetiaSwitchECD)), XmlInclude(typeof(CyvetiaPEECD)), XmlInclude(typeof(CyvetiaDC0402ECD)),XmlInclude(typeof(CyvetiaSensorECD))]
    public class ECGs
    {
        public const int DefaultVersionMod = 0x0205;
        public const int DefaultVersionMs = 0x0206;
        public const int DefaultVersionMech = 0x0202;
        public const int DefaultVersionPe = 0x206;
        public const int DefaultVersion0402 = 0x0104;
        /// <summary>
        /// Slots per list; addresses 0 to 63 map straight to positions.
        /// </summary>
        private const int MAX_DEVICES = 64;

        private ArrayList listECGs, listECDs;
        private FileStream m_File;


        public ECGs()
        {
			ResetECDList();
			ResetECGList();
        }

		/// <summary>
		/// Replaces the list with 64 fresh placeholders at addresses 0 to 63, discarding every
		/// stored record.
		/// </summary>
		public void ResetECDList()
		{
			listECDs= new ArrayList();

			for(byte count=0;count<MAX_DEVICES;count++)
			{
				listECDs.Add(new ECG(count,true));
			}
		}

		public void ResetECGList()
		{
			listECGs= new ArrayList();

			for(byte count=0;count<MAX_DEVICES;count++)
			{
				listECGs.Add(new ECG(count,false));
			}
		}

        /// <summary>
        /// Every slot, placeholders included, is written as an ECGList element; the setter takes
        /// the loaded array as is, so the count follows the file.
        /// </summary>
        [XmlElement("ECGList")]
		public ECG[] ECGList
		{
			get
			{
				ECG[] ecgFinal= new ECG[listECGs.Count];

				listECGs.CopyTo(ecgFinal);

				return ecgFinal;
			}
			set
			{
				if(value==null){
				return;
				}
				ECG[] ecgRef= (ECG[]) value;
				listECGs.Clear();

				foreach(ECG obj1 in ecgRef)
					listECGs.Add(obj1);
			}
		}

		/// <summary>
		/// Scans the first 64 slots of listECGs only; among slots whose DeviceType is not 255,
		/// btStart is the first index, btEnd the last and btCount how many. Devices at 3, 5 and 10
		/// give 3, 10 and 3; with none the result is 255, 0 and 0. Fewer than 64 entries makes the
		/// indexer throw.
		/// </summary>
		public void GetECGStats(out int btStart,out int btEnd,out int btCount)
		{
			int count;
			btStart=255;
			btEnd=0;
			btCount=0;

			ECG newGen;

			for(count=0;count<MAX_DEVICES;count++)
			{
				newGen=((ECG)listECGs[count]);

				if((newGen.DeviceType!=(byte)255)&&(btStart==255))
				{
					btStart=(byte)count;
				}

				if(newGen.DeviceType!=(byte)255)
				{
					btEnd=(byte)count;
					btCount++;
				}
			}
		}

        [XmlElement("ECDList")]
		public ECG[] ECDList
		{
			get
			{
				ECG[] ecdFinal= new ECG[listECDs.Count];

				listECDs.CopyTo(ecdFinal);

				return ecdFinal;
			}

			set
			{
				if(value==null){
					return;
				}
				ECG[] ecgRef= (ECG[]) value;
				listECDs.Clear();

				foreach(ECG obj1 in ecgRef)
                    listECDs.Add(obj1);
			}
		}

        /// <summary>
        /// For each sensor in listECDs, rewrites any profile off mode of 17, 18 or 19 to 16; this
        /// changes the stored profiles because the Profiles getter hands back the same objects. The
        /// byte cast means 273 wraps to 17 and is rewritten too.
        /// </summary>
        public void SetSensorverrideTime()
        {

            foreach (ECG ecg in listECDs)
            {
                if (ecg is CyvetiaSensorECD)
                {
                    CyvetiaSensorECD sensor = (CyvetiaSensorECD)ecg;
                    foreach (CyvetiaSensorProfile profile in sensor.Profiles)
                    {
                        byte SensorOfMode = (byte)profile.sensor_off_mode;
                        if (SensorOfMode >= 17 && SensorOfMode <= 19)
                        {
                            profile.sensor_off_mode = 16;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Writes DC rather than this instance. Errors are written to the console and thrown on to
        /// the caller, which reports them.
        /// </summary>
        public void PageHomeSave(ECGs DC,string flieName)
        {
            if(m_File!=null)
            {
                try
                {
                    m_File.Close();
                    m_File=null;
                }
                catch(Exception){}
            }

            try
            {
                XmlSerializer obj = new XmlSerializer(typeof(ECGs));
                FileStream fs = new FileStream(flieName, FileMode.Create);
                obj.Serialize(fs,DC);
                fs.Close();
            }
            catch(Exception dumpEx)
            {
                Console.WriteLine(dumpEx.Message);
                throw;
            }
        }

        /// <summary>
        /// On any failure returns a new default ECGs with placeholders instead of null; use the
        /// bool overload when the caller must know whether loading worked.
        /// </summary>
        public ECGs PageHomeLoad(string fileName)
        {
            ECGs createdDC=null;
            
            try
            {
                XmlSerializer obj = new XmlSerializer(typeof(ECGs));
                m_File = new FileStream(fileName, FileMode.Open);
                createdDC = (ECGs)obj.Deserialize(m_File);
                m_File.Close();
                return createdDC;
            }
            catch(Exception)
            {
                createdDC=new ECGs();
            }
           
            return createdDC;
        }

        /// <summary>
        /// Returns true with the loaded object, or false with obj set to null.
        /// </summary>
        public bool PageHomeLoad(string fileName, out ECGs obj)
        {
            try
            {
                XmlSerializer xObj = new XmlSerializer(typeof(ECGs));
                m_File = new FileStream(fileName, FileMode.Open);
                obj = (ECGs)xObj.Deserialize(m_File);
                m_File.Close();
                return true;
            }
            catch (Exception)
            {
                obj = null;
            }

            return false;
        }

		/// <summary>
		/// Replaces the slot at newECG.Address in the list chosen by Extended; an address past the
		/// list end throws ArgumentOutOfRangeException.
		/// </summary>
		public void AddECGs(ECG newECG)
		{
			if(newECG.Extended==true)
			{
                listECDs[newECG.Address] = newECG;
			}
			else
			{
                listECGs[newECG.Address] = newECG;
			}
		}

        /// <summary>
        /// Returns the stored object, not a copy, so changes to it change the list entry.
        /// </summary>
        public ECG GetECGs(byte Address, bool bExtended)
        {
            ECG obj;

            if (bExtended == true)
            {
                obj = (ECG)listECDs[Address];
            }
            else
            {
                obj = (ECG)listECGs[Address];
            }

            return obj;
        }

        /// <summary>
        /// Swaps device data between two listECGs slots while each slot keeps its own Address: for
        /// nTo 2 and nFrom 5, slot 2 gets the copy of slot 5 relabelled address 2. Both entries
        /// become plain ECG copies made by the copy constructor.
        /// </summary>
        public void SwapAddress(int nTo, int nFrom)
        {
            ECG pTo = new ECG((ECG)listECGs[nTo]);
            ECG pFrom = new ECG((ECG)listECGs[nFrom]);

            byte btFromAddr = pFrom.Address;
            byte btToAddr = pTo.Address;

            pTo.Address = btFromAddr;
            pFrom.Address = btToAddr;

            listECGs[nTo] = pFrom;
            listECGs[nFrom] = pTo;
        }

        /// <summary>
        /// Returns the first switch in listECDs whose first profile has a target equal to the
        /// compare byte and whose on or off action pairs with the matching user-sequence pattern;
        /// the on check runs first, giving sequence 0, then the off check gives 1. With no match
        /// the result is new FoundSeq().
        /// </summary>
        public FoundSeq FindControllingSwitch(byte GroupID)
        {
            // GroupID 3 gives (6 | 0x81) = 0x87; the byte cast drops higher bits, so GroupID 64
            // gives 0x81, the same as group 0.
            byte toCompare = (byte)((GroupID << 1) | 0x81);

            foreach (ECG obj1 in listECDs)
            {
                if (obj1 is CyvetiaSwitchECD)
                {
                    CyvetiaSwitchECD swObject = (CyvetiaSwitchECD)obj1;
                    CyvetiaSwitchProfile xobj1 = swObject.Profiles[0];

                    if ((xobj1.SwitchTargets[0].Target == toCompare) || (xobj1.SwitchTargets[1].Target == toCompare) || (xobj1.SwitchTargets[2].Target == toCompare) || (xobj1.SwitchTargets[3].Target == toCompare))
                    {
                        // found an on type controller.1. 
                        if ((xobj1.Actions[0].Action == 0x90) || (xobj1.Actions[1].Action == 0x90)) //on func
                        {
                            // check for on vector.
                            if ((swObject.UserSequences[0].m_Action02 == 0xe9) && (swObject.UserSequences[0].m_Action03 == 0xea))
                            {
                                return new FoundSeq(obj1.Address, 0);
                            }
                        }

                        if ((xobj1.Actions[0].Action == 0x91) || (xobj1.Actions[1].Action == 0x91))// Off func
                        {
                            // check for on vector.
                            if ((swObject.UserSequences[1].m_Action02 == 0xe9) && (swObject.UserSequences[1].m_Action03 == 0xea))
                            {
                                return new FoundSeq(obj1.Address, 1);
                            }
                        }
                    }
                }
            }

            return new FoundSeq();
        }
    }
}
