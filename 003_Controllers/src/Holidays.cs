/*
 * Holds one holiday record, with a start date and a length in days, and turns it into display
 * text. ActivePeriod reads only StartDate and Duration, so both should be set before it is called.
 * The Database, ID, Code and Description properties are plain storage.
 */
using System;
using System.Data.SqlClient;
using Dali.Data;

namespace Controllers
{
    class Holidays
    {
        private string m_Database;
        private int m_ID;
        private string m_Code;
        private string m_Description;
        private System.DateTime m_StartDate;
        /// <summary>
        /// Length in whole days, counted inclusively from StartDate by ActivePeriod.
        /// </summary>
        private short m_Duration;

        public string Database
        {
            get
            {
                return this.m_Database;
            }
            set
            {
                this.m_Database = value;
            }
        }


        public string Description
        {
            get
            {
                return this.m_Description;
            }
            set
            {
                this.m_Description = value;
            }
        }


        public int ID
        {
            get
            {
                return this.m_ID;
            }
            set
            {
                this.m_ID = value;
            }
        }


        public string Code
        {
            get
            {
                return this.m_Code;
            }
            set
            {
                this.m_Code = value;
            }
        }


        public short Duration
        {
            get
            {
                return this.m_Duration;
            }
            set
            {
                this.m_Duration = value;
            }
        }


        public DateTime StartDate
        {
            get
            {
                return this.m_StartDate;
            }
            set
            {
                this.m_StartDate = value;
            }
        }



        public string ActivePeriod()
        {
            string sResult;
            string sTime;

            // Only a start year of exactly 2000 drops the year from the pattern, giving "December
            // 25". Any other year gives text such as "December 25, 2023". Month names come from
            // the current culture.
            if (m_StartDate.Year == 2000)
                sTime = "MMMM dd";
            else
                sTime = "MMMM dd, yyyy";

            sResult = m_StartDate.ToString(sTime);

            // A Duration of 1, 0 or a negative value shows the start date alone, with no range.
            if (m_Duration > 1)
            {
                // End is start plus Duration - 1 days, so 25 Dec with duration 3 shows "December 25 To
                // December 27", a three-day inclusive span.
                DateTime tmpEndDate = m_StartDate.AddDays(m_Duration - 1);
                sResult = sResult + " To " + tmpEndDate.ToString(sTime);
            }

            return sResult;
        }
    }
}
