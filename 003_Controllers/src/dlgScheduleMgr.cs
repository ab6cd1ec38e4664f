/*
 * Lists the rows of the schedule table through DALISQL; the list is filled again on load and
 * whenever the pending-only box changes. Delete removes the selected rows by the ID in their first
 * column and then lists again.
 */
using System;
using System.Data.SqlClient;
using System.Windows.Forms;
using Dali.Common;
using DALISQLHelper;

namespace Controllers
{
    /// <summary>
    /// The schedules that the scheduler service runs (DALISQL's Schedule table): all of them or
    /// the pending ones (not done yet or failed); Delete removes the selected ones.
    /// </summary>
    public class dlgScheduleMgr : dlgList
    {
        /// <summary>
        /// State names indexed by the row's Done value: 0 is Pending, 1 is Done, 2 is Error.
        /// </summary>
        private static readonly string[] DoneText = { "Pending", "Done", "Error" };
        private CheckBox chkPending = new CheckBox { Text = "Pending only" };

        public dlgScheduleMgr() : base("Schedule manager", "ID", "Name", "Description", "Type", "List", "Trigger time", "State")
        {
            AddButton("Delete", delegate { DeleteSelected(); });
            pnlButtons.Controls.Add(chkPending);
            chkPending.CheckedChanged += delegate { FillList(); };
            Load += delegate { FillList(); };
        }

        private void FillList()
        {
            DALISQL sql = new DALISQL();
            lvwList.Items.Clear();
            sql.Open(DaliHelper.GetConnectionString());
            // The checkbox picks between all schedules and the pending ones only; a null reader
            // leaves the list empty.
            SqlDataReader reader = sql.GetSQLSchedule(chkPending.Checked);
            while (reader != null && reader.Read())
            {
                DALISchedule s = sql.ExtractSchedule(reader);
                // An out-of-range state appears as its number: Done 1 shows "Done", Done 5 shows
                // "5".
                AddItem(s.SchID, s.SchName, s.SchDescription, s.SchType, s.SchList, s.TriggerTime, s.Done >= 0 && s.Done < DoneText.Length ? DoneText[s.Done] : s.Done.ToString());
            }
            if (reader != null)
                reader.Close();
            sql.Close();
        }

        private void DeleteSelected()
        {
            DALISQL sql = new DALISQL();
            sql.Open(DaliHelper.GetConnectionString());
            foreach (ListViewItem item in lvwList.SelectedItems)
                sql.DeleteSchedules(int.Parse(item.Text));
            sql.Close();
            FillList();
        }
    }
}
