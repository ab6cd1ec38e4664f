/*
 * Holds one gateway's settings as a plain mutable record: a database name, a full path, a
 * description, a numeric ID and level, an IP string, two loop strings and a marked flag.
 */
using System.Windows.Forms;
using System.Data.Sql;
    using System.Data.SqlClient;
    namespace Controllers
{
    /// <summary>
    /// Every property reads or writes its backing field directly, with no checks, so any value,
    /// including null or an empty string, is stored as given.
    /// </summary>
    class Gateway
    {
        /// <summary>
        /// Until assigned, the string fields stay null, ID and Level stay 0 and Marked stays false,
        /// since no constructor sets them.
        /// </summary>
        string m_Database;
        public string Database
        {
            get { return m_Database; }
            set { m_Database = value; }
        }
        string m_FullPath;
        public string FullPath
        {
            get { return m_FullPath; }
            set { m_FullPath = value; }
        }
        string m_Description;
        public string Description
        {
            get { return m_Description; }
            set { m_Description = value; }
        }
        int m_ID;
        public int ID
        {
            get { return m_ID; }
            set { m_ID = value; }
        }
        int m_Level;
        public int Level
        {
            get { return m_Level; }
            set { m_Level = value; }
        }
        string m_IP;
        public string IP
        {
            get { return m_IP; }
            set { m_IP = value; }
        }
        string m_LoopA;
        public string LoopA
        {
            get { return m_LoopA; }
            set { m_LoopA = value; }
        }
        string m_LoopB;
        public string LoopB
        {
            get { return m_LoopB; }
            set { m_LoopB = value; }
        }
        bool m_Marked;
        public bool Marked
        {
            get { return m_Marked; }
            set { m_Marked = value; }
        }
    }
}
