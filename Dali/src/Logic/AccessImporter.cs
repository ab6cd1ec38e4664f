using System;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Linq;
using Dali.Common;
using Dali.Data;
using DaliSupportMDB;

namespace Dali.Logic
{
    /// <summary>
    /// Copies a controller's Access database (in the data folder) into the DALIBuildings tables:
    /// its Project row as the controller, its enabled groups, timers and sequences and its
    /// holidays; and back: the timers', sequences' and holidays' settings into the Access
    /// database. Each call returns false, and logs why, when a database can't be read or written.
    /// </summary>
    public class AccessImporter
    {
        private OPCSupport m_DB = new OPCSupport();

        /// <summary>Imports the controller of an Access database, replacing what was stored for it.</summary>
        public bool Import(string mdbPath)
        {
            return Run(() => mdbPath, db =>
            {
                ControllerInfo info = ReadProject(Path.GetFileName(mdbPath));
                db.ControllerInfo.DeleteAllOnSubmit(db.ControllerInfo.Where(c => c.SiteId == info.SiteId && c.ControllerId == info.ControllerId));
                CopyDetails(db, info.SiteId, info.ControllerId);
                db.ControllerInfo.InsertOnSubmit(info);
            });
        }

        /// <summary>Imports again the groups, timers, sequences and holidays of a stored controller.</summary>
        public bool ImportDetails(ControllerInfo cInfo)
        {
            return Run(() => DatabasePath(cInfo), db => CopyDetails(db, cInfo.SiteId, cInfo.ControllerId));
        }

        /// <summary>Writes a stored controller's timers, sequences and holidays into its Access database.</summary>
        public bool Export(ControllerInfo cInfo)
        {
            return Run(() => DatabasePath(cInfo), db =>
            {
                foreach (Timer t in db.Timer.Where(t => t.SiteId == cInfo.SiteId && t.ControllerId == cInfo.ControllerId))
                    m_DB.ExecuteSql("UPDATE Timer SET StartDate = ?, Duration = ?, Frequency = ?, Mask = ?, Style = ?, StartTime = ?, EndTime = ?, [Interval] = ? WHERE ID = ?",
                        t.StartDate, t.Duration, t.Frequency, t.Mask, t.Style, t.StartTime, t.EndTime, t.Interval, t.Id);
                foreach (Sequence s in db.Sequence.Where(s => s.SiteId == cInfo.SiteId && s.ControllerId == cInfo.ControllerId))
                    m_DB.ExecuteSql("UPDATE Sequences SET Steps = ? WHERE ID = ?", s.Steps ?? string.Empty, s.Id);
                foreach (Holiday h in db.Holiday.Where(h => h.SiteId == cInfo.SiteId && h.ControllerId == cInfo.ControllerId))
                    m_DB.ExecuteSql("UPDATE Holidays SET [Date] = ?, Duration = ? WHERE ID = ?", h.StartDate, h.Duration, h.Id);
            });
        }

        private static string DatabasePath(ControllerInfo cInfo)
        {
            return Path.Combine(DaliHelper.GetAccessDbFolder(), cInfo.Controllerdb.Trim());
        }

        /// <summary>
        /// Opens the Access database, runs the copy and submits what it changed in DALIBuildings.
        /// A database that can't be named (no controller, or none stored for it) fails like one
        /// that can't be opened.
        /// </summary>
        private bool Run(Func<string> databasePath, Action<DALIBuildings> copy)
        {
            string mdbPath = null;
            try
            {
                mdbPath = databasePath();
                m_DB.Open(mdbPath);
                using (DALIBuildings db = new DALIBuildings(DaliHelper.GetConnectionString()))
                {
                    copy(db);
                    db.SubmitChanges();
                }
                return true;
            }
            catch (Exception e)
            {
                DaliLogger.Error("Access database " + mdbPath + " not copied.", e);
                return false;
            }
            finally
            {
                m_DB.Close();
            }
        }

        private ControllerInfo ReadProject(string sDatabase)
        {
            using (OleDbDataReader odr = m_DB.RetrieveList("SELECT * FROM Project"))
            {
                odr.Read();
                return new ControllerInfo
                {
                    Controllerdb = sDatabase,
                    SiteId = Value<int>(odr, "SiteID").Value,
                    ControllerId = Value<int>(odr, "AltSiteID").Value,
                    Description = Text(odr, "Description"),
                    Address = Text(odr, "Address"),
                    Location = Text(odr, "Location"),
                    Longitude = Value<double>(odr, "Longitude"),
                    Latitude = Value<double>(odr, "Latitude"),
                    TimeBias = Value<int>(odr, "TimeBias"),
                    StandardText = Text(odr, "StandardText"),
                    SummerText = Text(odr, "SummerText"),
                    IPAddress = Text(odr, "IPAddress"),
                    SubnetMask = Text(odr, "Subnetmask"),
                    LineA = Text(odr, "LoopA"),
                    LineB = Text(odr, "LoopB"),
                    BuildingLevel = Value<int>(odr, "Level")
                };
            }
        }

        /// <summary>
        /// Reads the Access database's groups, timers, sequences and holidays, then replaces the
        /// controller's stored ones (and submits what is queued) by them.
        /// </summary>
        private void CopyDetails(DALIBuildings db, int SiteID, int ControllerID)
        {
            var groups = Rows("SELECT * FROM Groups WHERE Enabled = true ORDER BY ID").Select(r => new Group
            {
                SiteId = SiteID, ControllerId = ControllerID, Id = Value<int>(r, "ID"), Code = Text(r, "Code"), Description = Text(r, "Description"),
                CategoryId = Value<int>(r, "CategoryID"), Inputs = Text(r, "Inputs"), Outputs = Text(r, "Outputs"), Points = Text(r, "Points"),
                Schedule = Text(r, "Schedule"), ScheduleFlags = Text(r, "ScheduleFlags"), NVs = Text(r, "NVs"), Notes = Text(r, "Notes"),
                SelectorId = Value<int>(r, "SelectorID")
            }).ToList();
            // Copied timers start unsuspended.
            var timers = Rows("SELECT * FROM Timer WHERE Enabled = TRUE ORDER BY ID").Select(r => new Timer
            {
                SiteId = SiteID, ControllerId = ControllerID, Id = Value<int>(r, "ID"), Code = Text(r, "Code"), Description = Text(r, "Description"),
                Enabled = Value<bool>(r, "Enabled"), Suspended = false, StartDate = Value<DateTime>(r, "StartDate"), Duration = Value<int>(r, "Duration"),
                Frequency = Value<byte>(r, "Frequency"), Mask = Value<int>(r, "Mask"), Style = Value<int>(r, "Style"),
                StartTime = Value<int>(r, "StartTime"), EndTime = Value<int>(r, "EndTime"), Interval = Value<int>(r, "Interval")
            }).ToList();
            var sequences = Rows("SELECT * FROM Sequences WHERE Enabled = true ORDER BY ID").Select(r => new Sequence
            {
                SiteId = SiteID, ControllerId = ControllerID, Id = Value<int>(r, "ID"), Code = Text(r, "Code"), Description = Text(r, "Description"),
                Enabled = Value<bool>(r, "Enabled"), Steps = Text(r, "Steps")
            }).ToList();
            // Every holiday is copied, enabled or not; a blank code is made from the ID ("HOL03").
            var holidays = Rows("SELECT * FROM Holidays ORDER BY ID").Select(r => new Holiday
            {
                SiteId = SiteID, ControllerId = ControllerID, Id = Value<int>(r, "ID").Value, Code = Text(r, "Code"),
                Description = Text(r, "Description"), Enabled = Value<bool>(r, "Enabled"), StartDate = Value<DateTime>(r, "Date"), Duration = Value<int>(r, "Duration")
            }).ToList();
            foreach (Holiday h in holidays.Where(h => h.Code.Length == 0))
                h.Code = "HOL" + h.Id.Value.ToString("00");

            db.Group.DeleteAllOnSubmit(db.Group.Where(g => g.SiteId == SiteID && g.ControllerId == ControllerID));
            db.Timer.DeleteAllOnSubmit(db.Timer.Where(t => t.SiteId == SiteID && t.ControllerId == ControllerID));
            db.Sequence.DeleteAllOnSubmit(db.Sequence.Where(q => q.SiteId == SiteID && q.ControllerId == ControllerID));
            db.Holiday.DeleteAllOnSubmit(db.Holiday.Where(h => h.SiteId == SiteID && h.ControllerId == ControllerID));
            db.SubmitChanges();
            db.Group.InsertAllOnSubmit(groups);
            db.Timer.InsertAllOnSubmit(timers);
            db.Sequence.InsertAllOnSubmit(sequences);
            db.Holiday.InsertAllOnSubmit(holidays);
        }

        /// <summary>The rows of a query on the Access database, read to the end.</summary>
        private System.Collections.Generic.IEnumerable<IDataRecord> Rows(string sSQL)
        {
            using (OleDbDataReader odr = m_DB.RetrieveList(sSQL))
                while (odr.Read())
                    yield return odr;
        }

        /// <summary>A column's value; null for NULL or a missing column.</summary>
        private static T? Value<T>(IDataRecord r, string sField) where T : struct
        {
            object value = Field(r, sField);
            return value == null ? (T?)null : (T)Convert.ChangeType(value, typeof(T));
        }

        /// <summary>A text column, trimmed; empty for NULL, another type or a missing column.</summary>
        private static string Text(IDataRecord r, string sField)
        {
            string s = Field(r, sField) as string;
            return s == null ? string.Empty : s.Trim();
        }

        private static object Field(IDataRecord r, string sField)
        {
            try
            {
                object value = r[sField];
                return value is DBNull ? null : value;
            }
            catch (IndexOutOfRangeException)
            {
                return null;
            }
        }
    }
}
