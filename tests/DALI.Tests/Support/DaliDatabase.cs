using System;
using System.Configuration;
using System.Data.SqlClient;
using System.IO;
using System.Reflection;
using Dali.Common;
using SqlServerStandIn;

namespace DALI.Tests.Support
{
    /// <summary>
    /// Starts the SQL Server stand-in (stubs/SqlServer) in this process, on a free port of 127.0.0.1
    /// over a new database made from the schema, and points the DALIBuildings connection string of
    /// this process's configuration at it (DaliHelper.GetConnectionString()). Dispose stops it.
    /// </summary>
    public sealed class DaliDatabase : IDisposable
    {
        readonly TdsServer m_Server;
        readonly string m_File = Path.Combine(Path.GetTempPath(), "dali-" + Guid.NewGuid().ToString("N") + ".db");

        public DaliDatabase()
        {
            m_Server = new TdsServer(m_File, 0);
            m_Server.Start();
            ConnectionString = "Data Source=127.0.0.1," + m_Server.Port + ";Initial Catalog=DALIBuildings;User ID=sa;Password=dali;Connect Timeout=5";
            SetConnectionString(ConnectionString);
        }

        public string ConnectionString { get; private set; }

        /// <summary>Sets the DALIBuildings connection string of this process's configuration in memory.</summary>
        public static void SetConnectionString(string connectionString)
        {
            ConnectionStringSettingsCollection settings = ConfigurationManager.ConnectionStrings;
            // Mono's configuration sections are read-only through this flag.
            typeof(ConfigurationElement).GetField("readOnly", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(settings, false);
            settings.Remove(DaliHelper.ConnectionStringName);
            settings.Add(new ConnectionStringSettings(DaliHelper.ConnectionStringName, connectionString, "System.Data.SqlClient"));
        }

        public void Dispose()
        {
            m_Server.Stop();
            SqlConnection.ClearAllPools();
            foreach (string file in new[] { m_File, m_File + "-wal", m_File + "-shm" })
                File.Delete(file);
        }
    }
}
