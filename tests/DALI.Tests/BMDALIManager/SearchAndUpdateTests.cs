/*
 * Runs frmMain on screen against LineControllerStub processes on loopback addresses, and drives
 * its Search menus and edit panel through menu clicks and reflection. Replies arrive while the
 * form pumps messages, so each check first waits until enough rows are listed. Before searching
 * again, a test waits for the form's poll thread to end, so the next search starts a new listener.
 * The update test edits a listed controller, waits for the stub to report the configuration
 * written, then searches again to see the new values read back.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using BMDALI_Manager;
using DALI.Tests.Support;
using Xunit;

namespace DALI.Tests.BMDALIManager
{
    /// <summary>frmMain as Main shows it, against the line controller stand-in on UDP 1235.</summary>
    public class SearchAndUpdateTests
    {
        /// <summary>
        /// Each test shows its own form, which its using block disposes.
        /// </summary>
        static frmMain Start()
        {
            frmMain form = new frmMain();
            form.Show();
            return form;
        }

        static void WaitForRows(frmMain form, int count)
        {
            // Waits for at least count rows, not exactly that many; tests that need exactly one
            // row check again later.
            Assert.True(ManagerForm.WaitFor(() => form.List().Items.Count >= count, 5000), "no reply listed");
        }

        static string[] Cells(ListViewItem item, params int[] columns)
        {
            return Array.ConvertAll(columns, c => item.SubItems[c].Text);
        }

        /// <summary>The listener closes 4 s after the last datagram; the next search binds afresh.</summary>
        static void WaitForListenerEnd(frmMain form)
        {
            // The thread is read once, before waiting. The wait result is not checked, so the next
            // step runs after at most 6 s either way.
            Thread poll = form.Get<Thread>("m_PollThread");
            ManagerForm.WaitFor(() => !poll.IsAlive, 6000);
        }

        /// <summary>Search → Controllers on level…, typing the level into dlgLevel as the list shows it.</summary>
        static void SearchOnLevel(frmMain form, int level)
        {
            // PerformClick blocks in the modal dlgLevel; the Dialogs timer sets nudLevel and
            // presses its OK button meanwhile.
            using (new Controllers.Dialogs(Controllers.Dialogs.Ok<dlgLevel>(dlg => ((NumericUpDown)dlg.Controls["nudLevel"]).Value = level)))
                form.Get<MenuItem>("mnuSearchLevel").PerformClick();
        }

        [Fact]
        public void SearchListsTheControllersAndTheLevelSearchThoseOnThatLevel()
        {
            // Two controllers: ID 1 at .2 with default arguments, and ID 7 at .3 started with
            // alarms and level 3, which its row shows in column 11.
            using (new LineControllerStub("127.0.0.2", 1))
            using (new LineControllerStub("127.0.0.3", 7, 4, "--alarms", "2", "--level", "3"))
            using (frmMain form = Start())
            {
                form.Get<MenuItem>("mnuSearchAll").PerformClick();
                WaitForRows(form, 2);
                ListViewItem[] rows = new ListViewItem[2];
                form.List().Items.CopyTo(rows, 0);
                // Replies can arrive in either order, so the rows are sorted by their address text
                // to fix which row is which.
                Array.Sort(rows, (a, b) => string.CompareOrdinal(a.SubItems[4].Text, b.SubItems[4].Text));
                Assert.Equal(new[] { "127.000.000.002", "1", "DCBM stand-in", "Run", "0" }, Cells(rows[0], 4, 8, 9, 2, 11));
                Assert.Equal(new[] { "127.000.000.003", "7", "3" }, Cells(rows[1], 4, 8, 11));

                // Level 3 must find only controller 7, and level 0 only controller 1, whose row
                // shows level 0.
                foreach (int[] levelAndId in new[] { new[] { 3, 7 }, new[] { 0, 1 } })
                {
                    WaitForListenerEnd(form);
                    SearchOnLevel(form, levelAndId[0]);
                    WaitForRows(form, 1);
                    // Gives a second, wrong reply up to a second to arrive, so Assert.Single fails
                    // if one does.
                    ManagerForm.WaitFor(() => form.List().Items.Count > 1, 1000);
                    Assert.Single(form.List().Items);
                    Assert.Equal(levelAndId[1].ToString(), form.List().Items[0].SubItems[8].Text);
                }
            }
        }

        [Fact]
        public void UpdateWritesTheEditedSettingsThatTheNextSearchShows()
        {
            using (LineControllerStub controller = new LineControllerStub("127.0.0.2", 5))
            using (frmMain form = Start())
            {
                form.Get<MenuItem>("mnuSearchAll").PerformClick();
                WaitForRows(form, 1);

                // The Edit button opens the panel; its buttons act only while it shows.
                form.Call("toolBar_ButtonClick", form.Get<ToolBar>("toolBar"), new ToolBarButtonClickEventArgs(form.Get<ToolBarButton>("tbbMaintenance")));
                // Selecting and focusing the row, then raising the list's click, fills the panel
                // from that row, as the asserted panel ID 5 shows.
                ListView list = form.List();
                list.Items[0].Selected = true;
                list.Items[0].Focused = true;
                form.Call("lvModules_Click", list, EventArgs.Empty);
                Assert.Equal("5", form.Get<TextBox>("txtPanelID").Text);

                // Each field gets a new value so the next search shows whether it was written.
                form.Get<TextBox>("txtPanelID").Text = "6";
                form.Get<TextBox>("txtDescription").Text = "Hall North";
                form.Get<TextBox>("txtLocation").Text = "Floor 2";
                form.Get<NumericUpDown>("nudLevel").Value = 40;
                form.Get<ComboBox>("cboTrace").SelectedIndex = 1;
                form.Get<RadioButton>("optStop").Checked = true;
                form.Get<NumericUpDown>("numDelay").Value = 60;
                form.Get<TextBox>("txtGateway4").Text = "9";
                form.Get<Button>("cmdUpdate").PerformClick();
                // The stub's output becomes the failure message when the write is not reported.
                Assert.True(controller.WaitFor("configuration written"), controller.Output);

                WaitForListenerEnd(form);

                form.Get<MenuItem>("mnuSearchAll").PerformClick();
                WaitForRows(form, 1);

                Assert.Equal(new[] { "6", "Hall North", "Floor 2", "40", "ON", "Stop", "3C", "000.000.000.009" },
                    Cells(form.List().Items[0], 8, 9, 10, 11, 14, 2, 18, 16));
            }
        }

        [Fact]
        public void TargetAddressSearchAsksEachAddressOfTheRange()
        {
            using (new LineControllerStub("127.0.0.3", 9))
            using (frmMain form = Start())
            {
                // The range dialog is filled through its properties and closed by setting
                // DialogResult, without its OK button.
                using (new Controllers.Dialogs(f =>
                {
                    dlgSearchRange dlg = (dlgSearchRange)f;
                    dlg.Base = "127.0.0";
                    dlg.Start = 2;
                    dlg.End = 3;
                    dlg.DialogResult = DialogResult.OK;
                }))
                    form.Get<MenuItem>("mnuSearchAddress").PerformClick();
                WaitForRows(form, 1);

                // Only the .3 controller runs, so .2 gets no reply and the single row is
                // controller 9.
                Assert.Equal(new[] { "127.000.000.003", "9" }, Cells(form.List().Items[0], 4, 8));
            }
        }
    }
}
