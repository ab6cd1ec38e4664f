/*
 * Plain data holder for a group record, holding site, controller, building level, address, line,
 * category and selector IDs, and string fields for inputs, outputs, points, schedule, flags and
 * notes.
 */
using System;

namespace DALISQLHelper
{
    public class DALIGroup
    {
        public Int32 SiteID;
        public Int32 ControllerID;
        public Int32 BuildingLevel;
        public String Address;
        public String Line;
        public Int32 ID;
        public String Code;
        public String Description;
        public Int32 CategoryID;
        public String Inputs;
        public String Outputs;
        public String Points;
        public String Schedule;
        public String ScheduleFlags;
        public String NVs;
        public String Notes;
        public Int32 SelectorID;
    }
}
