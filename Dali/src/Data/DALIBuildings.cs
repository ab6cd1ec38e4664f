/*
 * A LINQ to SQL context for the DALIBuildings database that exposes one typed table for each
 * mapped entity class. Whoever creates it must dispose it, and queries on its tables run on its
 * connection.
 */
using System.Data.Linq;

namespace Dali.Data
{
    /// <summary>
    /// The DALIBuildings database (schema: Dali/sql/DALIBuildings.sql) through LINQ to SQL.
    /// </summary>
    public class DALIBuildings : DataContext
    {
        public DALIBuildings(string connectionString)
            : base(connectionString)
        {
        }

        /// <summary>
        /// Each getter returns this context's table for the type, so changes queued through any of
        /// them go out with the same SubmitChanges.
        /// </summary>
        public Table<ControllerInfo> ControllerInfo { get { return GetTable<ControllerInfo>(); } }
        public Table<GroupLevels> GroupLevels { get { return GetTable<GroupLevels>(); } }
        public Table<CustomZone> CustomZone { get { return GetTable<CustomZone>(); } }
        public Table<Group> Group { get { return GetTable<Group>(); } }
        public Table<Timer> Timer { get { return GetTable<Timer>(); } }
        public Table<Sequence> Sequence { get { return GetTable<Sequence>(); } }
        public Table<Holiday> Holiday { get { return GetTable<Holiday>(); } }
        public Table<Graphics> Graphics { get { return GetTable<Graphics>(); } }
    }
}
