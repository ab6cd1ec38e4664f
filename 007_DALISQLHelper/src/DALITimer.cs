/*
 * Holds plain data types for timers, holidays, sequences and commands, none with any behaviour.
 * DALISchedule fills the first three through its Extract methods, and PrimeHoliday reads a
 * ControllerHoliday back. A sequence keeps all its steps in one string.
 */
using System;

namespace DALISQLHelper
{
    public class DALITimer
    {
        public Int32 SiteID;
        public Int32 ControllerID;
        public Int32 ID;
        public String Code;
        public String Description;
        public bool Enabled;
        public bool Suspended;
        public DateTime StartDate;
        public Int16 Duration;
        public byte Frequency;
        public Int32 Mask;
        public Int32 Style;
        public Int32 StartTime;
        public Int32 EndTime;
        public Int32 Interval; 
    }

    public class ControllerHoliday
    {
        public Int32 SiteID;
        public Int32 ControllerID;
        public Int32 ID;
        public String Code;
        public String Description;
        public bool Enabled;
        public DateTime StartDate;
        public Int16 Duration; 
    }

    public class DALISequence
    {
        public Int32 SiteID;
        public Int32 ControllerID;
        public Int32 ID;
        public String Code;
        public String Description;
        public bool Enabled;
        public String Steps;
    }

    /// <summary>
    /// DALICommand uses a byte ID, unlike the Int32 IDs of the other types here.
    /// </summary>
    public class DALICommand
    {
        public byte ID;
        public String Description;
    }
}
