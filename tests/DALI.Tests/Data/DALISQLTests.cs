/*
 * Checks DALISQL against a fresh database per test by writing schedules, timers, holidays,
 * sequences and groups and reading them back through its Extract and query methods. The
 * constructor opens the one DALISQL connection each test uses, and Dispose closes it before the
 * database goes. Each reader is closed before the next query. The group test first fills
 * controllers and groups through LinqSupport.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Globalization;
using System.Linq;
using DALI.Tests.Support;
using DALIScheduler;
using DALISQLHelper;
using Xunit;

namespace DALI.Tests.Data
{
    /// <summary>
    /// xUnit builds a new instance for each test and disposes it afterwards, so no rows carry over
    /// between tests.
    /// </summary>
    public class DALISQLTests : IDisposable
    {
        readonly DaliDatabase m_Database = new DaliDatabase();
        readonly DALISQL m_Sql = new DALISQL();

        public DALISQLTests()
        {
            Assert.True(m_Sql.Open(m_Database.ConnectionString));
        }

        public void Dispose()
        {
            m_Sql.Close();
            m_Database.Dispose();
        }

        /// <summary>
        /// Turns each row into a schedule through ExtractSchedule and gives an empty list for no
        /// rows. It then closes the reader, as SqlClient allows one open reader per connection
        /// unless multiple active result sets are on.
        /// </summary>
        List<DALISchedule> Schedules(SqlDataReader reader)
        {
            List<DALISchedule> schedules = new List<DALISchedule>();
            while (reader.Read())
                schedules.Add(m_Sql.ExtractSchedule(reader));
            reader.Close();
            return schedules;
        }

        [Fact]
        public void ScheduleIsInsertedDueUpdatedFlaggedAndDeleted()
        {
            DALISchedule schedule = new DALISchedule
            {
                SchName = "  Weekend lights off at the main entrance  ", SchDescription = "weekend", SchList = "1:1:GA05",
                ID = 3, Code = "TM03", Description = "Night", Enabled = true, StartDate = new DateTime(2024, 1, 6),
                Duration = 5, Frequency = 1, Mask = 3, StartTime = 60, EndTime = 120, SchType = 2, Data = "off",
                TriggerTime = DateTime.Now.AddMinutes(-1)
            };
            m_Sql.InsertSchedule(schedule);
            // The padded 43-character name comes back trimmed to 39 characters and cut to its
            // first 30, so InsertSchedule writes the stored name back into the object.
            Assert.Equal("Weekend lights off at the main", schedule.SchName);

            // GetSQLSchedule(true) lists the schedule while Done is 0 or 2 but not at 1, as the
            // flag steps below show.
            DALISchedule stored = Schedules(m_Sql.GetSQLSchedule(true)).Single();
            Assert.Equal(new object[] { schedule.SchName, "1:1:GA05", 2, true, (byte)1, new DateTime(2024, 1, 6) },
                new object[] { stored.SchName, stored.SchList, stored.SchType, stored.Enabled, stored.Frequency, stored.StartDate });
            // A trigger time a minute in the past makes the schedule due; an hour ahead it is not.
            Assert.Equal(stored.SchID, Schedules(m_Sql.ExtractNextDue()).Single().SchID);

            stored.TriggerTime = DateTime.Now.AddHours(1);
            stored.Description = "Later";
            m_Sql.UpdateSchedule(stored);
            Assert.Empty(Schedules(m_Sql.ExtractNextDue()));
            Assert.Equal("Later", Schedules(m_Sql.GetSQLScheduleResult(stored.SchID)).Single().Description);

            m_Sql.UpdateFlagDone(stored.SchID);
            Assert.Empty(Schedules(m_Sql.GetSQLSchedule(true)));
            Assert.Equal(1, Schedules(m_Sql.GetSQLSchedule(false)).Single().Done);

            // UpdateFlagError sets Done to 2 and replaces SchList with the list it is given.
            m_Sql.UpdateFlagError(stored.SchID, "1:1:GA06");
            DALISchedule failed = Schedules(m_Sql.GetSQLSchedule(true)).Single();
            Assert.Equal(2, failed.Done);
            Assert.Equal("1:1:GA06", failed.SchList);

            m_Sql.DeleteSchedules(stored.SchID);
            Assert.Empty(Schedules(m_Sql.GetSQLSchedule(false)));

            // An insert on a connection that is not open tells its caller.
            Assert.Throws<InvalidOperationException>(() => new DALISQL().InsertSchedule(schedule));
        }

        [Fact]
        public void TimersSequencesAndHolidaysAreInsertedUpdatedAndDeleted()
        {
            DALITimer timer = new DALITimer { SiteID = 1, ControllerID = 4, ID = 1, Code = "TM01", Description = "Morning", Enabled = true, StartDate = new DateTime(2024, 3, 1, 6, 0, 0), Duration = 30, Frequency = 1, Mask = 0x1F };
            // The culture is swapped only around the insert and restored in finally, so a failing
            // insert cannot leave en-GB set for later tests.
            CultureInfo culture = CultureInfo.CurrentCulture;
            CultureInfo.CurrentCulture = new CultureInfo("en-GB");                             // dates written day first
            try
            {
                m_Sql.InsertTimer(timer);
            }
            finally
            {
                CultureInfo.CurrentCulture = culture;
            }
            // A month-first reading of the same day and month would give 3 January, so getting 1
            // March back shows the date survived the insert.
            Assert.Equal(new DateTime(2024, 3, 1, 6, 0, 0), (DateTime)m_Sql.ExecuteScalar("SELECT StartDate FROM Timer WHERE ControllerID = 4", false));
            timer.Description = "Early";
            timer.StartDate = new DateTime(2024, 3, 1, 5, 30, 0);
            m_Sql.UpdateTimer(timer);
            ControllerHoliday holiday = new ControllerHoliday { SiteID = 1, ControllerID = 4, ID = 1, Code = "HOL01", Description = "New year", Enabled = true, StartDate = new DateTime(2000, 1, 1), Duration = 1 };
            m_Sql.InsertHoliday(holiday);
            holiday.Duration = 3;
            // UpdateHistory is given the holiday; the Duration of 3 read back below shows it
            // stored the change.
            m_Sql.UpdateHistory(holiday);
            DALISequence sequence = new DALISequence { SiteID = 1, ControllerID = 4, ID = 7, Code = "SQ07", Description = "Open", Enabled = true, Steps = "1" };
            m_Sql.InsertSequence(sequence);
            sequence.Steps = "1,2";
            m_Sql.UpdateSequence(sequence);

            SqlDataReader reader = m_Sql.ExecuteQuery("SELECT * FROM Timer WHERE ControllerID = 4", false);
            Assert.True(reader.Read());
            DALISchedule readTimer = m_Sql.ExtractDaliTimer(reader);
            reader.Close();
            Assert.Equal("Early", readTimer.Description);
            Assert.Equal(new DateTime(2024, 3, 1, 5, 30, 0), readTimer.StartDate);

            reader = m_Sql.ExecuteQuery("SELECT * FROM Holiday WHERE ControllerID = 4", false);
            Assert.True(reader.Read());
            Assert.Equal(3, m_Sql.ExtractDaliHolidays(reader).Duration);
            reader.Close();

            reader = m_Sql.ExecuteQuery("SELECT * FROM Sequence WHERE ControllerID = 4", false);
            Assert.True(reader.Read());
            Assert.Equal("1,2", m_Sql.ExtractDaliSequence(reader).Steps);
            reader.Close();

            m_Sql.DeleteAllTimers();
            m_Sql.DeleteAllHolidays();
            m_Sql.DeleteAllSequence();
            // Counts are never negative, so a zero sum means all three tables are empty.
            Assert.Equal(0, (int)m_Sql.ExecuteScalar("SELECT COUNT(*) FROM Timer", false) + (int)m_Sql.ExecuteScalar("SELECT COUNT(*) FROM Holiday", false)
                + (int)m_Sql.ExecuteScalar("SELECT COUNT(*) FROM Sequence", false));
        }

        [Fact]
        public void UniqueLinesAndGroupQueriesFollowTheFilters()
        {
            // Buildings.Add writes through the static LinqSupport connection string, which points
            // at this database only for the fill.
            LinqSupport.m_ConnectionString = m_Database.ConnectionString;
            Buildings.Add(new LinqSupport());
            LinqSupport.m_ConnectionString = string.Empty;

            // -1 or an empty string leaves a filter off. Site 1 alone gives both lines of
            // controllers 1 to 3 after All Lines, and adding Block 1 and controller 2 leaves LA2
            // and LB2.
            Assert.Equal(new object[] { "All Lines", "LA1", "LA2", "LA3", "LB1", "LB2", "LB3" }, m_Sql.GetUniqueLines(1, -1, string.Empty, -1).ToArray());
            Assert.Equal(new object[] { "All Lines", "LA2", "LB2" }, m_Sql.GetUniqueLines(1, -1, "Block 1", 2).ToArray());

            // Level 21 keeps controllers 1 and 3 of site 1, whose groups are GA02 and GA05. Block
            // 2 with Gate matches only site 2's GA05, and line LB2 leads to controller 2 and its
            // GA01.
            Assert.Equal(new[] { "GA02", "GA05" }, Codes(m_Sql.GetSQLGroupResult(1, 21, string.Empty, -1, string.Empty)));
            Assert.Equal(new[] { "GA05" }, Codes(m_Sql.GetSQLGroupResult(-1, -1, "Block 2", -1, "Gate")));
            Assert.Equal(new[] { "GA01" }, Codes(m_Sql.GetSQLGroupFromCtrlResult(1, -1, string.Empty, -1, "LB2")));
        }

        /// <summary>
        /// Reads the Code column of every row; the using block closes the reader when the loop ends
        /// or throws.
        /// </summary>
        string[] Codes(string query)
        {
            List<string> codes = new List<string>();
            using (SqlDataReader reader = m_Sql.ExecuteQuery(query, false))
                while (reader.Read())
                    codes.Add((string)reader["Code"]);
            return codes.ToArray();
        }
    }
}
