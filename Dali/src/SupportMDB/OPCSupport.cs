using System.Data.Common;
using System.Data.OleDb;

namespace DaliSupportMDB
{
    /// <summary>
    /// A controller's own Access database (.mdb: Project, Groups, Timer, Sequences, Holidays),
    /// opened through the Jet OLE DB provider. Open and the queries throw what the provider
    /// throws; where OLE DB or Jet isn't installed, Open fails.
    /// </summary>
    public class OPCSupport
    {
        private DbConnection m_Connection;

        public void Open(string FullPath)
        {
            Close();
            // Through the provider's factory: where OLE DB isn't implemented, no connection is
            // made (whose clean-up would fail later) and GetFactory throws instead.
            m_Connection = DbProviderFactories.GetFactory("System.Data.OleDb").CreateConnection();
            m_Connection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + FullPath;
            m_Connection.Open();
        }

        /// <summary>The caller reads and closes the reader before the next statement.</summary>
        public OleDbDataReader RetrieveList(string sSQL)
        {
            return (OleDbDataReader)Command(sSQL).ExecuteReader();
        }

        /// <summary>Runs a statement; its "?" placeholders take the values in their order.</summary>
        public int ExecuteSql(string sSQL, params object[] Values)
        {
            DbCommand cmd = Command(sSQL);
            foreach (object value in Values)
            {
                DbParameter parameter = cmd.CreateParameter();
                parameter.Value = value ?? System.DBNull.Value;
                cmd.Parameters.Add(parameter);
            }
            return cmd.ExecuteNonQuery();
        }

        private DbCommand Command(string sSQL)
        {
            DbCommand cmd = m_Connection.CreateCommand();
            cmd.CommandText = sSQL;
            return cmd;
        }

        public void Close()
        {
            if (m_Connection != null)
                m_Connection.Close();
            m_Connection = null;
        }
    }
}
