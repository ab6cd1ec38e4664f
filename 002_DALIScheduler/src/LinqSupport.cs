using System;
using System.Collections;
using System.Linq;

namespace DALIScheduler
{
    internal class LinqSupport
    {

        #region Connection

        /// <summary>
        /// Shared by every instance; while it is empty, each method does nothing, or returns null
        /// or a list holding at most its "All ..." placeholder.
        /// </summary>
        public static string m_ConnectionString = string.Empty;

        #endregion

        #region Controller

        public void InsertControllers(Dali.Data.ControllerInfo Info)
        {
            if (m_ConnectionString == string.Empty)
                return;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);
            db.ControllerInfo.InsertOnSubmit(Info);
            db.SubmitChanges();
        }

        public void DeleteAllControllers()
        {
            if (m_ConnectionString == string.Empty)
                return;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);
            // Queues a delete for every row in ControllerInfo and commits them in one
            // SubmitChanges call, so a failure there throws and leaves the table unchanged.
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
            // Single throws when no row or more than one row matches this site and controller
            // pair, so the pair is expected to be unique in ControllerInfo.
            db = q.Single();
            // The stored value may be padded, so it is trimmed before use as a database name.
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
            // Same uniqueness rule as GetControllerdb: zero or several matches throw instead of
            // returning an empty address.
            ipAddress = q.Single();
            return ipAddress.Trim();
        }

        public System.Collections.Generic.List<Dali.Data.ControllerInfo> GetControllersResult(int SiteID, int nLevel, string sAddress, int nController, string sLine)
        {
            System.Collections.Generic.List<Dali.Data.ControllerInfo> result;
            // Callers must handle null here, because the other list methods return empty
            // collections instead.
            if (m_ConnectionString == string.Empty)
                return null;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            // Result is a collection of ControllerInfo
            var q =
                from p in db.ControllerInfo
                where SiteID == -1 || SiteID == p.SiteId
                where nLevel == -1 || nLevel == p.BuildingLevel
                where sAddress.Length == 0 || sAddress == p.Address
                where nController <= 0 || nController == p.ControllerId
                where sLine.Length == 0 || sLine == p.LineA || sLine == p.LineB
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

            // The placeholder goes first, so the controller IDs that follow are strings and start
            // at index 1.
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

            // Mirrors GetUniqueSiteID but for display: it has a placeholder at index 0 and the IDs
            // are converted to strings.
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
            ArrayList results = new ArrayList();
            if (m_ConnectionString == string.Empty)
                return results;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            // Result is a collection of integer
            var q =
                (from p in db.ControllerInfo
                 select p.SiteId).Distinct();

            // There is no placeholder and the IDs stay as boxed ints, so index 0 is the first real
            // site.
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
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            // Result is a collection of integer
            var q =
                (from p in db.ControllerInfo
                 where SiteID < 0 || p.SiteId == SiteID
                 orderby p.BuildingLevel
                 select p.BuildingLevel).Distinct();

            // The "All Levels" entry sits at index 0, so a selected index n maps to the (n-1)th
            // level in the query's order.
            results.Add("All Levels");
            int id;
            foreach (var p in q)
            {
                // The cast implies BuildingLevel may be nullable; a null level would throw here.
                id = (int)p;
                // Stored levels carry an offset of 20, so the list shows them shifted down: a
                // stored 18 appears as "-2" and a stored 20 as "0". A caller filtering by level
                // with one of these strings has to add 20 back before passing it as nLevel.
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
                // Addresses are trimmed only after Distinct runs in the database, so two values
                // that differ only in padding can both appear in the list.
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
                // There is no "All" entry for groups; an empty list means no matching groups or no
                // connection.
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
            // Deletes every Group row in a single submit; GroupLevels is queried separately and is
            // not touched here.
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
            // Sorted by Description only, so rows sharing a description come back in database
            // order.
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

        public System.Collections.Generic.List<Dali.Data.GroupLevels> GetGroupsResult(int SiteID, int nLevel, string sAddress, int nController, string sGroup)
        {
            System.Collections.Generic.List<Dali.Data.GroupLevels> result;
            if (m_ConnectionString == string.Empty)
                return null;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            // Result is a collection of GroupLevels
            var q =
                (from p in db.GroupLevels
                where SiteID == -1 || SiteID == p.SiteID
                where nLevel == -1 || nLevel == p.BuildingLevel
                where sAddress.Length == 0 || sAddress == p.Address
                where nController <= 0 || nController == p.ControllerID
                where sGroup.Length == 0 || sGroup == p.Description
                orderby p.Description
                select p);     

            result = q.ToList();
            return result;
        }

        #endregion

        #region Custom Zone
        public System.Collections.Generic.List<Dali.Data.CustomZone> GetCustomZones()
        {
            if (m_ConnectionString == string.Empty)
                return null;
            Dali.Data.DALIBuildings db = new Dali.Data.DALIBuildings(m_ConnectionString);

            // The list is ordered by Name for display; an empty table gives an empty list, not
            // null.
            var q =
                from p in db.CustomZone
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

            // Throws when no zone has this ID, unlike the empty-connection case, which returns
            // null.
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

        #endregion
    }
}
