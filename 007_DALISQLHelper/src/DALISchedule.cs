/*
 * Carries one schedule row that can stand for a timer, a holiday or a sequence, and converts to
 * and from those narrower types by copying the matching fields. ExtractTimer, ExtractHoliday and
 * ExtractSequence each build a new object from a subset of the fields. PrimeHoliday does the
 * reverse for a holiday and resets the Sch* fields. No Extract method copies ControllerID or
 * Suspended, so a caller that needs them must set them on the result.
 */
using System;

namespace DALISQLHelper
{
    public class DALISchedule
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
        public DateTime TriggerTime;
        public Int32 Done;
        public Int32 SchID;
        public String SchName;
        public String SchDescription;
        public String SchList;
        public Int32 SchType;
        public String Data;

        public DALITimer ExtractTimer()
        {
            DALITimer timer = new DALITimer();
            timer.ID = ID;
            timer.Code = Code;
            timer.SiteID = SiteID;
            timer.Description = Description;
            timer.Enabled = Enabled;
            timer.StartDate = StartDate;
            timer.Duration = Duration;
            timer.Frequency = Frequency;
            timer.Mask = Mask;
            timer.Style = Style;
            timer.StartTime = StartTime;
            timer.EndTime = EndTime;
            timer.Interval = Interval; 
            return timer;
        }

        /// <summary>
        /// Copies only identity, the enabled flag, start date and duration; frequency, mask, style
        /// and the times are dropped.
        /// </summary>
        public ControllerHoliday ExtractHoliday()
        {
            ControllerHoliday hol = new ControllerHoliday();

            hol.ID = ID;
            hol.Code = Code;
            hol.SiteID = SiteID;
            hol.Description = Description;
            hol.Enabled = Enabled;
            hol.StartDate = StartDate;
            hol.Duration = Duration;
            return hol;
        }

        public DALISequence ExtractSequence()
        {
            DALISequence seq = new DALISequence();

            seq.ID = ID;
            seq.Code = Code;
            seq.SiteID = SiteID;
            seq.Description = Description;
            seq.Enabled = Enabled;
            // The sequence's step text comes from the generic Data field, which timers and
            // holidays do not use.
            seq.Steps = Data;
            return seq;
        }

        /// <summary>
        /// Only the Sch* strings start empty; Code, Description and Data stay null until assigned.
        /// </summary>
        public DALISchedule()
        {
            SchName = String.Empty;
            SchDescription = String.Empty;
            SchList = String.Empty;
        }

        public void PrimeHoliday(ControllerHoliday hol)
        {
            ID = hol.ID;
            Code = hol.Code;
            SiteID = hol.SiteID;
            Description = hol.Description;
            Enabled = hol.Enabled;
            StartDate = hol.StartDate;
            Duration = hol.Duration;
            ControllerID = hol.ControllerID; 
            // Clears the Sch* fields and fixes SchType at 1; fields not assigned here, such as
            // Mask, Style or Suspended, keep whatever values this object already held.
            SchID = 0;
            SchName = String.Empty;
            SchDescription = String.Empty;
            SchList = String.Empty;
            SchType = 1;
            Data = String.Empty;
        }

    }
}
