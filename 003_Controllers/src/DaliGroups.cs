/*
 * Holds one group record as four plain read/write properties (a database name, a numeric ID, a
 * code and a description), with no validation or database access of its own.
 */
using System.Data.SqlClient;
using Dali.Data;

namespace Controllers
{
    class DaliGroups
    {
        /// <summary>
        /// Every setter stores the value as given, so null or empty strings pass through unchanged,
        /// and ID stays zero until it is set.
        /// </summary>
        private string m_Database;
        private int m_ID;
        private string m_Code;
        private string m_Description;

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
    }
}
