/*
 * Plain data holder pairing a site-scoped ID with a name, description and list string.
 */
using System;
using System.Collections.Generic;

namespace DALISQLHelper
{
    public class DALICustom
    {
        public Int32 ID; 
        public Int32 SiteID; 
        public String Name; 
        public String Description; 
        public String List; 
    }
}
