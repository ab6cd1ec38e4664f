/*
 * Maps the ControllerInfo table, keyed by site and controller ID, and offers static queries and a
 * bulk delete. Each static opens its own DALIBuildings context on the configured connection string
 * and disposes it before returning. For that reason every query is run to a list or a single row
 * inside the using block.
 */
using System.Collections.Generic;
using System.Data.Linq.Mapping;
using System.Linq;
using Dali.Common;

namespace Dali.Data
{
    /// <summary>A line controller of a site; the statics use the connection string of the .config.</summary>
    [Table(Name = "ControllerInfo")]
    public class ControllerInfo
    {
        /// <summary>
        /// Together with ControllerId this forms the composite key, so the same controller ID may
        /// occur at several sites.
        /// </summary>
        [Column(Name = "SiteID", IsPrimaryKey = true)] public int SiteId { get; set; }
        [Column(Name = "ControllerID", IsPrimaryKey = true)] public int ControllerId { get; set; }
        [Column] public string Description { get; set; }
        [Column] public string Address { get; set; }
        [Column] public string Location { get; set; }
        [Column] public double? Longitude { get; set; }
        [Column] public double? Latitude { get; set; }
        [Column] public int? TimeBias { get; set; }
        [Column] public string StandardText { get; set; }
        [Column] public string SummerText { get; set; }
        [Column] public string IPAddress { get; set; }
        [Column] public string SubnetMask { get; set; }
        [Column] public string LineA { get; set; }
        [Column] public string LineB { get; set; }
        [Column] public int? BuildingLevel { get; set; }
        [Column] public string Controllerdb { get; set; }

        /// <summary>
        /// There is no shared context: each call gets a fresh one, and the objects it returns
        /// outlive it.
        /// </summary>
        static DALIBuildings Open()
        {
            return new DALIBuildings(DaliHelper.GetConnectionString());
        }

        public static void DeleteAll()
        {
            using (DALIBuildings db = Open())
            {
                // Passing the whole table queues a delete for every row, and nothing changes until
                // SubmitChanges.
                db.ControllerInfo.DeleteAllOnSubmit(db.ControllerInfo);
                db.SubmitChanges();
            }
        }

        /// <summary>The first controller with this ID, of any site; null when there is none.</summary>
        public static ControllerInfo FindById(int controllerId)
        {
            using (DALIBuildings db = Open())
                return db.ControllerInfo.FirstOrDefault(c => c.ControllerId == controllerId);
        }

        public static IList<ControllerInfo> FindByLevel(int level)
        {
            using (DALIBuildings db = Open())
                return db.ControllerInfo.Where(c => c.BuildingLevel == level).ToList();
        }

        public static IList<ControllerInfo> FindBySite(int siteId)
        {
            using (DALIBuildings db = Open())
                return db.ControllerInfo.Where(c => c.SiteId == siteId).ToList();
        }
    }
}
