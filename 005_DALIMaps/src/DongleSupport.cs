/*
 * Decides at runtime what the application is licensed to do from an attached PELTARODongle, and
 * keeps checking the dongle while the program runs. The constructor acquires the dongle,
 * DongleInitialise resets the timers and builds a challenge value, and DonglePrimeRuntime then
 * picks a dongle slot and sets the network count, the connect and status flags and a time limit
 * from the dongle's operating mode. DongleWatchDog_Timer, called repeatedly by the caller,
 * re-challenges the dongle about once a minute and exits the application if the challenge fails or
 * the time limit passes. The public fields carry these results to the rest of the program, and
 * DisplayTitle turns the mode into a window title.
 */
namespace DALIMaps
{

    using System;
    using System.Windows.Forms;



    public class DongleSupport
    {
        /// <summary>
        /// Slot of the dongle chosen by DonglePrimeRuntime; a value of 4 or more is treated
        /// throughout as no usable dongle.
        /// </summary>
        public int m_CurrentDongle;
        public PELTARODongle.TCISOperatingMode m_DongleMode;
        public uint m_DongleNetwork;
        public int m_DongleDelayCount;
        public DateTime m_DongleChallangeTime;
        public DateTime m_DongleStartTime;
        /// <summary>
        /// Minutes the program may run, counted from m_DongleStartTime, before DongleWatchDog_Timer
        /// exits; zero means no limit.
        /// </summary>
        public int m_DongleTimeCripple;
        public bool m_DongleAllowConnect;
        public int m_DongleChallange;
        public bool m_DongleAllowStatus;

        /// <summary>
        /// When true, every dongle call is skipped and fixed values are used; nothing in this class
        /// sets it.
        /// </summary>
        private bool m_TEST;

        private PELTARODongle m_Dongle = new PELTARODongle();

        //-------------------------------------------------------------------------
        public DongleSupport()
        {
            this.m_Dongle.PELTARODongleAcquire();
        }

        //-------------------------------------------------------------------------
        public void DongleInitialise()
        {
            this.m_DongleAllowStatus = false;
            // In test mode the timers and challenge value are left unset, which DoChallange and
            // DongleWatchDog_Timer tolerate because they also return early.
            if (this.m_TEST) return;

            this.m_Dongle.InitialiseDongles();

            this.m_DongleDelayCount = 3;
            this.m_DongleChallangeTime = System.DateTime.Now;
            this.m_DongleStartTime = System.DateTime.Now;
            this.m_Dongle.PELTARODongleAcquire();

            this.m_DongleNetwork = 0;
            // The challenge value made here is reused by every later DoChallange call, so this
            // method must run before the watchdog starts.
            this.m_DongleChallange = this.m_Dongle.PELTARODongleMakeChallengeIdentity();
            this.m_DongleAllowStatus = false;   // Default
        }

        //-------------------------------------------------------------------------
        public bool DoChallange()
        {
            // do challenge
            bool _bResult = true;
            if (!m_TEST)
            {
                // Checks the dongle in slot m_CurrentDongle, so DonglePrimeRuntime must have
                // chosen a slot first.
                if (!m_Dongle.PELTARODongleChallenge(m_CurrentDongle, m_DongleChallange))
                {
                    _bResult = false;
                }
            }
            return _bResult;

        }

        //-------------------------------------------------------------------------
        public void DonglePrimeRuntime()
        {
            DateTime _dateTime;
            Random _random = new Random();

            if (m_TEST)
            {
                m_DongleTimeCripple = 0;
                m_DongleNetwork = 200000;
                m_DongleAllowConnect = true;
                m_DongleAllowStatus = false;
                return;
            }

            m_DongleNetwork = 0;
            // We may have installed connected to a legal dongle.
            // We should accept the dongle whilever possible

            m_CurrentDongle = m_Dongle.PELTARODongleFindProduct(PELTARODongle.TCISProtectedProduct.PELTAROProductDCEmergencyMonitor);
            if (m_CurrentDongle >= 4)
            {
                m_CurrentDongle = m_Dongle.PELTARODongleFindProduct(PELTARODongle.TCISProtectedProduct.PELTAROProductDCBuildingMonitor);
                // Status display stays off only when an Emergency Monitor dongle was found; the
                // Normal branch below leaves this value as it is.
                m_DongleAllowStatus = true;
            }
            else
                m_DongleAllowStatus = false;

            if (m_CurrentDongle >= 4)
            {
                m_CurrentDongle = m_Dongle.PELTARODongleFindBeta();
            }



            m_DongleTimeCripple = 0;
            if (m_CurrentDongle >= 4)
            {
                // means we will never ever connect
                m_DongleNetwork = 1;
                m_DongleAllowConnect = false;
                m_DongleAllowStatus = true;     // Still display it
                // With NextDouble in [0, 1), 30 times it truncates to 0..29, so the limit falls
                // between 106 minutes (120 + 15 − 29) and 135 minutes (120 + 15 − 0).
                m_DongleTimeCripple = 120 + (15 - (int)(30d * _random.NextDouble()));
                return;
            }
            m_DongleMode = m_Dongle.PELTARODongleGetOpMode(m_CurrentDongle);
            switch (m_DongleMode)
            {
                case PELTARODongle.TCISOperatingMode.PELTAROModeBeta:
                    {
                        _dateTime = m_Dongle.PELTARODongleBetaDate(m_CurrentDongle);
                        // A date equal to PELTARONoBetaEndDate means the beta never expires.
                        if (_dateTime != m_Dongle.PELTARONoBetaEndDate)
                        {
                            if (DateTime.Now >= _dateTime)
                            {
                                MessageBox.Show("FSM Beta timeout");
                                Application.Exit();
                            }
                        }
                        if (m_Dongle.PELTARODongleBetaRunsLeft(m_CurrentDongle) == 0)
                        {
                            MessageBox.Show("FSM runs exceeded");
                            Application.Exit();
                        }
                        m_DongleTimeCripple = 0;    // No Cripple for beta
                        m_DongleNetwork = (uint)m_Dongle.PELTARODongleGetNetworks(m_CurrentDongle);
                        m_DongleAllowConnect = true;
                        m_DongleAllowStatus = true;

                    }
                    break;

                case PELTARODongle.TCISOperatingMode.PELTAROModeInstaller:
                    {
                        // The same rounding as above gives a limit from 2761 minutes (2880 + 120 −
                        // 239) to 3000 minutes (2880 + 120 − 0).
                        m_DongleTimeCripple = 2880 + (120 - (int)(240d * _random.NextDouble()));
                        m_DongleNetwork = (uint)m_Dongle.PELTARODongleGetNetworks(m_CurrentDongle);
                        m_DongleAllowConnect = true;
                        m_DongleAllowStatus = true;

                    }
                    break;

                // Normal mode is the only mode with no time limit that also keeps the status flag
                // chosen by the product search.
                case PELTARODongle.TCISOperatingMode.PELTAROModeNormal:
                    {
                        m_DongleTimeCripple = 0;
                        m_DongleNetwork = (uint)m_Dongle.PELTARODongleGetNetworks(m_CurrentDongle);
                        m_DongleAllowConnect = true;

                    }
                    break;

                default:
                    {
                        m_DongleNetwork = 1;
                        m_DongleAllowConnect = false;
                        m_DongleAllowStatus = true;     // Still display it
                        m_DongleTimeCripple = 120 + (15 - (int)(30d * _random.NextDouble()));

                    }
                    break;
            }
        }

        //-------------------------------------------------------------------------
        public string GetOperatingModeDescription()
        {
            
            // Uses the mode stored by DonglePrimeRuntime, so the text is only meaningful after
            // that call.
            return m_Dongle.PELTARODongleGetOpModeString(m_DongleMode);
        }

        //-------------------------------------------------------------------------
        public void DongleWatchDog_Timer()
        {
            TimeSpan _time;
            Random _random = new Random();


            if (m_TEST) return;


            // Minutes since the last challenge are compared with m_DongleDelayCount, which is
            // reset to 1 on every call, so a re-challenge happens once at least one minute has
            // passed.
            _time = DateTime.Now - m_DongleChallangeTime;
            m_DongleDelayCount = 1;
            // No challenge is made when no dongle slot was found; in that case only the time limit
            // below applies.
            if (m_CurrentDongle < 4)
            {
                if (_time.TotalMinutes >= m_DongleDelayCount)
                {
                    m_DongleChallangeTime = System.DateTime.Now;
                    _random.NextDouble();
                    m_DongleDelayCount = 3;

                    if (!DoChallange())
                    {
                        MessageBox.Show("Dongle not found. Contact your Lorsalix representative");
                        Application.Exit();
                    }
                }
            }
            // The limit runs from m_DongleStartTime, set in DongleInitialise, not from the last
            // challenge; for example a limit of 120 exits on the first tick after 120 minutes.
            if (m_DongleTimeCripple > 0)
            {
                _time = DateTime.Now - m_DongleStartTime;
                if (_time.TotalMinutes > m_DongleTimeCripple)
                {
                    MessageBox.Show("Unlicensed timeout. Contact your Lorsalix representative");
                    Application.Exit();
                }
            }
        }

        //-------------------------------------------------------------------------
        public string DisplayTitle()
        {
            // The title is the fixed name plus a licence code. For example, normal mode with 64
            // networks gives "DALIMaps - CybeVio - DCBMLIC-64".
            long _networkValue;

            string _s1 = "Building Monitor";

            string _s2 = "DCBMLIC-";

            // Applicaation Title
            string _sTitle = "DALIMaps - CybeVio";

            // The mode is read from the dongle again here rather than taken from m_DongleMode.
            switch (m_Dongle.PELTARODongleGetOpMode(m_CurrentDongle))
            {
                case PELTARODongle.TCISOperatingMode.PELTAROModeBeta:
                    {
                        _s2 += "FSM";
                    }
                    break;

                case PELTARODongle.TCISOperatingMode.PELTAROModeInstaller:
                    {
                        _s2 += "INST";
                    }
                    break;

                case PELTARODongle.TCISOperatingMode.PELTAROModeNormal:
                    {

                        // A false status flag in Normal mode means an Emergency Monitor dongle was
                        // found, so its own prefix replaces DCBMLIC-.
                        if (!m_DongleAllowStatus)
                        {
                            _s2 = "DCEMEV-";
                        }
                        _s1 += " Dongle";

                        _networkValue = m_Dongle.PELTARODongleGetNetworks(m_CurrentDongle);
                        // Network counts above 1000 show as U, so 2000 networks gives "DCBMLIC-U",
                        // while 64 gives "DCBMLIC-64".
                        if (_networkValue > 1000)
                            _s2 += "U";
                        else
                            _s2 += _networkValue.ToString("0");

                    }
                    break;

                default:
                    {
                        _s1 = "Unlicenced demonstration mode";
                        // With no recognised mode the title becomes "DALIMaps - CybeVio - No
                        // dongle present".
                        _s2 = "No dongle present";
                    }
                    break;
            }
            // Main Display
            return _sTitle + " - " + _s2;
        }
    }
}
