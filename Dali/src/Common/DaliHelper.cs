/*
 * Reads and writes two suite settings in the executable's .config: the Access database folder in
 * appSettings and the DALIBuildings connection string. The getters prefer the value this process
 * last saved over the configuration, so a write is seen at once. The writers save the file and
 * refresh the section, then set that cached value. The connection string can also be written into
 * another program's .config, and that leaves this process's cache untouched. RestartService stops
 * and then starts a Windows service.
 */
using System;
using System.Configuration;
using System.ServiceProcess;

namespace Dali.Common
{
    /// <summary>
    /// The suite's settings: the folder of the controllers' Access databases and the connection
    /// string of the DALIBuildings database, both kept in the program's .config file.
    /// </summary>
    public static class DaliHelper
    {
        public const string AccessDbFolderKey = "AccessDbFolder";
        public const string ConnectionStringName = "DALIBuildings";

        // The values this program saved last: Mono doesn't reload a section that it saved.
        static string s_SavedAccessDbFolder;
        static string s_SavedConnectionString;

        public static string GetAccessDbFolder()
        {
            // The lookup order is the cache, then appSettings, then empty, so the result is never
            // null and callers such as Path.Combine always get a string.
            return s_SavedAccessDbFolder ?? ConfigurationManager.AppSettings[AccessDbFolderKey] ?? string.Empty;
        }

        public static string GetConnectionString()
        {
            if (s_SavedConnectionString != null)
                return s_SavedConnectionString;
            ConnectionStringSettings setting = ConfigurationManager.ConnectionStrings[ConnectionStringName];
            return setting == null ? string.Empty : setting.ConnectionString;
        }

        public static void UpdateAccessDbFolder(string folder)
        {
            Configuration config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);
            // Removing the key before adding it leaves the key holding only the new folder.
            config.AppSettings.Settings.Remove(AccessDbFolderKey);
            config.AppSettings.Settings.Add(AccessDbFolderKey, folder);
            config.Save(ConfigurationSaveMode.Modified);
            ConfigurationManager.RefreshSection("appSettings");
            s_SavedAccessDbFolder = folder;
        }

        public static void UpdateConnectionString(string connectionString)
        {
            SaveConnectionString(ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None), connectionString);
            // The cache is set only after the save succeeded, because a failing save throws before
            // this line.
            s_SavedConnectionString = connectionString;
        }

        /// <summary>Updates the connection string in the .config of another program of the suite.</summary>
        public static void UpdateConnectionString(string exeName, string connectionString)
        {
            // Path.Combine returns exeName unchanged when it is rooted. OpenExeConfiguration then
            // opens that file with .config appended.
            string path = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exeName);
            SaveConnectionString(ConfigurationManager.OpenExeConfiguration(path), connectionString);
        }

        static void SaveConnectionString(Configuration config, string connectionString)
        {
            ConnectionStringSettings setting = config.ConnectionStrings.ConnectionStrings[ConnectionStringName];
            // A missing entry is added with the SqlClient provider name. An existing entry keeps
            // its provider and gets only the new string.
            if (setting == null)
                config.ConnectionStrings.ConnectionStrings.Add(new ConnectionStringSettings(ConnectionStringName, connectionString, "System.Data.SqlClient"));
            else
                setting.ConnectionString = connectionString;
            config.Save(ConfigurationSaveMode.Modified);
            ConfigurationManager.RefreshSection("connectionStrings");
        }

        public static void RestartService(string serviceName)
        {
            using (ServiceController service = new ServiceController(serviceName))
            {
                TimeSpan timeout = TimeSpan.FromSeconds(30);
                // A service that is already stopped goes straight to Start. Each wait throws a
                // timeout exception when the status is not reached within 30 seconds.
                if (service.Status != ServiceControllerStatus.Stopped)
                {
                    service.Stop();
                    service.WaitForStatus(ServiceControllerStatus.Stopped, timeout);
                }
                service.Start();
                service.WaitForStatus(ServiceControllerStatus.Running, timeout);
            }
        }
    }
}
