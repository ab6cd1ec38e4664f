/*
 * Reads and writes the scheduler's building database through a LINQ to SQL style context built
 * from one shared connection string. Every public method, either directly or through a helper,
 * opens its own DALIBuildings context. It then runs one query, or queues inserts, deletes or an
 * update and submits them, and keeps no context between calls. Query methods share a wildcard
 * convention in which -1 for a number or an empty string drops that filter, and several list
 * builders put an "All ..." label first. Graphics paths are stored under a five-number key of
 * site, level, controller, group and custom zone, where -1 marks the unused parts. They are read
 * back either as stored, for editing, or resolved against the data folder, for opening.
 */
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Linq.Dynamic.Core;
using Dali.Common;

namespace DALIScheduler
{
    /// <summary>
    /// Holds no instance state; every method reads the static connection string, so any instance
    /// behaves like any other.
    /// </summary>
    public class LinqSupport
    {

        #region Connection

        /// <summary>
        /// Shared by all instances and must be set before use. While it is empty each method
        /// returns at once: void methods do nothing, the ArrayList builders return an empty list,
        /// the controller lookups and GetGraphics return an empty string, and the List queries and
        /// GetCustomZone return null.
        /// </summary>
        public static string m_ConnectionString = string.Empty;

        #endregion

        #region Controller

        public void InsertControllers(Dali.Data.ControllerInfo Info)
        {
            if (m_ConnectionString == string.Empty)
                return;
            // A fresh context per call, so the row is tracked only here and is written only by the
            // SubmitChanges below.
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);
            db.ControllerInfo.InsertOnSubmit(Info);
            db.SubmitChanges();
        }

        public void DeleteAllControllers()
        {
            if (m_ConnectionString == string.Empty)
                return;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);
            // Every ControllerInfo row is loaded and marked for deletion; the table is emptied
            // only when SubmitChanges runs.
            db.ControllerInfo.DeleteAllOnSubmit(
                from p in db.ControllerInfo
                select p);
            db.SubmitChanges();
        }

        public string GetControllerdb(int SiteID, int ControllerID)
        {
            string db = string.Empty;
            if (m_ConnectionString == string.Empty)
                return db;
            Dali.Data.DALIBuildings blddb = new Dali.Data.DALIBuildings(m_ConnectionString);
            var q =
                from p in blddb.ControllerInfo
                where SiteID == p.SiteId
                where ControllerID == p.ControllerId
                select p.Controllerdb;
            // Single throws when the site and controller pair matches no row or more than one, so
            // the pair must be unique; the value is trimmed of surrounding spaces before return.
            db = q.Single();
            return db.Trim();
        }

        public string GetControllerIP(int SiteID, int ControllerID)
        {
            string ipAddress = string.Empty;
            if (m_ConnectionString == string.Empty)
                return ipAddress;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);
            var q =
                from p in db.ControllerInfo
                where SiteID == p.SiteId
                where ControllerID == p.ControllerId
                select p.IPAddress;
            // Same lookup as GetControllerdb, with the same exception from Single on a missing or
            // repeated pair.
            ipAddress = q.Single();
            return ipAddress.Trim();
        }

        /// <summary>The controllers that match, in the order of a Dynamic LINQ order string such as "SiteID,BuildingLevel descending".</summary>
        public System.Collections.Generic.List<Dali.Data.ControllerInfo> GetControllersResult(int SiteID, int nLevel, string sAddress, int nController, string sLine, string sOrderBy)
        {
            if (m_ConnectionString == string.Empty)
                return null;
            // The filters are built first; System.Linq.Dynamic.Core then parses the order string
            // at run time, so a property name that ControllerInfo lacks fails only when this line
            // runs.
            return Controllers(new Dali.Data.DALIBuildings(m_ConnectionString), SiteID, nLevel, sAddress, nController, sLine).OrderBy(sOrderBy).ToList();
        }

        /// <summary>
        /// Shared filter for both GetControllersResult overloads: SiteID -1, nLevel -1, an empty
        /// sAddress or sLine, or an nController of zero or below drops that condition. sLine is
        /// matched against both line columns, so "A1" returns controllers whose LineA or LineB
        /// equals "A1".
        /// </summary>
        static IQueryable<Dali.Data.ControllerInfo> Controllers(Dali.Data.DALIBuildings db, int SiteID, int nLevel, string sAddress, int nController, string sLine)
        {
            return
                from p in db.ControllerInfo
                where SiteID == -1 || SiteID == p.SiteId
                where nLevel == -1 || nLevel == p.BuildingLevel
                where sAddress.Length == 0 || sAddress == p.Address
                where nController <= 0 || nController == p.ControllerId
                where sLine.Length == 0 || sLine == p.LineA || sLine == p.LineB
                select p;
        }

        public System.Collections.Generic.List<Dali.Data.ControllerInfo> GetControllersResult(int SiteID, int nLevel, string sAddress, int nController, string sLine)
        {
            System.Collections.Generic.List<Dali.Data.ControllerInfo> result;
            if (m_ConnectionString == string.Empty)
                return null;
            // Query syntax turns the two orderby clauses into OrderBy followed by OrderBy, so
            // BuildingLevel, the later clause, is the primary sort key of this list.
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            // Result is a collection of ControllerInfo
            var q =
                from p in Controllers(db, SiteID, nLevel, sAddress, nController, sLine)
                orderby p.ControllerId
                orderby p.BuildingLevel
                select p;
            result = q.ToList();
            return result;
        }

        public ArrayList GetUniqueControllers(int SiteID, int nLevel, string sAddress)
        {
            ArrayList results = new ArrayList();
            if (m_ConnectionString == string.Empty)
                return results;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            // Result is a collection of integer
            var q =
                (from p in db.ControllerInfo
                 where SiteID == -1 || SiteID == p.SiteId
                 where nLevel == -1 || nLevel == p.BuildingLevel
                 where sAddress.Length == 0 || sAddress == p.Address
                 select p.ControllerId).Distinct();

            // The label sits at index 0 as the no-filter choice; the IDs follow as strings in
            // whatever order the database returns the distinct values, since the query sets none.
            results.Add("All Controllers");
            int id;
            foreach (var p in q)
            {
                id = p;
                results.Add(id.ToString());
            }
            return results;
        }

        public ArrayList GetUniqueSiteCodes()
        {
            ArrayList results = new ArrayList();
            if (m_ConnectionString == string.Empty)
                return results;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            // Result is a collection of integer
            var q =
                (from p in db.ControllerInfo
                 select p.SiteId).Distinct();

            // Same distinct site IDs as GetUniqueSiteID, but as strings behind a label, for
            // display.
            results.Add("All Sites");
            int id;
            foreach (var p in q)
            {
                id = p;
                results.Add(id.ToString());
            }
            return results;
        }

        public ArrayList GetUniqueSiteID()
        {
            // Unlike GetUniqueSiteCodes, no label is added and the IDs are stored as boxed ints,
            // so callers cast them rather than parse them.
            ArrayList results = new ArrayList();
            if (m_ConnectionString == string.Empty)
                return results;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            // Result is a collection of integer
            var q =
                (from p in db.ControllerInfo
                 select p.SiteId).Distinct();

            int id;
            foreach (var p in q)
            {
                id = p;
                results.Add(id);
            }
            return results;
        }

        public ArrayList GetUniqueLevels(int SiteID)
        {
            ArrayList results = new ArrayList();
            if (m_ConnectionString == string.Empty)
                return results;
            // Here any negative SiteID means every site, not only -1.
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            // Result is a collection of integer
            var q =
                (from p in db.ControllerInfo
                 where SiteID < 0 || p.SiteId == SiteID
                 orderby p.BuildingLevel
                 select p.BuildingLevel).Distinct();

            results.Add("All Levels");
            int id;
            foreach (var p in q)
            {
                id = (int)p;
                // Each level is listed 20 below its stored value: a stored BuildingLevel of 22
                // becomes "2" and 20 becomes "0". The filters in this class compare nLevel with
                // the stored value, so a label from this list selects a different level unless 20
                // is added back.
                id = id - 20;
                results.Add(id.ToString());
            }
            return results;;
        }

        public ArrayList GetUniqueAddress(int SiteID, int nLevel)
        {
            ArrayList results = new ArrayList();
            if (m_ConnectionString == string.Empty)
                return results;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            // Result is a collection of string
            var q =
                (from p in db.ControllerInfo
                 where SiteID == -1 || SiteID == p.SiteId
                 where nLevel == -1 || nLevel == p.BuildingLevel
                 select p.Address).Distinct();

            results.Add("All Locations");
            string id;
            foreach (var p in q)
            {
                id = p;
                // Trimming happens after Distinct has run on the stored values.
                results.Add(id.Trim());
            }
            return results;
        }

        #endregion

        #region Group

        public ArrayList GetUniqueGroups(int SiteID, int nLevel, string sAddress, int nController)
        {
            ArrayList results = new ArrayList();
            if (m_ConnectionString == string.Empty)
                return results;
            // Unlike the other group filters, nController is dropped only at -1 here, so 0 matches
            // groups of controller 0, and sAddress is compared with string.Empty rather than by
            // length. No "All" label is added, and the descriptions come back trimmed in no set
            // order.
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            // Result is a collection of string
            // Perform the query on the database
            var dbResults =
                (from p in
                     db.GroupLevels
                 where
                     (SiteID == -1 || SiteID == p.SiteID)
                 where
                     (nLevel == -1 || nLevel == p.BuildingLevel)
                 where
                     (sAddress == string.Empty || sAddress == p.Address)
                 where
                     (nController == -1 || nController == p.ControllerID)
                 select
                     p.Description).Distinct();

            // Collect the results
            foreach (var p in dbResults)
            {
                string sGroup = p;
                results.Add(sGroup.Trim());
            }
            return results;
        }

        public void InsertGroups(Dali.Data.Group Info)
        {
            if (m_ConnectionString == string.Empty)
                return;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);
            db.Group.InsertOnSubmit(Info);
            db.SubmitChanges();
        }

        public void DeleteAllGroups()
        {
            if (m_ConnectionString == string.Empty)
                return;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);
            // Marks every Group row for deletion; nothing is removed until SubmitChanges runs.
            db.Group.DeleteAllOnSubmit(
                from p in db.Group
                select p);
            db.SubmitChanges();
        }

        public System.Collections.Generic.List<Dali.Data.GroupLevels> GetGroupFromCtrlResult(int SiteID, int nLevel, string sAddress, int nController, string sLine)
        {
            System.Collections.Generic.List<Dali.Data.GroupLevels> result;
            if (m_ConnectionString == string.Empty)
                return null;

            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);
            // nController is dropped only at exactly 0 here, whereas Groups drops any value of
            // zero or below; a -1 matches only rows whose ControllerID is -1.
            var y =
                from p in db.GroupLevels
                where SiteID == -1 || SiteID == p.SiteID
                where nLevel == -1 || nLevel == p.BuildingLevel
                where sAddress.Length == 0 || sAddress == p.Address
                where nController == 0 || nController == p.ControllerID
                where sLine.Length == 0 || sLine == p.LineA || sLine == p.LineB
                orderby p.Description
                select p;
            result = y.ToList();
            return result;

        }

        /// <summary>The groups that match, in the order of a Dynamic LINQ order string such as "SiteID,ControllerID".</summary>
        public System.Collections.Generic.List<Dali.Data.GroupLevels> GetGroupsResult(int SiteID, int nLevel, string sAddress, int nController, string sGroup, string sOrderBy)
        {
            if (m_ConnectionString == string.Empty)
                return null;
            // As in GetControllersResult, the order string is parsed at run time against
            // GroupLevels properties.
            return Groups(new Dali.Data.DALIBuildings(m_ConnectionString), SiteID, nLevel, sAddress, nController, sGroup).OrderBy(sOrderBy).ToList();
        }

        /// <summary>
        /// Shared filter for both GetGroupsResult overloads, with the same wildcards as
        /// Controllers; sGroup is matched against the Description column.
        /// </summary>
        static IQueryable<Dali.Data.GroupLevels> Groups(Dali.Data.DALIBuildings db, int SiteID, int nLevel, string sAddress, int nController, string sGroup)
        {
            return
                from p in db.GroupLevels
                where SiteID == -1 || SiteID == p.SiteID
                where nLevel == -1 || nLevel == p.BuildingLevel
                where sAddress.Length == 0 || sAddress == p.Address
                where nController <= 0 || nController == p.ControllerID
                where sGroup.Length == 0 || sGroup == p.Description
                select p;
        }

        public System.Collections.Generic.List<Dali.Data.GroupLevels> GetGroupsResult(int SiteID, int nLevel, string sAddress, int nController, string sGroup)
        {
            System.Collections.Generic.List<Dali.Data.GroupLevels> result;
            if (m_ConnectionString == string.Empty)
                return null;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            // Result is a collection of GroupLevels
            var q =
                (from p in Groups(db, SiteID, nLevel, sAddress, nController, sGroup)
                orderby p.Description
                select p);     

            result = q.ToList();
            return result;
        }

        #endregion

        #region Custom Zone
        public System.Collections.Generic.List<Dali.Data.CustomZone> GetCustomZones()
        {
            // -1 is the wildcard that the overload below reads as every site.
            return GetCustomZones(-1);
        }

        /// <summary>The custom zones of a site (-1: of every site).</summary>
        public System.Collections.Generic.List<Dali.Data.CustomZone> GetCustomZones(int SiteID)
        {
            if (m_ConnectionString == string.Empty)
                return null;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            var q =
                from p in db.CustomZone
                where SiteID == -1 || SiteID == p.SiteID
                orderby p.Name
                select p;

            System.Collections.Generic.List<Dali.Data.CustomZone> result;
            result = q.ToList();
            return result;
        }

        public Dali.Data.CustomZone GetCustomZone(int nID)
        {
            if (m_ConnectionString == string.Empty)
                return null;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            var q =
                from p in db.CustomZone
                where p.ID == nID
                select p;

            // Single throws when no zone has this ID, so once a connection string is set an
            // unknown ID raises an exception rather than returning null.
            Dali.Data.CustomZone singleRecord = q.Single();
            return singleRecord;
        }

        #endregion

        #region Timers

        public void InsertTimers(Dali.Data.Timer Info)
        {
            if (m_ConnectionString == string.Empty)
                return;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);
            db.Timer.InsertOnSubmit(Info);
            db.SubmitChanges();
        }

        public void InsertTimer(Dali.Data.Timer Info)
        {
            // Both timer names lead to the same single insert.
            InsertTimers(Info);
        }

        #endregion

        #region Sequences and holidays

        public void InsertSequence(Dali.Data.Sequence Info)
        {
            Insert(Info);
        }

        public void InsertHolidays(Dali.Data.Holiday Info)
        {
            Insert(Info);
        }

        /// <summary>
        /// GetTable&lt;T&gt; picks the table mapped to the entity type, so T must be one of the
        /// context's mapped classes, as Sequence and Holiday are here.
        /// </summary>
        void Insert<T>(T Info) where T : class
        {
            if (m_ConnectionString == string.Empty)
                return;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);
            db.GetTable<T>().InsertOnSubmit(Info);
            db.SubmitChanges();
        }

        #endregion

        #region Graphics

        // The layout (graphics path) of a site, level, controller, group or custom zone. With
        // bEdit false the path is for opening: one relative to the data folder is made full.

        public string GetGraphicsSite(int SiteID, bool bEdit)
        {
            // Each wrapper fills the unused parts of the key with -1: site 3 uses (3, -1, -1, -1,
            // -1), which is a different record from its level 2 key (3, 2, -1, -1, -1).
            return GetGraphics(SiteID, -1, -1, -1, -1, bEdit);
        }

        public string GetGraphicsLevel(int SiteID, int nLevel, bool bEdit)
        {
            return GetGraphics(SiteID, nLevel, -1, -1, -1, bEdit);
        }

        public string GetGraphicsController(int SiteID, int nController, bool bEdit)
        {
            return GetGraphics(SiteID, -1, nController, -1, -1, bEdit);
        }

        public string GetControllerGraphics(int SiteID, int nController)
        {
            // Open mode, so a relative stored path comes back joined to the data folder.
            return GetGraphicsController(SiteID, nController, false);
        }

        public string GetGraphicsGroups(int SiteID, int nController, int nGroup, bool bEdit)
        {
            return GetGraphics(SiteID, -1, nController, nGroup, -1, bEdit);
        }

        public string GetGraphicsCustomZone(int nID, bool bEdit)
        {
            // Custom-zone graphics are keyed by the zone ID alone, with SiteID -1, so no site's
            // key reaches them.
            return GetGraphics(-1, -1, -1, -1, nID, bEdit);
        }

        public void SetGraphicsSite(int SiteID, string sGraphics)
        {
            SetGraphics(SiteID, -1, -1, -1, -1, sGraphics);
        }

        public void SetGraphicsLevel(int SiteID, int nLevel, string sGraphics)
        {
            SetGraphics(SiteID, nLevel, -1, -1, -1, sGraphics);
        }

        public void SetGraphicsController(int SiteID, int nController, string sGraphics)
        {
            SetGraphics(SiteID, -1, nController, -1, -1, sGraphics);
        }

        public void SetGraphicsGroups(int SiteID, int nController, int nGroup, string sGraphics)
        {
            SetGraphics(SiteID, -1, nController, nGroup, -1, sGraphics);
        }

        public void SetGraphicsCustomZone(int nID, string sGraphics)
        {
            SetGraphics(-1, -1, -1, -1, nID, sGraphics);
        }

        static Dali.Data.Graphics FindGraphics(Dali.Data.DALIBuildings db, int SiteID, int nLevel, int nController, int nGroup, int nZone)
        {
            // Every key part must match exactly, including the -1 placeholders, so a site-wide
            // request never returns a level or controller record. FirstOrDefault yields null when
            // no record exists, and the first row the database returns when several share the key.
            return db.Graphics.FirstOrDefault(g => g.SiteID == SiteID && g.BuildingLevel == nLevel
                && g.ControllerID == nController && g.GroupID == nGroup && g.CustomZoneID == nZone);
        }

        string GetGraphics(int SiteID, int nLevel, int nController, int nGroup, int nZone, bool bEdit)
        {
            if (m_ConnectionString == string.Empty)
                return string.Empty;
            Dali.Data.Graphics graphics = FindGraphics(new Dali.Data.DALIBuildings(m_ConnectionString), SiteID, nLevel, nController, nGroup, nZone);
            // A missing record and a null path both read as an empty string, which the check below
            // leaves untouched.
            string sPath = graphics == null || graphics.Path == null ? string.Empty : graphics.Path.Trim();
            // In open mode, a path containing "://" or a rooted path is kept as stored, and any
            // other is joined to the data folder: a stored plans.svg becomes plans.svg inside the
            // folder returned by DaliHelper.GetAccessDbFolder. Edit mode returns the trimmed
            // stored text.
            if (!bEdit && sPath.Length > 0 && !sPath.Contains("://") && !Path.IsPathRooted(sPath))
                sPath = Path.Combine(DaliHelper.GetAccessDbFolder(), sPath);
            return sPath;
        }

        void SetGraphics(int SiteID, int nLevel, int nController, int nGroup, int nZone, string sGraphics)
        {
            if (m_ConnectionString == string.Empty)
                return;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);
            Dali.Data.Graphics graphics = FindGraphics(db, SiteID, nLevel, nController, nGroup, nZone);
            // Works as an upsert. With no record for the key, a new one carrying the same five
            // numbers is queued for insert, so later lookups by FindGraphics find it.
            if (graphics == null)
            {
                graphics = new Dali.Data.Graphics { SiteID = SiteID, BuildingLevel = nLevel, ControllerID = nController, GroupID = nGroup, CustomZoneID = nZone };
                db.Graphics.InsertOnSubmit(graphics);
            }
            // The path is set on the found or new record alike, so the one SubmitChanges below
            // writes either case. It is stored as given, neither trimmed nor resolved, so saving
            // the edit-mode form keeps a relative path relative.
            graphics.Path = sGraphics;
            db.SubmitChanges();
        }

        #endregion
    }
}
