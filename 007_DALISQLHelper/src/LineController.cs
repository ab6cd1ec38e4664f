/*
 * Plain data holder for one controller's settings: identity, location and coordinates, a time bias
 * with two text labels, network settings, two line strings and a building level.
 */
using System;

namespace DALISQLHelper
{
    public class LineController
    {
        public Int32 SiteID;
        public Int32 ControllerID;
        public String Description;
        public String Address;
        public DateTime CommisionDate;
        public String Location;
        public Double Longitude;
        public Double Latitude;
        public Int32 TimeBias;
        public String StandardText;
        public String SummerText;
        public String IPAddress;
        public String Submask;
        public String LineA;
        public String LineB;
        public Int32 BuildingLevel;
        public String Controllerdb;
    }
}
