/*
 * Loads an XML description of one line of the device at an IP, finds the switch controlling a
 * group, and sends that switch a run-sequence command. FindControllingSwitch stores the IP, line,
 * short address and sequence it found, and the parameterless SendSequenceOff reuses those stored
 * values.
 */
using Dali.Common;


namespace WizardXML
{
    public class ECDSupport
    {
        RenleLio.ECGs _DALILine = new RenleLio.ECGs();
        RenleLio.Comms _Cyvetia = new RenleLio.Comms();

        private string _IP;
        private byte _Line;
        private byte _shortAddress;
        private byte _SeqID;


        public ECDSupport()
        {
        }

        public bool LoadXML(string sIP, byte nLine)
        {

            string strFileloc;
            string access = DaliHelper.GetAccessDbFolder();
            strFileloc = access + @"\" + sIP;
            if (nLine == 0)
                strFileloc = strFileloc + "A";
            else
                strFileloc = strFileloc + "B";
            strFileloc = strFileloc + ".XML";

            RenleLio.ECGs ecgLines = new RenleLio.ECGs();
            if (_DALILine.PageHomeLoad(strFileloc, out ecgLines) == false)
            {
                strFileloc = access + @"\" + sIP;
                strFileloc = strFileloc + "_" + nLine.ToString();
                strFileloc = strFileloc + ".XML";

                if (_DALILine.PageHomeLoad(strFileloc, out ecgLines) == false)
                {
                    return false;
                }
            }
            // Only a successful load replaces the held data.
            _DALILine = ecgLines;
            return true;
        }

        public byte FindControllingSwitch(string sIP, byte nLine, byte nGroupID)
        {
            if (LoadXML(sIP, nLine) == false)
            {
                return 255;
            }
            // Takes a one-based group; byte arithmetic turns 0 into 255.
            nGroupID -= 1;

            RenleLio.FoundSeq result = _DALILine.FindControllingSwitch(nGroupID);
            // 255 signals failure; addresses of 64 or more are rejected.
            if (result.IsFound == true && result.ShortAddress < 64)
            {
                _IP = sIP;
                _Line = nLine;
                _shortAddress = result.ShortAddress;
                _SeqID = result.SeqID;
                return _shortAddress;
            }
            return 255;
        }
        public bool SendSequenceOff(string sIP, byte nLine, byte shortAddress, byte SeqID)
        {
            // Sends nothing and returns false if the address is 64 or more or the connection
            // fails.
            if (shortAddress < 64 && _Cyvetia.Connect(sIP) == true)
            {
                _Cyvetia.DALILine = nLine;
                _Cyvetia.SwitchRunSequence(shortAddress, SeqID);
                _Cyvetia.Disconnect();
                return true;
            }
            return false;
        }

        public bool SendSequenceOff()
        {
            if (_shortAddress < 64 && _Cyvetia.Connect(_IP) == true)
            {
                _Cyvetia.DALILine = _Line;
                _Cyvetia.SwitchRunSequence(_shortAddress, _SeqID);
                _Cyvetia.Disconnect();
                return true;
            }
            return false;
        }
    }
}
