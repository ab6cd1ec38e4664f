/*
 * Fills a fresh database with four controllers and their groups through LinqSupport, then checks
 * its ordered and filtered queries and its graphics paths. It also checks that rows written by one
 * of LinqSupport, DALISQL and ControllerInfo read back through another. LinqSupport reaches the
 * database through its static m_ConnectionString, so the constructor sets it before the fill and
 * Dispose clears it.
 */
using System;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using Dali.Common;
using Dali.Data;
using DALI.Tests.Support;
using DALIScheduler;
using DALISQLHelper;
using Xunit;

namespace DALI.Tests.Data
{
    /// <summary>Two sites: site 1 with controllers 1 and 3 on level 21 and 2 on level 22, site 2 with controller 1.</summary>
    public static class Buildings
    {
        /// <summary>
        /// GA05 with Id 5 sits on controller 1 of both sites, so only the site or address tells the
        /// two apart.
        /// </summary>
        public static void Add(LinqSupport linq)
        {
            AddController(linq, 1, 1, 21, "Lobby");
            AddController(linq, 1, 2, 22, "Roof");
            AddController(linq, 1, 3, 21, "Atrium");
            AddController(linq, 2, 1, 20, "Depot");
            linq.InsertGroups(new Group { SiteId = 1, ControllerId = 1, Id = 5, Code = "GA05", Description = "Stairs" });
            linq.InsertGroups(new Group { SiteId = 1, ControllerId = 1, Id = 2, Code = "GA02", Description = "Hall" });
            linq.InsertGroups(new Group { SiteId = 1, ControllerId = 2, Id = 1, Code = "GA01", Description = "Office" });
            linq.InsertGroups(new Group { SiteId = 2, ControllerId = 1, Id = 5, Code = "GA05", Description = "Gate" });
        }

        /// <summary>
        /// Each address is Block plus the site, and the lines are LA and LB plus the controller
        /// number. The IP address and database name carry trailing spaces, which the read methods
        /// give back trimmed.
        /// </summary>
        static void AddController(LinqSupport linq, int site, int controller, int level, string description)
        {
            linq.InsertControllers(new ControllerInfo
            {
                SiteId = site, ControllerId = controller, BuildingLevel = level, Description = description,
                Address = "Block " + site, LineA = "LA" + controller, LineB = "LB" + controller,
                IPAddress = "127.0.0." + controller + " ", Controllerdb = "site" + site + "ctrl" + controller + ".mdb  "
            });
        }
    }

    public class LinqSupportTests : IDisposable
    {
        readonly DaliDatabase m_Database = new DaliDatabase();
        readonly LinqSupport m_Linq = new LinqSupport();

        public LinqSupportTests()
        {
            LinqSupport.m_ConnectionString = m_Database.ConnectionString;
            Buildings.Add(m_Linq);
        }

        public void Dispose()
        {
            LinqSupport.m_ConnectionString = string.Empty;
            m_Database.Dispose();
        }

        [Fact]
        public void ControllersOfASiteComeInTheOrderThatTheOrderStringGives()
        {
            // The order string is applied field by field. Site 1 has level 22 first for controller
            // 2, then level 21 for controllers 1 and 3 in id order, giving 2, 1, 3.
            var tree = m_Linq.GetControllersResult(1, -1, string.Empty, -1, string.Empty, "SiteID,BuildingLevel descending,ControllerID,Description");
            Assert.Equal(new[] { 2, 1, 3 }, tree.Select(c => c.ControllerId));

            // With -1 the site filter is off, so all four controllers come back by description
            // from Roof down to Atrium.
            var all = m_Linq.GetControllersResult(-1, -1, string.Empty, -1, string.Empty, "Description descending");
            Assert.Equal(new[] { "Roof", "Lobby", "Depot", "Atrium" }, all.Select(c => c.Description));

            // The ids are sorted here, so the test does not depend on the order GetUniqueSiteID
            // returns them in.
            Assert.Equal(new object[] { 1, 2 }, m_Linq.GetUniqueSiteID().Cast<object>().OrderBy(s => s));
            Assert.Equal("site1ctrl3.mdb", m_Linq.GetControllerdb(1, 3));
            Assert.Equal("127.0.0.2", m_Linq.GetControllerIP(1, 2));
        }

        [Fact]
        public void GroupsOfAControllerCarryItsLevelAndAddress()
        {
            // Controller 1 of site 1 has Hall (GA02) and Stairs (GA05), so ordering by description
            // puts GA02 first. Each group takes level 21 and Block 1 from its controller.
            var groups = m_Linq.GetGroupsResult(1, -1, string.Empty, 1, string.Empty, "Description");
            Assert.Equal(new[] { "GA02", "GA05" }, groups.Select(g => g.Code));
            Assert.All(groups, g => Assert.Equal(21, g.BuildingLevel));
            Assert.All(groups, g => Assert.Equal("Block 1", g.Address));

            var site = m_Linq.GetGroupsResult(1, -1, string.Empty, -1, string.Empty, "ControllerID descending,Code");
            // Across site 1, controller 2 comes first by the descending id, then controller 1's
            // codes in order; site 2's GA05 is left out.
            Assert.Equal(new[] { "GA01", "GA02", "GA05" }, site.Select(g => g.Code));
        }

        [Fact]
        public void CustomZonesOfASiteAreListedByNameAndDeleted()
        {
            DALISQL sql = new DALISQL();
            Assert.True(sql.Open(m_Database.ConnectionString));
            sql.InsertCustom(new DALICustom { Name = "West wing", Description = "west", List = "1:1:GA05", SiteID = 1 });
            sql.InsertCustom(new DALICustom { Name = "East wing", Description = "east", List = "1:2:GA01", SiteID = 1 });
            // A name with single quotes checks that the quotes are stored and read back as text.
            sql.InsertCustom(new DALICustom { Name = "O'Brien's yard", Description = string.Empty, List = string.Empty, SiteID = 2 });

            var zones = m_Linq.GetCustomZones(1);
            // Only site 1's zones return, sorted by name, so East wing comes first and zones[0] is
            // the one whose list is 1:2:GA01.
            Assert.Equal(new[] { "East wing", "West wing" }, zones.Select(z => z.Name));
            Assert.Equal("O'Brien's yard", m_Linq.GetCustomZones(2).Single().Name);
            Assert.Equal("1:2:GA01", m_Linq.GetCustomZone(zones[0].ID).List);

            sql.DeleteCustom(zones[0].ID);
            Assert.Equal(new[] { "West wing" }, m_Linq.GetCustomZones(1).Select(z => z.Name));
            sql.Close();
        }

        [Fact]
        public void GraphicsOfEachNodeAreSetAndReadBackApart()
        {
            m_Linq.SetGraphicsSite(1, "/plans/site.pdf");
            m_Linq.SetGraphicsLevel(1, 21, "/plans/level1.pdf");
            m_Linq.SetGraphicsController(1, 2, "http://127.0.0.2/");
            m_Linq.SetGraphicsGroups(1, 2, 5, "group5.pdf");
            m_Linq.SetGraphicsCustomZone(7, "/plans/zone.pdf");
            // Setting site 1 a second time replaces the first path, as the read below shows.
            m_Linq.SetGraphicsSite(1, "/plans/site-new.pdf");

            Assert.Equal("/plans/site-new.pdf", m_Linq.GetGraphicsSite(1, true));
            Assert.Equal("/plans/level1.pdf", m_Linq.GetGraphicsLevel(1, 21, false));
            // A node with nothing set, such as level 22 or site 2, reads as an empty string.
            Assert.Equal(string.Empty, m_Linq.GetGraphicsLevel(1, 22, false));
            Assert.Equal(string.Empty, m_Linq.GetGraphicsSite(2, false));
            Assert.Equal("http://127.0.0.2/", m_Linq.GetControllerGraphics(1, 2));
            Assert.Equal("group5.pdf", m_Linq.GetGraphicsGroups(1, 2, 5, true));
            // With false, a relative name such as group5.pdf comes back joined to the folder from
            // DaliHelper.GetAccessDbFolder(), while the rooted paths above come back as stored.
            Assert.Equal(Path.Combine(DaliHelper.GetAccessDbFolder(), "group5.pdf"), m_Linq.GetGraphicsGroups(1, 2, 5, false));
            // Zone 7 takes a graphic though no custom zone was inserted, and unset zone 8 reads as
            // empty.
            Assert.Equal("/plans/zone.pdf", m_Linq.GetGraphicsCustomZone(7, false));
            Assert.Equal(string.Empty, m_Linq.GetGraphicsCustomZone(8, false));
        }

        [Fact]
        public void CopiedTimersSequencesAndHolidaysReadBackThroughDALISQL()
        {
            // The timer goes in through LinqSupport and is read back through DALISQL, so both
            // layers must agree on the Timer columns.
            m_Linq.InsertTimer(new Timer
            {
                SiteId = 1, ControllerId = 1, Id = 3, Code = "TM03", Description = "Night", Enabled = true, Suspended = false,
                StartDate = new DateTime(2024, 5, 6, 22, 30, 0), Duration = 90, Frequency = 2, Mask = 0x7F, Style = 1,
                StartTime = 1320, EndTime = 60, Interval = 0
            });
            m_Linq.InsertHolidays(new Holiday { SiteId = 1, ControllerId = 1, Id = 1, Code = "HOL01", Description = "Christmas", Enabled = true, StartDate = new DateTime(2000, 12, 25), Duration = 2 });
            m_Linq.InsertSequence(new Sequence { SiteId = 1, ControllerId = 1, Id = 2, Code = "SQ02", Description = "Close", Enabled = true, Steps = "1,2,3" });

            DALISQL sql = new DALISQL();
            Assert.True(sql.Open(m_Database.ConnectionString));
            SqlDataReader reader = sql.ExecuteQuery("SELECT * FROM Timer WHERE SiteID = 1 AND ControllerID = 1", false);
            Assert.True(reader.Read());
            DALISchedule timer = sql.ExtractDaliTimer(reader);
            reader.Close();
            Assert.Equal(new DateTime(2024, 5, 6, 22, 30, 0), timer.StartDate);
            Assert.True(timer.Enabled);
            // Assert.Equal on object arrays compares boxed values, so these pin the types that
            // come back: a short duration, a byte frequency, and an int mask and start time.
            Assert.Equal(new object[] { (short)90, (byte)2, 0x7F, 1320 }, new object[] { timer.Duration, timer.Frequency, timer.Mask, timer.StartTime });

            reader = sql.ExecuteQuery("SELECT * FROM Holiday", false);
            Assert.True(reader.Read());
            DALISchedule holiday = sql.ExtractDaliHolidays(reader);
            reader.Close();
            Assert.Equal(new DateTime(2000, 12, 25), holiday.StartDate);
            Assert.Equal(2, holiday.Duration);
            Assert.Equal("HOL01", holiday.Code);

            DALISequence sequence = (DALISequence)sql.ExtractDaliSequenceList(1, 1).Cast<object>().Single();
            Assert.Equal("SQ02", sequence.Code);
            Assert.Equal(1, (int)sql.ExecuteScalar("SELECT COUNT(*) FROM Sequence", false));     // the list's reader is closed
            sql.Close();
        }

        [Fact]
        public void ControllersAreFoundAndDeletedThroughTheConnectionStringOfTheConfig()
        {
            // These static finders take no connection argument yet see the rows the fill wrote,
            // and the site and level filters keep site 2's controller out.
            Assert.Equal(new[] { 1, 2, 3 }, ControllerInfo.FindBySite(1).Select(c => c.ControllerId).OrderBy(id => id));
            Assert.Equal(new[] { 1, 3 }, ControllerInfo.FindByLevel(21).Select(c => c.ControllerId).OrderBy(id => id));
            Assert.Equal("Roof", ControllerInfo.FindById(2).Description);
            ControllerInfo.DeleteAll();
            Assert.Empty(ControllerInfo.FindBySite(1));
            // After DeleteAll, a missing id gives null rather than an exception.
            Assert.Null(ControllerInfo.FindById(2));
        }

        [Fact]
        public void AStatementTheDatabaseRefusesReachesTheCallerAsSqlException()
        {
            // Site 1 controller 1 already exists from the fill, and this copy leaves its other
            // fields unset; the database refuses it and the SqlException reaches the caller.
            Assert.Throws<SqlException>(() => m_Linq.InsertControllers(new ControllerInfo { SiteId = 1, ControllerId = 1 }));

            DALISQL sql = new DALISQL();
            Assert.True(sql.Open(m_Database.ConnectionString));
            Assert.Throws<SqlException>(() => sql.ExecuteNonQuery("UPDATE Nowhere SET Done = 1", false));
            // The count is still four: the refused insert added no row, and the connection still
            // answers after a failed statement.
            Assert.Equal(4, (int)sql.ExecuteScalar("SELECT COUNT(*) FROM ControllerInfo", false));
            sql.Close();
        }
    }
}
