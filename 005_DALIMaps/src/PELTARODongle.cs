using System;
using System.Diagnostics;
using System.Windows.Forms;


namespace DALIMaps
{
    /// <summary>
    /// Summary description for PELTARODongle.
    /// </summary>
    public class PELTARODongle
    {
        /// <summary>
        /// Both Sentinel objects are static, so every PELTARODongle instance shares one key session and
        /// one set of challenge tables.
        /// </summary>
        static public SentinelKey oSentinelKey = new SentinelKey();
        static public SentinelKeysLicense oSentinelKeysLicense = new SentinelKeysLicense();
        public const int PELTAROMaxDongles = 4;
        /// <summary>
        /// There is one record per key slot, indexed 0 to PELTAROMaxDongles - 1. Lookups signal "none"
        /// by returning PELTAROMaxDongles + 1, which lies outside this range.
        /// </summary>
        private TCISLicenseInfoRecord[] PELTAROLicenseInfo = new TCISLicenseInfoRecord[PELTAROMaxDongles];
        public const UInt32 LorsalixDeveloperID = 0xA95240DE;
        private const int PELTAROUnlimitedNetworks = int.MaxValue;
        private const int PELTAROUnlimitedBetaRuns = int.MaxValue;
        /// <summary>
        /// This is set once, in InitialiseDongles, to the time of construction, and it marks "no
        /// end date". It is a moment in time rather than a fixed sentinel, so compare against it
        /// only within the same instance.
        /// </summary>
        public DateTime PELTARONoBetaEndDate;
        /// <summary>
        /// It holds the slot whose licence the shared session currently holds. PELTAROMaxDongles + 1
        /// means none, which forces the next challenge to reacquire.
        /// </summary>
        public int LastChallengeDongle;

        /// <summary>
        /// This resets one slot to the no-licence state. Indexes out of range are ignored without
        /// an error. BetaRunsLeft is set to unlimited so that a bad key is not mistaken for an
        /// exhausted trial.
        /// </summary>
        public void SetBadDongle(int dongle)
        {
            if (dongle >= 0 && dongle < PELTAROMaxDongles)
            {
                PELTAROLicenseInfo[dongle].Product = TCISProtectedProduct.PELTAROProductNone;
                PELTAROLicenseInfo[dongle].OperatingMode = TCISOperatingMode.PELTAROModeNoLicense;
                PELTAROLicenseInfo[dongle].BetaRunsLeft = PELTAROUnlimitedBetaRuns;
                PELTAROLicenseInfo[dongle].BetaEndDate = PELTARONoBetaEndDate;
                PELTAROLicenseInfo[dongle].NetworkLimit = 0;
                PELTAROLicenseInfo[dongle].ClientLimit = 0;
                PELTAROLicenseInfo[dongle].SeatsLimit = 0;
                PELTAROLicenseInfo[dongle].KeyVersion = 0;
            }
        }

        /// <summary>
        /// Any network limit read from a key at or above this value is stored as unlimited.
        /// </summary>
        public const int UnlimitedNetworksThreshold = 10794;

        /// <summary>
        /// These numbers are not the product codes stored on a key. Key code 0 maps to
        /// PELTAROProductAll (1), and so on up to key code 7, which maps to PELTAROProductDCWizard (8).
        /// </summary>
        public enum TCISProtectedProduct : int
        {
            PELTAROProductNone = 0,
            PELTAROProductAll,
            PELTAROProductHomeGate,
            PELTAROProductSchedulePlus,
            PELTAROProductOPC,
            PELTAROProductVirtualSwitch,
            PELTAROProductDCBuildingMonitor,
            PELTAROProductDCEmergencyMonitor,
            PELTAROProductDCWizard
        }

        /// <summary>
        /// Key code 0 maps to Normal (3). Key codes 1 and 2 keep their numbers, and any other code
        /// means no licence.
        /// </summary>
        public enum TCISOperatingMode : int
        {
            PELTAROModeNoLicense = 0,
            PELTAROModeBeta = 1,
            PELTAROModeInstaller = 2,
            PELTAROModeNormal = 3
        }


        public struct TCISLicenseInfoRecord
        {
            public TCISProtectedProduct Product;
            public TCISOperatingMode OperatingMode;
            public UInt32 BetaRunsLeft;
            public DateTime BetaEndDate;
            public UInt32 NetworkLimit;
            public UInt32 ClientLimit;
            public UInt32 SeatsLimit;
            public UInt32 KeyVersion;
        }

        internal void InitialiseDongles()
        {
            // Initialise all dongles to no license
            LastChallengeDongle = PELTAROMaxDongles + 1;
            // This must run before the loop below, because SetBadDongle copies this value into
            // every slot.
            PELTARONoBetaEndDate = DateTime.Now;
            for (int i = 0; i < PELTAROMaxDongles; i++)
            {
                SetBadDongle(i);
            }
        }

        /// <summary>
        /// Constructor, initialise the class and dongle data
        /// </summary>
        public PELTARODongle()
        {
            // Set up the license info array
            InitialiseDongles();
        }

        /// <summary>
        /// Dongle acquisition code
        /// </summary>
        public void PELTARODongleAcquire()
        {
            // Read and decode dongle data into individual dongle / license structures
            int i;
            int j;
            UInt32 DevID;
            UInt32 OpStatus;
            UInt32 OpValue;
            int MonthP;
            string ReadString;

            byte[] ReadByteArray = new Byte[256];
            // Acquisition moves the shared session onto the keys being read, so the next challenge
            // has to reacquire its own slot.
            LastChallengeDongle = PELTAROMaxDongles + 1; // i.e. none
            DevID = LorsalixDeveloperID;
            // Slots are filled in order. The first failure marks that slot bad and returns, so
            // later slots keep whatever they held before.
            for (i = 0; i < PELTAROMaxDongles; i++)
            {
                // Find the dongle
                if (i == 0)
                {
                    // Each slot gets up to four attempts (j runs from 1 to 4) before it is treated
                    // as empty.
                    j = 1;
                    // The first slot is requested with 2080 and every later slot with 3104.
                    // PELTARODongleChallenge repeats the same pattern, so the two must change
                    // together.
                    do
                    {
                        OpStatus = oSentinelKey.SFNTGetLicense(DevID, (UInt32)oSentinelKeysLicense.SOFTWARE_KEY,
                                                    (UInt32)SentinelKeysLicense.SentinelDefaultSoftwareKeyID, 2080);
                        j++;
                    } while (OpStatus != (UInt32)SentinelKeysFunc.SP_SUCCESS && j < 5);
                }
                else
                {
                    j = 1;
                    do
                    {
                        OpStatus = oSentinelKey.SFNTGetLicense(DevID, (UInt32)oSentinelKeysLicense.SOFTWARE_KEY,
                                                    (UInt32)SentinelKeysLicense.SentinelDefaultSoftwareKeyID, 3104);
                        j++;
                    } while (OpStatus != (UInt32)SentinelKeysFunc.SP_SUCCESS && j < 5);
                }


                if (OpStatus != (UInt32)SentinelKeysFunc.SP_SUCCESS)
                {
                    // No dongle here
                    Trace.WriteLine("No Lorsalix dongle found");
                    SetBadDongle(i);
                    return;
                }

                // Found a dongle, read the specific items,
                // reading from a dongle that isnt set for proper conduit 
                // access should fail with an error

                // Try to read the number of beta runs
                OpStatus = oSentinelKey.SFNTReadInteger((UInt16)SentinelKeysLicense.SP_ID_BETA_NUM_RUNS, out OpValue);
                if (OpStatus != (UInt32)SentinelKeysFunc.SP_SUCCESS)
                {
                    Trace.WriteLine("Cant read Beta_Num_Runs");
                    SetBadDongle(i);
                    return;
                }

                // Otherwise we have ok data, assign it directly to the dongle
                if (OpValue < 999)
                {
                    // A non zero number of runs is a trial license
                    PELTAROLicenseInfo[i].BetaRunsLeft = OpValue;
                    // Every acquisition of a trial key uses up one run on the key. The stored
                    // count is the value from before this decrement. Values of 999 or more mean
                    // the key is not a trial and are never decremented.
                    oSentinelKey.SFNTCounterDecrement((UInt16)SentinelKeysLicense.SP_ID_BETA_NUM_RUNS, 1);
                }
                else
                {
                    // Not a trial, set number of runs to max
                    PELTAROLicenseInfo[i].BetaRunsLeft = PELTAROUnlimitedBetaRuns;
                }

                // Try to read beta cutoff date
                for (j = 0; j < ReadByteArray.Length; j++)
                {
                    // Clearing the buffer guarantees the terminator loop below finds a zero after
                    // the string the key returns.
                    ReadByteArray[j] = 0;
                }
                OpStatus = oSentinelKey.SFNTReadString((UInt16)SentinelKeysLicense.SP_ID_BETA_END_DATE, ReadByteArray,
                                            (UInt32)ReadByteArray.Length);
                if (OpStatus != (UInt32)SentinelKeysFunc.SP_SUCCESS)
                {
                    Trace.WriteLine("Cant read Beta_CutoffDate");
                    SetBadDongle(i);
                    return;
                }

                j = 0;
                ReadString = string.Empty;
                // Bytes are taken up to the first zero, one character per byte.
                while (ReadByteArray[j] != 0)
                {
                    ReadString = ReadString + Convert.ToChar(ReadByteArray[j++]);
                }

                // The expected format is "yyyy/mm/dd". Only positions 0-3, 5-6 and 8-9 are parsed,
                // so the separators are never checked. For example, "2030/06/15" gives 15 June
                // 2030.
                if (ReadString == "0000/00/00")
                {
                    // Dates 0000/00/00 == no trial date
                    PELTAROLicenseInfo[i].BetaEndDate = PELTARONoBetaEndDate;
                }
                else
                {
                    // Otherwise, convert to a usable date
                    try
                    {
                        PELTAROLicenseInfo[i].BetaEndDate =
                          new DateTime(
                            Convert.ToInt32(ReadString.Substring(0, 4)), //Year
                            Convert.ToInt32(ReadString.Substring(5, 2)), // Month
                            Convert.ToInt32(ReadString.Substring(8, 2))); // Day
                    }
                    catch (Exception)
                    {
                        // A short or malformed string, or an impossible date such as month 13,
                        // falls back to the no-end-date marker instead of failing the slot.
                        PELTAROLicenseInfo[i].BetaEndDate = PELTARONoBetaEndDate;
                    }
                }

                // Network limits and unlimited flag
                OpStatus = oSentinelKey.SFNTReadInteger((UInt16)SentinelKeysLicense.SP_ID_NETWORK_LIMIT, out OpValue);
                if (OpStatus != (UInt32)SentinelKeysFunc.SP_SUCCESS)
                {
                    Trace.WriteLine("Cant read Network Limit");
                    SetBadDongle(i);
                    return;
                }
                PELTAROLicenseInfo[i].NetworkLimit = OpValue;

                // If value is set to anything over the thrreshold, assume unlimited networks
                if (OpValue >= UnlimitedNetworksThreshold)
                {
                    // For example, a stored 20000 becomes unlimited, while 10793 is kept as it is.
                    PELTAROLicenseInfo[i].NetworkLimit = PELTAROUnlimitedNetworks;
                }

                // Read client count
                OpStatus = oSentinelKey.SFNTReadInteger((UInt16)SentinelKeysLicense.SP_ID_CLIENTS, out OpValue);
                if (OpStatus != (UInt32)SentinelKeysFunc.SP_SUCCESS)
                {
                    Trace.WriteLine("Cant read Clients");
                    SetBadDongle(i);
                    return;
                }
                PELTAROLicenseInfo[i].ClientLimit = OpValue;

                // Read seat count
                OpStatus = oSentinelKey.SFNTReadInteger((UInt16)SentinelKeysLicense.SP_ID_SEATS, out OpValue);
                if (OpStatus != (UInt32)SentinelKeysFunc.SP_SUCCESS)
                {
                    Trace.WriteLine("Cant read Seats");
                    SetBadDongle(i);
                    return;
                }
                PELTAROLicenseInfo[i].SeatsLimit = OpValue;

                // Try to read license product
                OpStatus = oSentinelKey.SFNTReadInteger((UInt16)SentinelKeysLicense.SP_ID_PRODUCT_ID, out OpValue);
                if (OpStatus != (UInt32)SentinelKeysFunc.SP_SUCCESS)
                {
                    Trace.WriteLine("Cant read Product_ID");
                    SetBadDongle(i);
                    return;
                }
                switch (OpValue) // Convert this to a product value
                {
                    case 0:
                        PELTAROLicenseInfo[i].Product = TCISProtectedProduct.PELTAROProductAll;
                        break;
                    case 1:
                        PELTAROLicenseInfo[i].Product = TCISProtectedProduct.PELTAROProductHomeGate;
                        break;
                    case 2:
                        PELTAROLicenseInfo[i].Product = TCISProtectedProduct.PELTAROProductSchedulePlus;
                        break;
                    case 3:
                        PELTAROLicenseInfo[i].Product = TCISProtectedProduct.PELTAROProductOPC;
                        break;
                    case 4:
                        PELTAROLicenseInfo[i].Product = TCISProtectedProduct.PELTAROProductVirtualSwitch;
                        break;
                    case 5:
                        PELTAROLicenseInfo[i].Product = TCISProtectedProduct.PELTAROProductDCBuildingMonitor;
                        break;
                    case 6:
                        PELTAROLicenseInfo[i].Product = TCISProtectedProduct.PELTAROProductDCEmergencyMonitor;
                        break;
                    case 7:
                        PELTAROLicenseInfo[i].Product = TCISProtectedProduct.PELTAROProductDCWizard;
                        break;
                    default:
                        PELTAROLicenseInfo[i].Product = TCISProtectedProduct.PELTAROProductNone;
                        break;
                }

                // Try to read operating mode
                OpStatus = oSentinelKey.SFNTReadInteger((UInt16)SentinelKeysLicense.SP_ID_OP_MODE, out OpValue);
                if (OpStatus != (UInt32)SentinelKeysFunc.SP_SUCCESS)
                {
                    Trace.WriteLine("Cant read Product_Mode");
                    SetBadDongle(i);
                    return;
                }
                switch (OpValue) // Convert this to a mode value
                {
                    case 0:
                        PELTAROLicenseInfo[i].OperatingMode = TCISOperatingMode.PELTAROModeNormal;
                        break;
                    case 1:
                        PELTAROLicenseInfo[i].OperatingMode = TCISOperatingMode.PELTAROModeBeta;
                        break;
                    case 2:
                        PELTAROLicenseInfo[i].OperatingMode = TCISOperatingMode.PELTAROModeInstaller;
                        break;
                    default:
                        PELTAROLicenseInfo[i].OperatingMode = TCISOperatingMode.PELTAROModeNoLicense;
                        break;
                }

                // Read protocol key version for this dongle
                OpStatus = oSentinelKey.SFNTReadInteger(
                    (UInt16)SentinelKeysLicense.SP_ID_KEY_VERSION, out OpValue);
                if (OpStatus != (UInt32)SentinelKeysFunc.SP_SUCCESS)
                {
                    Trace.WriteLine("Cant read Key Version");
                    SetBadDongle(i);
                    return;
                }
                PELTAROLicenseInfo[i].KeyVersion = OpValue;
            } // Next Dongle


        }

        /// <summary>
        /// Find a dongle for a given product
        /// </summary>
        public int PELTARODongleFindProduct(TCISProtectedProduct CheckProduct)
        {
            int i;
            // First look for normal runtime mode only

            for (i = 0; i < PELTAROMaxDongles; i++)
            {
                // A normal-mode key for the exact product wins over the installer fallback below.
                // Within each pass, the lowest slot number wins.
                if (PELTAROLicenseInfo[i].Product == CheckProduct &&
                   PELTAROLicenseInfo[i].OperatingMode == TCISOperatingMode.PELTAROModeNormal)
                {
                    return i;
                }
            }

            // Failing that, look for Installer / Developer mode
            for (i = 0; i < PELTAROMaxDongles; i++)
            {
                // Only an all-products installer key qualifies here. An installer key for a single
                // product is never returned.
                if (PELTAROLicenseInfo[i].Product == TCISProtectedProduct.PELTAROProductAll &&
                   PELTAROLicenseInfo[i].OperatingMode == TCISOperatingMode.PELTAROModeInstaller)
                {
                    return i;
                }
            }


            // Licenses may be correct product, but invalid mode only
            // Failing return we didnt find it
            return PELTAROMaxDongles + 1; // No match
        }

        /// <summary>
        /// Given a dongle, tell if its operating mode
        /// </summary>
        public TCISOperatingMode PELTARODongleGetOpMode(int Dongle)
        {
            // Tell us the operating mode of a given dongle
            if (Dongle < 0 || Dongle >= PELTAROMaxDongles)
            {
                Trace.WriteLine("Dongle out of range in challenge");
                return TCISOperatingMode.PELTAROModeNoLicense;
            }

            return PELTAROLicenseInfo[Dongle].OperatingMode;
        }

        /// <summary>
        /// Given a dongle, tell how many networks it is licensed for
        /// </summary>
        public uint PELTARODongleGetNetworks(int Dongle)
        {
            // Tell us the licensed network limit for this dongle
            if (Dongle < 0 || Dongle >= PELTAROMaxDongles)
            {
                Trace.WriteLine("Dongle out of range in challenge");
                return 0;
            }

            return PELTAROLicenseInfo[Dongle].NetworkLimit;
        }

        /// <summary>
        /// Find a beta key, if any
        /// </summary>
        public int PELTARODongleFindBeta()
        {
            for (int i = 0; i < PELTAROMaxDongles; i++)
            {
                // Only an all-products key in beta mode counts. Beta keys for a single product are
                // not found.
                if (PELTAROLicenseInfo[i].Product == TCISProtectedProduct.PELTAROProductAll &&
                    PELTAROLicenseInfo[i].OperatingMode == TCISOperatingMode.PELTAROModeBeta)
                {
                    return i;
                }
            }

            // Failing these we didnt find it
            return PELTAROMaxDongles + 1; // no licenses
        }

        /// <summary>
        /// Challenge call to prevent easy cracking of memory resident nonsense
        /// </summary>
        public int PELTARODongleMakeChallengeIdentity()
        {
            // Makes a challenge out of the current time
            DateTime Date = DateTime.Now;
            int Year = Date.Year;
            int Month = Date.Month;
            // For example, March 2024 gives (24 * 12 + 3) % 500 = 291. The result indexes the
            // first dimension of the challenge and response tables, and stays within 0 to 499 for
            // any year from 2000 on.
            int Identity = ((Year - 2000) * 12 + Month) % 500; //We just wrap the challenges
            return Identity;
            // Returns a number between 0 and 499.
        }

        /// <summary>
        /// Given an identity, try to challenge a dongle
        /// </summary>
        public bool PELTARODongleChallenge(int Dongle, int Identity)
        {
            Int64 Status;
            int i;
            byte[] ResponseArray = new byte[4];
            bool Result = false;

            if (Dongle < 0 || Dongle >= PELTAROMaxDongles)
            {
                Trace.WriteLine("Dongle out of range in challenge");
                return Result;
            }

            // see if the context is valid
            if (Dongle != LastChallengeDongle)
            {
                // Reacquiring is skipped when the session already holds this slot's licence.
                Int64 DevIDs = (Int64)LorsalixDeveloperID;

                // context has changed, 
                // find the dongle
                for (i = 0; i <= Dongle; i++)
                {
                    // find the dongle specified
                    if (i == 0)
                    {
                        Status = (Int64)oSentinelKey.SFNTGetLicense((UInt32)DevIDs, (UInt32)oSentinelKeysLicense.SOFTWARE_KEY,
                                                (UInt32)SentinelKeysLicense.SentinelDefaultSoftwareKeyID, 2080);
                    }
                    else
                    {
                        Status = (Int64)oSentinelKey.SFNTGetLicense((UInt32)DevIDs, (UInt32)oSentinelKeysLicense.SOFTWARE_KEY,
                                                (UInt32)SentinelKeysLicense.SentinelDefaultSoftwareKeyID, 3104);
                    }

                    if (Status != (long)SentinelKeysFunc.SP_SUCCESS)
                    {
                        Trace.WriteLine("Could not find dongle during challenge");
                        SetBadDongle(Dongle);
                        return Result;
                    }
                }

                // If we got a license we were able to create the context of the dongle we want to challenge
                LastChallengeDongle = Dongle;
            }

            // Sort out the challenge / response array stuff
            // Copy the challenge information from our challenge record
            byte[] ChallengeArray = new byte[500];
            // Only the first four bytes of the buffer are filled and sent.
            for (i = 0; i < 4; i++)
            {
                ChallengeArray[i] = oSentinelKeysLicense.QUERY_SP_CHALLENGE_AES_SP_SIMPLE_QUERY[Identity, i];
            }

            // Try query the context
            Status = oSentinelKey.SFNTQueryFeature((UInt32)SentinelKeysLicense.Challenge_AES_SP_Simple_Query, 1,
                                       ChallengeArray, 4, ResponseArray, 4);

            if (Status == (UInt32)SentinelKeysFunc.SP_SUCCESS)
            {
                // got a response, compare it to the vendor predefined response
                Result = true;
                // All four response bytes must match. The loop does not stop at the first
                // mismatch.
                for (i = 0; i < 4; i++)
                {
                    if (ResponseArray[i] != oSentinelKeysLicense.RESPONSE_SP_CHALLENGE_AES_SP_SIMPLE_QUERY[Identity, i])
                    {
                        Result = false;
                    }
                }
            }

            return Result;
        }

        ~PELTARODongle()
        {
        }

        /// <summary>
        /// Convert the Lorsalix enumerations / value records to a human readable form
        /// </summary>
        public string PELTARODongleGetOpModeString(TCISOperatingMode Mode)
        {
            string ReturnValue;

            // Beta mode is shown to users as "FSM".
            switch (Mode)
            {
                case TCISOperatingMode.PELTAROModeBeta:
                    ReturnValue = "FSM";
                    break;
                case TCISOperatingMode.PELTAROModeInstaller:
                    ReturnValue = "Installer";
                    break;
                case TCISOperatingMode.PELTAROModeNormal:
                    ReturnValue = "Normal";
                    break;
                default:
                    ReturnValue = "Unlicenced";
                    break;
            }

            return ReturnValue;
        }

        /// <summary>
        /// Given a dongle, tell if its operating mode PRJ-3416
        /// </summary>
        public TCISOperatingMode PELTARODongleGetOpMode(long Dongle)
        {
            // Tell us the operating mode of a given dongle
            if (Dongle < 0 || Dongle >= PELTAROMaxDongles)
            {
                // The long overloads behave like the int versions, but they write no trace for an
                // index out of range.
                return TCISOperatingMode.PELTAROModeNoLicense;
            }

            return PELTAROLicenseInfo[Dongle].OperatingMode;
        }

        /// <summary>
        /// Given a dongle, tell how many networks it is licensed for PRJ-3416
        /// </summary>
        public long PELTARODongleGetNetworks(long Dongle)
        {
            // Tell us the licensed network limit for this dongle
            if (Dongle < 0 || Dongle >= PELTAROMaxDongles)
            {
                return 0;
            }

            return PELTAROLicenseInfo[Dongle].NetworkLimit;
        }

        /// <summary>
        /// Given a dongle, tell the date my its beta day PRJ-3416
        /// </summary>
        public DateTime PELTARODongleBetaDate(long Dongle)
        {
            if (Dongle < 0 || Dongle >= PELTAROMaxDongles)
            {
                // For a slot out of range, the current time is returned, in the same way that the
                // no-end-date marker holds a current time.
                return System.DateTime.Now;
            }

            return PELTAROLicenseInfo[Dongle].BetaEndDate;
        }

        /// <summary>
        /// Given a dongle, tell how many beta runs it has left PRJ-3416
        /// </summary>
        public long PELTARODongleBetaRunsLeft(long Dongle)
        {
            if (Dongle < 0 || Dongle >= PELTAROMaxDongles)
            {
                return 0;
            }

            // A value of int.MaxValue here means the key is not a trial.
            return PELTAROLicenseInfo[Dongle].BetaRunsLeft;
        }
    }
}
