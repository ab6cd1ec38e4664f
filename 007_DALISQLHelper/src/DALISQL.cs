/*
 * Wraps one SQL Server connection and builds and runs the SQL text for several tables:
 * ControllerInfo and GroupLevels lookups, plus CustomZone, Schedule, Timer, Sequence and Holiday
 * rows. Callers call Open first, which creates and opens m_SqlCn. The data methods then run their
 * commands on that same open connection, either through ExecuteNonQuery or ExecuteQuery with bOpen
 * false, or through their own SqlCommand when DateTime parameters are needed. Text values are
 * embedded in the SQL after SqlText doubles their quotes, numbers are concatenated, and dates are
 * bound as parameters. Query methods return open SqlDataReader objects that the caller closes, and
 * the Extract methods turn the reader's row into a DALI object.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.ComponentModel;
using Dali.Common;

namespace DALISQLHelper
{
	public class DALISQL
	{
        /// <summary>
        /// The single connection every data method uses, set only by Open. Before Open,
        /// ExecuteNonQuery, ExecuteQuery and ExecuteScalar find it null and return without running,
        /// while methods that build a SqlCommand directly fail inside their own try.
        /// </summary>
        private System.Data.SqlClient.SqlConnection m_SqlCn;
		/// <summary>
		/// Fallback used by Open when it is given an empty string; it is public so a caller can set
		/// it and then call Open(String.Empty).
		/// </summary>
		public string m_ConnectionString;
		private int m_SiteID;
		private int m_ControllerID;

        //*********************************************************************************************
        //SQLServer Statement
        public bool IsOpen()
        {
            // Only the Open state counts; Closed, Connecting, Broken and every other state give
            // false. m_SqlCn must already be set by Open, as its State is read directly.
            if (this.m_SqlCn.State == ConnectionState.Open)
                return true;
            else
                return false;


        }
        /// <summary>
        /// Collects every distinct line name from both the LineA and LineB columns of
        /// ControllerInfo, applying the same optional filters to each half. A filter is off when
        /// its int is below zero or its address is empty; sAddress must not be null, as its Length
        /// is read. The query runs on the already open connection (bOpen false).
        /// </summary>
        public ArrayList GetUniqueLines(int SiteID,int nLevel,string sAddress, int nController)
        {

			ArrayList LinesList=new ArrayList();
			System.Data.SqlClient.SqlDataReader Reader;
			string SiteIDString=String.Empty;
			string LevelIDString=String.Empty;
			string CompleString=String.Empty;
			string ControllerID = String.Empty;
			string sLine;
			string sSql1="";
			string sSql2="",sSelect;
			string WhereString=String.Empty,sResult=String.Empty;
			// Each active filter becomes one comparison; an inactive one leaves its string empty
			// so the joining below skips it.
			if (SiteID > -1)
				SiteIDString = " SiteID = " + SiteID.ToString();
			if (nLevel > -1)
				LevelIDString = " BuildingLevel = " + nLevel.ToString();
			if (sAddress.Length > 0)
				sAddress = " Address = '" + SqlText(sAddress) + "' ";
			if (nController > -1)
				ControllerID = " ControllerID = " + nController.ToString();

			// With no filter, WhereString stays empty and both SELECTs lead straight into UNION.
			if (SiteID < 0 && nLevel < 0 && sAddress == String.Empty && nController < 0)
			{
				sSql1 = "SELECT DISTINCT LineA AS Lines FROM ControllerInfo" ;
				sSql2 = "SELECT DISTINCT LineB as Lines FROM ControllerInfo";
			}
			else
			{
				sSql1 = "SELECT DISTINCT LineA AS Lines FROM ControllerInfo ";
				sSql2 = "SELECT DISTINCT LineB AS Lines FROM ControllerInfo ";
				// This test uses nController > -1, as ControllerID is built, so a controller
				// filter of 0 on its own also starts a WHERE clause.
				if (SiteIDString.Length > 0 || LevelIDString.Length >0 || sAddress.Length >0 || nController > -1)
				{
					WhereString = "WHERE ";
					// Comparisons are joined with AND in a fixed order: site, level, address,
					// controller. Example: SiteID 3, nLevel -1, an empty address and nController 0
					// give WHERE  SiteID = 3 AND  ControllerID = 0.
					if (SiteIDString.Length >0)
						CompleString = SiteIDString;
					if (LevelIDString.Length > 0)
					{
						if (CompleString.Length > 0)
							CompleString = CompleString + " AND ";
						CompleString = CompleString + LevelIDString;
					}
					if (sAddress.Length > 0)
					{
						if (CompleString.Length > 0)
							CompleString = CompleString + " AND ";
						CompleString = CompleString + sAddress;
					}
					if (ControllerID.Length > 0)
					{
						if (CompleString.Length > 0)
							CompleString = CompleString + " AND ";
						CompleString = CompleString + ControllerID;
					}
					WhereString = WhereString + CompleString;
				}		
			}
			// The same WHERE follows both SELECTs, and UNION drops duplicates across them. A line
			// found in LineA on one controller and in LineB on another therefore appears once, and
			// ORDER BY 1 sorts by that single column.
			sSelect = sSql1 + WhereString + " UNION " + sSql2 + WhereString + " ORDER BY 1";
			// ExecuteQuery returns null when the query fails, and Reader.Read then throws out of
			// this method.
			Reader = ExecuteQuery(sSelect,false);

			// All Lines always sits at index 0, ahead of the sorted names, even when no row
			// matches.
			LinesList.Add("All Lines");
			while(Reader.Read())
			{
				// A NULL line value names no line and is skipped.
				if (Reader["Lines"] == DBNull.Value)
					continue;
				sLine = (string)Reader["Lines"];
				LinesList.Add(sLine.ToString());
			}
			// Closing the reader here keeps it from holding the shared connection for the next
			// command.
			Reader.Close();

			return LinesList;
		}
        /// <summary>
        /// Builds and returns the SQL text only; nothing is run here. Filters work as in
        /// GetUniqueLines, plus sGroup, which must equal the Description column; neither string may
        /// be null. Example: SiteID 2, nLevel -1, an empty address, nController -1 and sGroup Lobby
        /// give SELECT * FROM GroupLevels WHERE SiteID = 2 AND  Description = 'Lobby'  ORDER BY
        /// Description.
        /// </summary>
        public string GetSQLGroupResult(int SiteID,int nLevel,string sAddress, int nController,string sGroup)
        {
			string SiteIDString="";
			string LevelIDString="";
			string sSql="";
			string WhereString="",CompleString="",ControllerID="";


			if (SiteID > -1)
				SiteIDString = " SiteID = " + SiteID.ToString();
			if (nLevel > -1)
				LevelIDString = " BuildingLevel = " + nLevel.ToString();
			if (sAddress.Length > 0)
				sAddress = " Address = '" + SqlText(sAddress) + "' ";
			if (nController > -1) 
				ControllerID = " ControllerID = " + nController.ToString();
			if (sGroup.Length > 0)
				sGroup = " Description = '" + SqlText(sGroup) + "' ";

			if (SiteID < 0 && nLevel < 0 && sAddress == String.Empty && nController < 0 && sGroup == String.Empty)
			{
				// The unfiltered query has no ORDER BY, so its rows come in whatever order the
				// server returns them.
				sSql = "SELECT * FROM GroupLevels" ;
			}
			else
			{
				// Each clause string brings its own leading space or bracket, which separates it
				// from WHERE.
				sSql = "SELECT * FROM GroupLevels WHERE";
				if (SiteIDString.Length >0)
					CompleString = SiteIDString;
				if (LevelIDString.Length > 0)
				{
					if (CompleString.Length > 0)
						CompleString = CompleString + " AND ";
					CompleString = CompleString + LevelIDString;
				}
				if (sAddress.Length > 0)
				{
					if (CompleString.Length > 0)
						CompleString = CompleString + " AND ";
					CompleString = CompleString + sAddress;
				}
				if (ControllerID.Length > 0)
				{
					if (CompleString.Length > 0)
						CompleString = CompleString + " AND ";
					CompleString = CompleString + ControllerID;
				}
				if (sGroup.Length > 0)
				{
					if (CompleString.Length > 0)
						CompleString = CompleString + " AND ";
					CompleString = CompleString + sGroup;
				}
				sSql = sSql + CompleString;
				sSql = sSql + " ORDER BY Description";
			}
			return sSql								;

		}
        /// <summary>
        /// Filters are built as in GetSQLGroupResult, but the last filter is a line name that may
        /// be in either LineA or LineB. Returns the SQL text without running it.
        /// </summary>
        public string GetSQLGroupFromCtrlResult(int SiteID,int nLevel,string sAddress, int nController,string sLine)
        {
			string SiteIDString="";
			string LevelIDString="";
			string sSql="";
			string WhereString="",CompleString="",ControllerID="";


			if (SiteID > -1)
				SiteIDString = " SiteID = " + SiteID.ToString();
			if (nLevel > -1)
				LevelIDString = " BuildingLevel = " + nLevel.ToString();
			if (sAddress.Length > 0)
				sAddress = " Address = '" + SqlText(sAddress) + "' ";
			if (nController > -1) 
				ControllerID = " ControllerID = " + nController.ToString();
			if (sLine.Length > 0)
				sLine = "( LineA = '" + SqlText(sLine) + "' OR LineB = '" + SqlText(sLine) + "') ";

			if (SiteID < 0 && nLevel < 0 && sAddress == String.Empty && nController < 0 && sLine == String.Empty)
			{
				sSql = "SELECT * FROM GroupLevels" ;
			}
			else
			{
				sSql = "SELECT * FROM GroupLevels WHERE";
				if (SiteIDString.Length >0)
					CompleString = SiteIDString;
				if (LevelIDString.Length > 0)
				{
					if (CompleString.Length > 0)
						CompleString = CompleString + " AND ";
					CompleString = CompleString + LevelIDString;
				}
				if (sAddress.Length > 0)
				{
					if (CompleString.Length > 0)
						CompleString = CompleString + " AND ";
					CompleString = CompleString + sAddress;
				}
				if (ControllerID.Length > 0)
				{
					if (CompleString.Length > 0)
						CompleString = CompleString + " AND ";
					CompleString = CompleString + ControllerID;
				}
				if (sLine.Length > 0)
				{
					if (CompleString.Length > 0)
						CompleString = CompleString + " AND ";
					CompleString = CompleString + sLine;
				}
				sSql = sSql + CompleString;
				sSql = sSql + " ORDER BY Description";
			}
			return sSql								;

		}
        /// <summary>
        /// Updates the CustomZone row whose ID equals dg.ID, setting Name, Description and List;
        /// SiteID keeps its stored value. An error is only printed, so the caller cannot tell
        /// whether a row changed.
        /// </summary>
        public void UpdateCustom(DALICustom dg)
        {
			try
			{
				string sSql = "UPDATE  CustomZone SET Name= '" + SqlText(dg.Name) + 
					"', Description ='" + SqlText(dg.Description) +
					"', List = '" + SqlText(dg.List) + "' WHERE ID=" + dg.ID.ToString();
				ExecuteNonQuery(sSql,false);
			}
			catch(Exception e)
			{
				Console.WriteLine( e.Message);
			}
		}
        public void InsertCustom(DALICustom dg)
        {
			try
			{
				// dg.ID is not written; only Name, Description, List and SiteID go into the new
				// row.
				string sSql = "INSERT INTO CustomZone" + 
					" ( Name,Description,List,SiteID )" + 
					" VALUES ('" + SqlText(dg.Name) +  "','" + SqlText(dg.Description)  + 
					"','" + SqlText(dg.List) + "', " + dg.SiteID.ToString() + ")";
				ExecuteNonQuery(sSql,false);
			}
			catch(Exception e)
			{
				Console.WriteLine(e.Message);
			}

		}
        /// <summary>
        /// Removes every CustomZone row; any error is dropped without output.
        /// </summary>
        public void DeleteAllCustom()
        {
			try
			{
				string sQuery = "DELETE FROM CustomZone";
				ExecuteNonQuery(sQuery,false);
			}
			catch(Exception)
			{
			}
		}
        /// <summary>
        /// Removes the CustomZone row with this ID; no match and an error both pass silently.
        /// </summary>
        public void DeleteCustom(int nID)
		{
			try
			{
				string sQuery = "DELETE FROM CustomZone WHERE ID=" + nID.ToString();
				ExecuteNonQuery(sQuery,false);
			}
			catch(Exception)
			{
			}
		}
        /// <summary>
        /// Unlike the other Extract methods that take a reader, this one calls Read itself, so each
        /// call moves the reader on one row and the caller must not call Read first. With no row
        /// left the field reads throw, the message is printed and dg comes back with its defaults.
        /// </summary>
        public DALICustom ExtractDaliCustom(System.Data.SqlClient.SqlDataReader  Reader)
        {
			DALICustom dg = new DALICustom();
			try
			{
				Reader.Read();
				dg.ID					=(int)Reader["ID"];
				dg.Name					=ReadString(Reader,"Name");
				dg.Description			=ReadString(Reader,"Description");
				dg.List					=ReadString(Reader,"List");
			}
			catch(Exception e)
			{
				Console.WriteLine( e.Message);
			}
			return dg;
		}
        #region dataaccess

        /// <summary>
        /// Rewrites every listed column of the Schedule row whose ScheduleId equals dg.SchID,
        /// including Done and the ID column. It uses m_SqlCn directly, so Open must have succeeded;
        /// errors are printed and not passed on.
        /// </summary>
        public void UpdateSchedule(DALISchedule dg)
        {
			try
			{
				string Enabled;
				// Bit columns are written as the literals 1 and 0.
				if (dg.Enabled)
					Enabled = "1";
				else
					Enabled = "0";
				string Suspended;
				if (dg.Suspended)
					Suspended = "1";
				else
					Suspended = "0";
				// Text fields go through SqlText and numbers are concatenated as they are. The two
				// DateTime values are bound as parameters, so their format does not depend on how
				// a date would be turned into text.
				string sSql = "UPDATE Schedule SET SchName= '" + SqlText(dg.SchName) + 
					"', SchDescription ='" + SqlText(dg.SchDescription) +
					"', SchList = '" + SqlText(dg.SchList) + 
					"',ID = " + dg.ID +  
					",Code = '"  + SqlText(dg.Code) +
					"', Description = '" + SqlText(dg.Description) + 
					"', Enabled =" + Enabled + 
					", Suspended ="+Suspended+ 
					", StartDate = @startdate," + 
					" Duration = "  + dg.Duration + 
					", Frequency ="  + dg.Frequency +
					", Mask ="  + dg.Mask +
					", Style ="  + dg.Style +
					", StartTime = "  + dg.StartTime +
					", EndTime ="  + dg.EndTime +
					", Interval ="  + dg.Interval +
					",TriggerTime = @triggertime, Done = " + dg.Done.ToString() +
                    ", SchType = " + dg.SchType +
                    ", Data = '" + SqlText(dg.Data) +
					"' WHERE ScheduleId=" + dg.SchID.ToString();
				SqlCommand cmd = new SqlCommand(sSql, m_SqlCn);
				cmd.Parameters.Add("@startdate",System.Data.SqlDbType.DateTime);
				cmd.Parameters.Add("@triggertime",System.Data.SqlDbType.DateTime);
				cmd.Parameters["@startdate"].Value = dg.StartDate;
				cmd.Parameters["@triggertime"].Value=dg.TriggerTime;
				cmd.ExecuteNonQuery();
			}
			catch(Exception e)
			{
				Console.WriteLine(e.Message);
			}

		}
        /// <summary>
        /// The name is trimmed and cut to 30 characters before insert, and the shortened name is
        /// written back into dg so the caller sees what was stored. A failed insert is written to
        /// the console and thrown on to the caller.
        /// </summary>
        public void InsertSchedule(DALISchedule dg)
        {
			try
			{
				string Enabled;
				if (dg.Enabled)
					Enabled = "1";
				else
					Enabled = "0";
				string Suspended;
				if (dg.Suspended)
					Suspended = "1";
				else
					Suspended = "0";

				string SchName = dg.SchName;
				// A null SchName throws here and the insert is skipped.
				SchName = SchName.Trim();
				int nLength=SchName.Length;
				// Example: a name that is 35 characters after trimming keeps its first 30; a name
				// of 30 characters or fewer is kept whole.
				if (nLength > 30)
				{
					SchName = SchName.Substring(0,30);
				}

				dg.SchName = SchName;

				string sSql = "INSERT INTO Schedule" + 
					" ( SchName,SchDescription,SchList,ID,Code,Description,Enabled,Suspended,StartDate,Duration,Frequency,Mask,Style,StartTime,EndTime,Interval,TriggerTime,Done,SchType,Data )" + 
					" VALUES ('" + SqlText(dg.SchName) + "','" + SqlText(dg.SchDescription) + "','" + SqlText(dg.SchList) 
					+ "', " + dg.ID + ",'" + SqlText(dg.Code) 
					+ "', '" + SqlText(dg.Description) + "'," + Enabled + ", "+Suspended
					+",@startdate ," + dg.Duration + "," + dg.Frequency + "," + dg.Mask + "," + dg.Style + "," + dg.StartTime 
					+ "," + dg.EndTime + "," + dg.Interval+ ",@triggertime ," + dg.Done.ToString() + "," +
					dg.SchType + ", '" + SqlText(dg.Data) + "')";
				SqlCommand  cmd = new SqlCommand(sSql, m_SqlCn);
				cmd.Parameters.Add("@startdate",System.Data.SqlDbType.DateTime);
				cmd.Parameters.Add("@triggertime",System.Data.SqlDbType.DateTime);
				cmd.Parameters["@startdate"].Value = dg.StartDate;
				cmd.Parameters["@triggertime"].Value=dg.TriggerTime;
				cmd.ExecuteNonQuery();
			}
			catch(Exception e)
			{
				Console.WriteLine(e.Message);
				// throw with no operand passes the same exception on with its original stack
				// trace. This is the only schedule write here that does not swallow its error.
				throw;
			}
		}
        /// <summary>
        /// Sets Done to 1, which takes the row out of both ExtractNextDue (Done 0) and
        /// GetSQLSchedule(true) (Done 0 or 2).
        /// </summary>
        public void UpdateFlagDone(int nID)
        {
			try
			{
				string sSql = "UPDATE Schedule SET Done= 1 WHERE ScheduleId=" + nID.ToString();
				ExecuteNonQuery(sSql,false);
			}
			catch(Exception e)
			{
				Console.WriteLine(e.Message);
			}

		}
        /// <summary>
        /// Sets Done to 2, so ExtractNextDue no longer returns the row, but GetSQLSchedule(true)
        /// still lists it.
        /// </summary>
        public void UpdateFlagError(int nID, string sList)
        {
			try
			{
				string sSql;
				// An empty sList leaves SchList as stored. A null sList is not equal to
				// String.Empty, and SqlText returns it as null, which concatenates as nothing, so
				// SchList is set to an empty string.
				if (sList != String.Empty)
					sSql = "UPDATE Schedule SET Done = 2, SchList = '" + SqlText(sList) + "' WHERE ScheduleId=" + nID.ToString();
				else
					sSql = "UPDATE Schedule SET Done = 2 WHERE ScheduleId=" + nID.ToString();
				ExecuteNonQuery(sSql,false);
			}
			catch(Exception e)
			{
				Console.WriteLine(e.Message);
			}

		}
        /// <summary>
        /// Returns an open reader over every Schedule row with Done 0 whose TriggerTime is at or
        /// before the local time of this call, or null after logging an error. Each row can be
        /// turned into a DALISchedule with ExtractSchedule, and the caller must close the reader.
        /// </summary>
        public  SqlDataReader ExtractNextDue()
        {
			string sSql;
            SqlDataReader   Reader=null;
			try
			{
				sSql = "SELECT * FROM Schedule WHERE Done=0 AND TriggerTime <= @now";
                SqlCommand cmd = new SqlCommand(sSql, m_SqlCn);
				cmd.Parameters.Add("@now",System.Data.SqlDbType.DateTime);
				// DateTime.Now is local time, so this comparison holds only for TriggerTime values
				// stored as local times.
				cmd.Parameters["@now"].Value = DateTime.Now;
				Reader = cmd.ExecuteReader(); 
			}
			catch(Exception e)
			{
				DaliLogger.Error("Error on ExtractNextDue()",e);
			}

			return Reader;
		}
        /// <summary>
        /// Reads the reader's current row, so the caller must already have called Read and got
        /// true. Each cast needs the exact stored type: a bit for Enabled, a tinyint for Frequency
        /// and an int for Duration. The first cast that fails is logged, and dg is returned with
        /// the fields read so far and defaults for the rest.
        /// </summary>
        public DALISchedule ExtractSchedule(SqlDataReader dr)
        {
			DALISchedule dg = new DALISchedule();
			try
			{
				dg.SchID			=(int)dr["ScheduleId"];
				dg.SchName			=ReadString(dr,"SchName");
				dg.SchDescription	=ReadString(dr,"SchDescription");
				dg.SchList			=ReadString(dr,"SchList");
				dg.SchType			=(int)dr["SchType"];
				dg.ID				=(int)dr["ID"];
				dg.Code				=ReadString(dr,"Code");
				dg.Description		=ReadString(dr,"Description");
				dg.Enabled			=(bool)dr["Enabled"];
				dg.StartDate		=(DateTime)dr["StartDate"];
				// The int is narrowed to short; in the default unchecked context 40000 becomes
				// -25536, since 40000 - 65536 = -25536.
				dg.Duration			=(short)(int)dr["Duration"];
				dg.Frequency		=(byte)dr["Frequency"];
				dg.Mask				=(int)dr["Mask"];
				dg.Style			=(int)dr["Style"];
				dg.StartTime		=(int)dr["StartTime"];
				dg.EndTime			=(int)dr["EndTime"];
				dg.Interval			=(int)dr["Interval"];
				dg.TriggerTime		=(DateTime)dr["TriggerTime"];
				dg.Data				=ReadString(dr,"Data");
				dg.Done				=(int)dr["Done"];


			}
			catch(Exception e)
			{
				DaliLogger.Error("Error on ExtractSchedule()",e);
			}
			return dg;
		}
        /// <summary>
        /// Returns an open reader over the Schedule row with this ScheduleId, empty when none
        /// matches, or null on error. The caller calls Read and closes the reader.
        /// </summary>
        public  SqlDataReader GetSQLScheduleResult(int ID)
        {
            SqlDataReader Reader = null;
            try
            {
                string sSql = "SELECT * FROM Schedule WHERE ScheduleId=" + ID.ToString();

                Reader = ExecuteQuery(sSql, false);
            }
            catch (Exception e)
            {
                Console.WriteLine(e.Message);
            }
            return Reader;
        }

        /// <summary>
        /// bPending true returns rows with Done 0 or 2, leaving out those set by UpdateFlagDone;
        /// false returns all rows. Rows come in ScheduleId order, the result is null on error, and
        /// the caller closes the reader.
        /// </summary>
        public SqlDataReader GetSQLSchedule(bool bPending)
        {
            SqlDataReader Reader = null;
            try
            {
                string sSql;
                if (bPending)
                    sSql = "SELECT * FROM Schedule WHERE Done = 0 OR Done = 2 ORDER BY ScheduleId";
                else
                    sSql = "SELECT * FROM Schedule ORDER BY ScheduleId";
                Reader = ExecuteQuery(sSql, false);
            }
            catch (Exception e)
            {
                Console.WriteLine(e.Message);
            }
            return Reader;
        }
        /// <summary>
        /// Removes every Schedule row; errors are dropped without output.
        /// </summary>
        public void DeleteAllSchedules()
        {
			try
			{
				string sQuery = "DELETE FROM Schedule";
				ExecuteNonQuery(sQuery,false);
			}
			catch(Exception)
			{
			}
		}
        /// <summary>
        /// Removes the Schedule row with this ScheduleId; errors are dropped without output.
        /// </summary>
        public void DeleteSchedules(int nID)
        {
			try
			{
				string sQuery = "DELETE FROM Schedule WHERE ScheduleId=" + nID.ToString();
				ExecuteNonQuery(sQuery,false);
			}
			catch(Exception)
			{
			}
		}



        #endregion
        #region timers
        /// <summary>
        /// Adds one Timer row with dg's SiteID, ControllerID and ID, using the shared open
        /// connection. Errors are printed with a TimeSQL prefix and not passed on.
        /// </summary>
        public void InsertTimer(DALITimer dg)
        {
			try
			{
				string Enabled;
				if (dg.Enabled)
					Enabled = "1";
				else
					Enabled = "0";
				string Suspended;
				if (dg.Suspended)
					Suspended = "1";
				else
					Suspended = "0";

				// StartDate is passed as a DateTime parameter, as in UpdateTimer, so its format
				// does not depend on the culture used to turn it into text.
				string sSql = "INSERT INTO Timer (" + 
					" SiteID,ControllerID,ID,Code,Description,Enabled,Suspended,StartDate,Duration,Frequency,Mask,Style,StartTime,EndTime,Interval )" + 
					" VALUES (" + dg.SiteID + "," + dg.ControllerID  + "," 
					+ dg.ID + ", '" + SqlText(dg.Code) 
					+ "','" + SqlText(dg.Description) + "'," + Enabled + ", "+Suspended+","
					+ "@startdate," + dg.Duration + ","
					+ dg.Frequency + "," + dg.Mask + "," + dg.Style + "," + dg.StartTime 
					+ "," + dg.EndTime + "," + dg.Interval+ ")";
				SqlCommand cmd = new SqlCommand(sSql, m_SqlCn);
				cmd.Parameters.Add("@startdate",System.Data.SqlDbType.DateTime);
				cmd.Parameters["@startdate"].Value = dg.StartDate;
				cmd.ExecuteNonQuery();
			}
			catch(Exception e)
			{
				Console.WriteLine("TimeSQL:" + e.Message);
			}

		}
        /// <summary>
        /// Updates the Timer row matched by all three of SiteID, ID and ControllerID. Suspended is
        /// not in the SET list, so it keeps its stored value.
        /// </summary>
        public void UpdateTimer(DALITimer dg)
        {
			try
			{
				string Enabled;
				if (dg.Enabled)
					Enabled = "1";
				else
					Enabled = "0";
                 string sSql = "UPDATE Timer SET Code = '" + SqlText(dg.Code) +
					"', Description = '" + SqlText(dg.Description) + 
					"', Enabled =" + Enabled + 
					", StartDate = @startdate," + 
					" Duration = " + dg.Duration + 
					", Frequency =" + dg.Frequency +
					", Mask =" + dg.Mask +
					", Style =" + dg.Style +
					", StartTime = " + dg.StartTime +
					", EndTime =" + dg.EndTime +
					", Interval =" + dg.Interval +
					" WHERE SiteID = " + dg.SiteID.ToString() 
					+ " AND ID = " + dg.ID.ToString()+ 
					" AND ControllerID = " + dg.ControllerID.ToString();
				SqlCommand cmd = new SqlCommand(sSql, m_SqlCn);
				cmd.Parameters.Add("@startdate",System.Data.SqlDbType.DateTime);
				cmd.Parameters["@startdate"].Value = dg.StartDate;
				cmd.ExecuteNonQuery();
			}
			catch(Exception e)
			{
				Console.WriteLine( e.Message);
			}

		}

        /// <summary>
        /// Removes every Timer row; errors are dropped.
        /// </summary>
        public void DeleteAllTimers()
        {
			try
			{
				string sQuery = "DELETE FROM Timer";
				ExecuteNonQuery(sQuery,false);
			}
			catch(Exception)
			{
			}
		}
        /// <summary>
        /// Reads the current Timer row into a DALISchedule, with the same cast rules as
        /// ExtractSchedule; the caller must already have called Read. The site and controller
        /// columns are not read.
        /// </summary>
        public DALISchedule ExtractDaliTimer(SqlDataReader  Reader)
        {
			DALISchedule dg = new DALISchedule();
			try
			{
				dg.ID				=(int)Reader["ID"];
				dg.Code				=ReadString(Reader,"Code");
				dg.Description		=ReadString(Reader,"Description");
				dg.Enabled			=(bool)Reader["Enabled"];
				dg.StartDate		=(DateTime)Reader["StartDate"];
				dg.Duration			=(short)(int)Reader["Duration"];
				dg.Frequency		=(byte)Reader["Frequency"];
				dg.Mask				=(int)Reader["Mask"];
				dg.Style			=(int)Reader["Style"];
				dg.StartTime		=(int)Reader["StartTime"];
				dg.EndTime			=(int)Reader["EndTime"];
				dg.Interval			=(int)Reader["Interval"];
			}
			catch(Exception e)
			{
				Console.WriteLine( e.Message);
			}
			return dg;
		}
        /// <summary>
        /// Matches on ID alone. If SiteID 1 and SiteID 2 both hold a timer with ID 5, a call for ID
        /// 5 rewrites both rows. Only the timing columns change; Code, Description and Enabled keep
        /// their stored values.
        /// </summary>
        public void UpdateMDBTimer(DALITimer dg)
        {
			try
			{
				string Enabled;
				if (dg.Enabled)
					Enabled = "1";
				else
					Enabled = "0";
				string sSql = "UPDATE Timer SET" +
					" StartDate = @startdate," + 
					" Duration = " + dg.Duration+ 
					", Frequency =" + dg.Frequency +
					", Mask =" + dg.Mask +
					", Style =" + dg.Style +
					", StartTime = " + dg.StartTime +
					", EndTime =" + dg.EndTime +
					", Interval =" + dg.Interval +
					" WHERE  ID = " + dg.ID.ToString() ;
				SqlCommand cmd = new SqlCommand(sSql, m_SqlCn);
				cmd.Parameters.Add("@startdate",System.Data.SqlDbType.DateTime);
				cmd.Parameters["@startdate"].Value = dg.StartDate;
				cmd.ExecuteNonQuery();
			}
			catch(Exception e)
			{
				Console.WriteLine( e.Message);
			}

		}


        #endregion 
        #region sequence
        /// <summary>
        /// Adds one Sequence row; Steps is stored as one text value after its quotes are doubled.
        /// Errors are printed and dropped.
        /// </summary>
        public void InsertSequence(DALISequence dg)
        {
			try
			{
				string Enabled;
				if (dg.Enabled)
					Enabled = "1";
				else
					Enabled = "0";

				string sSql = "INSERT INTO Sequence (" + 
					" SiteID,ControllerID,ID,Code,Description,Enabled,Steps )" + 
					" VALUES (" + dg.SiteID + "," + dg.ControllerID  + "," 
					+ dg.ID + ", '" + SqlText(dg.Code) 
					+ "','" + SqlText(dg.Description) + "'," + Enabled + ", '"+SqlText(dg.Steps)+"')";
				ExecuteNonQuery(sSql,false);
			}
			catch(Exception e)
			{
				Console.WriteLine( e.Message);
			}

		}
        /// <summary>
        /// Updates the Sequence row matched by SiteID, ID and ControllerID, rewriting Code,
        /// Description, Enabled and Steps.
        /// </summary>
        public void UpdateSequence(DALISequence dg)
        {
			try
			{
				string Enabled;
				if (dg.Enabled)
					Enabled = "1";
				else
					Enabled = "0";
				string sSql = "UPDATE Sequence SET Code = '" + SqlText(dg.Code) +
					"', Description = '" + SqlText(dg.Description) + 
					"', Enabled =" + Enabled + ", Steps='"+SqlText(dg.Steps)+"'" +
					" WHERE SiteID = " + dg.SiteID.ToString() 
					+ " AND ID = " + dg.ID.ToString()+ 
					" AND ControllerID = " + dg.ControllerID.ToString();
				ExecuteNonQuery(sSql,false);
			}
			catch(Exception e)
			{
				Console.WriteLine(e.Message);
			}

		}
        /// <summary>
        /// Removes every Sequence row; errors are dropped.
        /// </summary>
        public void DeleteAllSequence()
        {
			try
			{
				string sQuery = "DELETE FROM Sequence";
				ExecuteNonQuery(sQuery,false);
			}
			catch(Exception)
			{
			}
		}
        /// <summary>
        /// Reads the current Sequence row; the caller must already have called Read. ReadString
        /// turns a NULL Steps into an empty string, while a NULL ID or Enabled throws, is printed
        /// and leaves the rest at their defaults.
        /// </summary>
        public DALISequence ExtractDaliSequence(SqlDataReader  Reader)
        {
			DALISequence  dg = new DALISequence();
			try
			{
				dg.ID				=(int)Reader["ID"];
				dg.Code				=ReadString(Reader,"Code");
				dg.Description		=ReadString(Reader,"Description");
				dg.Enabled			=(bool)Reader["Enabled"];
				dg.Steps			=ReadString(Reader,"Steps");
			}
			catch(Exception e)
			{
				Console.WriteLine(e.Message);
			}
			return dg;
		}
        /// <summary>
        /// Returns only ID, Code and Description for each sequence; Steps is not read. A row that
        /// fails to convert is skipped and the loop goes on. The reader is closed before returning.
        /// </summary>
        public System.Collections.ArrayList ExtractDaliSequenceList(int SiteID, int ControllerID)
        {
			DALISequence dg = new DALISequence();
			SqlDataReader Reader;
			// Rows are limited to one site and controller and come back in ID order.
			string SQLQuery="SELECT * FROM Sequence WHERE SiteID= " + SiteID.ToString() + " AND ControllerID = " +
				ControllerID.ToString() + " ORDER BY ID";
			System.Collections.ArrayList List = new System.Collections.ArrayList();
			// A failed query gives a null reader, and Reader.Read then throws out of this method.
			Reader = ExecuteQuery(SQLQuery,false);
			while(Reader.Read())
			{
				try
				{
					// A new object is needed for each row because List.Add keeps a reference;
					// reusing one object would make every entry show the last row.
					dg = new DALISequence();
					dg.ID				=(int)Reader["ID"];
					dg.Code				=ReadString(Reader,"Code");
					dg.Description		=ReadString(Reader,"Description");
					List.Add(dg);
				}
				catch(Exception e)
				{
					Console.WriteLine(e.Message);
				}
			}
			Reader.Close();
			return List;
		}
        #endregion
        #region holidays

        /// <summary>
        /// Adds one Holiday row with dg's SiteID, ControllerID and ID. Errors are printed with a
        /// HolidaysSQL prefix and dropped.
        /// </summary>
        public void InsertHoliday(ControllerHoliday dg)
        {
			try
			{
				string Enabled;
				if (dg.Enabled)
					Enabled = "1";
				else
					Enabled = "0";

				// StartDate is passed as a DateTime parameter, so its format does not depend on
				// the culture used to turn it into text.
				string sSql = "INSERT INTO Holiday (" + 
					" SiteID,ControllerID,ID,Code,Description,Enabled,StartDate,Duration )" + 
					" VALUES (" + dg.SiteID + "," + dg.ControllerID  + "," 
					+ dg.ID + ", '" + SqlText(dg.Code) 
					+ "','" + SqlText(dg.Description) + "'," + Enabled + ", "
					+ "@startdate," + dg.Duration + ")";
				SqlCommand cmd = new SqlCommand(sSql, m_SqlCn);
				cmd.Parameters.Add("@startdate",System.Data.SqlDbType.DateTime);
				cmd.Parameters["@startdate"].Value = dg.StartDate;
				cmd.ExecuteNonQuery();
			}
			catch(Exception e)
			{
				Console.WriteLine("HolidaysSQL:" + e.Message);
			}

		}
        /// <summary>
        /// Updates the Holiday row matched by SiteID, ID and ControllerID, rewriting Code,
        /// Description, Enabled, StartDate and Duration.
        /// </summary>
        public void UpdateHistory(ControllerHoliday dg)
        {
			try
			{
				string Enabled;
				if (dg.Enabled)
					Enabled = "1";
				else
					Enabled = "0";
				string sSql = "UPDATE Holiday SET Code = '" + SqlText(dg.Code) +
					"', Description = '" + SqlText(dg.Description) + 
					"', Enabled =" + Enabled + 
					", StartDate = @startdate," + 
					" Duration = " + dg.Duration +
					" WHERE SiteID = " + dg.SiteID.ToString() 
					+ " AND ID = " + dg.ID.ToString()+ 
					" AND ControllerID = " + dg.ControllerID.ToString();
				SqlCommand cmd = new SqlCommand(sSql, m_SqlCn);
				cmd.Parameters.Add("@startdate",System.Data.SqlDbType.DateTime);
				cmd.Parameters["@startdate"].Value = dg.StartDate;
				cmd.ExecuteNonQuery();
			}
			catch(Exception e)
			{
				Console.WriteLine(e.Message);
			}

		}
        /// <summary>
        /// Removes every Holiday row; errors are dropped.
        /// </summary>
        public void DeleteAllHolidays()
        {
			try
			{
				string sQuery = "DELETE FROM Holiday";
				ExecuteNonQuery(sQuery,false);
			}
			catch(Exception)
			{
			}
		}
        /// <summary>
        /// Reads the current Holiday row into a DALISchedule; unlike ExtractDaliTimer it also fills
        /// SiteID and ControllerID. The caller must already have called Read.
        /// </summary>
        public DALISchedule ExtractDaliHolidays(SqlDataReader  Reader)
        {
			DALISchedule dg = new DALISchedule();
			try
			{
				dg.ID				=(int)Reader["ID"];
				dg.Code				=ReadString(Reader,"Code");
				dg.Description		=ReadString(Reader,"Description");
				dg.Enabled			=(bool)Reader["Enabled"];
				dg.StartDate		=(DateTime)Reader["StartDate"];
				dg.Duration			=(short)(int)Reader["Duration"];
				dg.SiteID			=(int)Reader["SiteID"];
				dg.ControllerID		=(int)Reader["ControllerID"];
			}
			catch(Exception e)
			{
				Console.WriteLine(e.Message);
			}
			return dg;
		}
        #endregion

        #region sqlexecute

        /// <summary>
        /// bOpen true opens m_SqlCn for this one command and closes it afterwards, even on error.
        /// bOpen false runs on the connection as it is and leaves it open, which is how every call
        /// in this class uses it. A null connection returns without running anything; any other
        /// error goes to the caller.
        /// </summary>
        public void ExecuteNonQuery(string sSQL, bool bOpen)
        {
            if (this.m_SqlCn == null)
                return;
            try
			{
				
				if (bOpen) this.m_SqlCn.Open();
				SqlCommand cmd = new SqlCommand(sSQL,this.m_SqlCn);
				cmd.ExecuteNonQuery();
			}
			finally
			{
				if (bOpen) this.m_SqlCn.Close();
			}
		}
        /// <summary>
        /// Returns a reader over the results, or null when there is no connection or the command
        /// fails. The error is only printed, so callers must check for null. Every call in this
        /// class passes bOpen false and relies on the connection opened by Open.
        /// </summary>
        public SqlDataReader ExecuteQuery(string sSQL, bool bOpen)
        {
            SqlDataReader  DataReader = null;
			if (this.m_SqlCn == null)
				return null;

			try
			{
				if (bOpen) this.m_SqlCn.Open();
				SqlCommand cmd = new SqlCommand(sSQL,this.m_SqlCn);
				DataReader =cmd.ExecuteReader();
			}
			catch(Exception e)
			{
				Console.WriteLine(e.Message);
			}
			finally
			{
				if (bOpen) this.m_SqlCn.Close();
			}
			return DataReader;
		}
        /// <summary>
        /// Returns the first column of the first row. It returns null when no row comes back or
        /// there is no connection, and DBNull.Value when that value is NULL. Errors go to the
        /// caller; bOpen works as in ExecuteNonQuery.
        /// </summary>
        public Object ExecuteScalar(string sSQL, bool bOpen)
        {
            Object obj = null;
            if (this.m_SqlCn == null)
                return null;

            try
            {
                if (bOpen) this.m_SqlCn.Open();
                SqlCommand cmd = new SqlCommand(sSQL, this.m_SqlCn);
                obj = cmd.ExecuteScalar();
            }
            finally
            {
                if (bOpen) this.m_SqlCn.Close();
            }
            return obj;
        }
        #endregion
        #region general
        /// <summary>
        /// An empty argument means use m_ConnectionString. Any failure, such as a malformed
        /// connection string or an unreachable server, gives false instead of an exception.
        /// </summary>
        public bool Open(string ConnectionString)
        {
            bool bOK = true;
			try
			{
				if (ConnectionString == String.Empty)
					ConnectionString = this.m_ConnectionString;

				// m_SqlCn is assigned before it is opened, so when opening it fails, IsOpen
				// reports false afterwards.
				this.m_SqlCn = new SqlConnection(ConnectionString);
				this.m_SqlCn.Open();
			}
			catch(Exception)
			{
				bOK = false;
			}
			return bOK;
		}

        /// <summary>
        /// Errors are dropped, including the one raised when Open was never called and m_SqlCn is
        /// null.
        /// </summary>
        public void Close()
        {
			try
			{
				m_SqlCn.Close();
			}
			catch(Exception)
			{
			}
		}
        /// <summary>
        /// Returns the column as a trimmed string, so '  Hall A  ' comes back as 'Hall A'. A NULL
        /// value, a missing column or a non-string type makes the lookup or cast throw, and an
        /// empty string is returned instead.
        /// </summary>
        private string ReadString(SqlDataReader rd,string sField)
        {
            string sString;
            try
			{
				sString = (string)rd[sField];
				sString = sString.Trim();
			}
			catch(Exception)
			{
				sString = String.Empty;
			}
			return sString;
		}
        /// <summary>
        /// Doubles each single quote so the value can sit inside a quoted SQL literal: it's becomes
        /// it''s. Null is returned as null, which string concatenation turns into nothing, so a
        /// null field is written as ''.
        /// </summary>
        private static string SqlText(string sValue)
        {
            if (sValue == null)
                return sValue;
            return sValue.Replace("'", "''");
        }

       #endregion
	}
}
