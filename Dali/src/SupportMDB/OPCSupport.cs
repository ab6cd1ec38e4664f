using System.Data.OleDb;

namespace DaliSupportMDB
{
    /// <summary>
    /// A controller's own Access database (.mdb: Project, Groups, Timer, Sequences, Holidays),
    /// opened through the Jet OLE DB provider. Open and the queries throw what the provider
    /// throws; where Jet isn't installed, Open fails.
    /// </summary>
    public class OPCSupport
    {
        private OleDbConnection m_Connection;

        public void Open(string FullPath)
        {
            Close();
            m_Connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + FullPath);
            m_Connection.Open();
        }

        /// <summary>The caller reads and closes the reader before the next statement.</summary>
        public OleDbDataReader RetrieveList(string sSQL)
        {
            return new OleDbCommand(sSQL, m_Connection).ExecuteReader();
        }

        /// <summary>Runs a statement; its "?" placeholders take the values in their order.</summary>
        public int ExecuteSql(string sSQL, params object[] Values)
        {
            OleDbCommand cmd = new OleDbCommand(sSQL, m_Connection);
            foreach (object value in Values)
                cmd.Parameters.AddWithValue("?", value ?? System.DBNull.Value);
            return cmd.ExecuteNonQuery();
        }

        public void Close()
        {
            if (m_Connection != null)
                m_Connection.Close();
            m_Connection = null;
        }
    }
}
