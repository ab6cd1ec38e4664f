/*
 * Decodes a group's state from hex text into a status byte and a timer byte, then exposes single
 * status bits as flags and as readable text. Input shorter than four characters leaves the
 * previous values unchanged.
 */
using System;
using System.Globalization;

namespace DrameDex
{
    /// <summary>
    /// GroupInfo for each group.
    /// </summary>
    public class GroupInfo
    {

        private byte m_Status;
        public byte Status
        {
          get  { return m_Status;  }
           set  { m_Status = value; }
        }

        private byte m_Timer;
        public byte Timer
        {
            get { return m_Timer; }
            set { m_Timer = value; }
        }

        public bool Enabled
        {
            get
            {
                return (0x80 & m_Status) == 0x80;
            }

        }
        public bool IsOn
        {
            get
            {
                return (0x01 & m_Status) == 0x01;
            }

        }
        public bool IsOccupied
        {
            get
            {
                return (0x02 & m_Status) == 0x02;
            }

        }
        public bool IsOverriden
        {
            get
            {
                return (0x04 & m_Status) == 0x04;
            }

        }

        /// <summary>
        /// Reads the first two hex characters as the status and the next two as the timer, so
        /// "8305" gives status 0x83 (enabled, on, occupied) and timer 5. Characters after the
        /// fourth are ignored, and non-hex text makes Byte.Parse throw.
        /// </summary>
        public void Prime(string sInfo)
        {
          if(sInfo.Length >= 4 )
          {
            m_Status = System.Byte.Parse(sInfo.Substring(0, 2), System.Globalization.NumberStyles.HexNumber);
            m_Timer = System.Byte.Parse(sInfo.Substring(2,2), System.Globalization.NumberStyles.HexNumber);

          }                             
        }

        public override string ToString()
        {
            string sStatus = string.Empty;
            // A disabled group reports only "Disabled ", even when its on, override, occupied or
            // timer bits are set.
            if ((0x80 & m_Status) != 0x80 )
            {
                sStatus = "Disabled ";
            } else {
                sStatus = "Enabled ";
                  if((0x01 & m_Status) == 0x01 )
                  {
                      sStatus += "On ";
                  } else {
                      sStatus += "Off ";
                  }
                    if((0x04 & m_Status) == 0x04 )
                    {
                        sStatus += "Override ";
                    }
                       if((0x02 & m_Status) == 0x02 )
                       {
                           sStatus += "Occupied ";
                       }
                       // The timer is written in decimal, not in the hex it was parsed from.
                       sStatus += "Timer=" + m_Timer;
            } 

            return sStatus;
        }

    }
}
