/*
 * Drives the Controllers program's main window over ControllersForm's seeded two-site database. It
 * checks the tree and lists, sorting, the searches, custom zones, layout properties, dongle-gated
 * commands, schedule dialogs, and import and export. Handlers run by name through reflection, and
 * Dialogs answers, in order, the modal windows they open; its Messages list records each message
 * box. Tests that send to hardware run a LineControllerStub on a controller's loopback address and
 * read its output. Each test gets a new window and database, which Dispose releases.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Controllers;
using Dali.Data;
using DALI.Tests.Support;
using Xunit;

namespace DALI.Tests.Controllers
{
    public class ControllersTests : IDisposable
    {
        /// <summary>
        /// xUnit makes a new instance for every test, so each test starts from a freshly seeded
        /// database and a newly opened window.
        /// </summary>
        readonly ControllersForm m_Main = new ControllersForm();

        public void Dispose()
        {
            m_Main.Dispose();
        }

        [Fact]
        public void TreeShowsEachSiteWithItsLevelsHighestFirstItsControllersAndTheirGroupsOnce()
        {
            // Sites are shown as "SiteCode" and the site ID.
            Assert.Equal(new[] { "SiteCode 1", "SiteCode 2" }, m_Main.Tree.Nodes.Cast<TreeNode>().Select(n => n.Text));
            // Building levels 22 and 21 appear as "Level 002" and "Level 001", the level less 20
            // in three digits, highest first, with the Custom node last.
            Assert.Equal(new[] { "Level 002", "Level 001", "Custom" }, m_Main.Node("SiteCode 1").Nodes.Cast<TreeNode>().Select(n => n.Text));
            // Controller nodes read "ID:", the controller ID in three digits, then the
            // controller's Address.
            Assert.Equal(new[] { "ID:002-Block 1", "ID:005-Block 1" }, m_Main.Node("SiteCode 1", "Level 002").Nodes.Cast<TreeNode>().Select(n => n.Text));
            // Group 65 (GB01) follows groups 1 and 2. GA01 shows once under controller 1, although
            // controller 2 also has a GA01.
            Assert.Equal(new[] { "GRP:GA01-Entrance", "GRP:GA02-Corridor", "GRP:GB01-Car park" },
                m_Main.Node("SiteCode 1", "Level 001", "ID:001-Block 1").Nodes.Cast<TreeNode>().Select(n => n.Text));
            // Site 2's controller 3 has building level 20, which gives "Level 000".
            Assert.Equal(new[] { "GRP:GA05-Racks" }, m_Main.Node("SiteCode 2", "Level 000", "ID:003-Block 2").Nodes.Cast<TreeNode>().Select(n => n.Text));
        }

        [Fact]
        public void SelectingASiteALevelOrAControllerFillsBothLists()
        {
            // The site's group list has controller 1's three groups and controller 2's one;
            // controller 5 has no groups, and site 2's controller is left out.
            m_Main.Select("SiteCode 1");
            Assert.Equal(new[] { "1", "2", "5" }, ControllersForm.Column(m_Main.Controllers, 1));
            Assert.Equal(new[] { "1", "1", "1", "2" }, ControllersForm.Column(m_Main.Groups, 1));

            m_Main.Select("SiteCode 1", "Level 002");
            Assert.Equal(new[] { "2", "5" }, ControllersForm.Column(m_Main.Controllers, 1));

            // Selecting a controller node lists only that controller, with its seeded fields in
            // column order.
            m_Main.Select("SiteCode 1", "Level 001", "ID:001-Block 1");
            ListViewItem controller = m_Main.Controllers.Items.Cast<ListViewItem>().Single();
            Assert.Equal(new[] { "1", "1", "Main hall", "Ground", "21", "Hall A", "Hall B", "127.0.0.2", "255.0.0.0" },
                controller.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(i => i.Text));
            // Site, controller, level, address, line (B for GBnn), code, description, status.
            ListViewItem carPark = m_Main.Groups.Items.Cast<ListViewItem>().Single(i => i.SubItems[5].Text == "GB01");
            // The status column stays empty until a status is read.
            Assert.Equal(new[] { "1", "1", "21", "Block 1", "Hall B", "GB01", "Car park", "" },
                carPark.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(i => i.Text));
        }

        [Fact]
        public void ColumnClickReordersTheListAndTheOrderIsKeptForTheNextWindow()
        {
            try
            {
                m_Main.Select("SiteCode 1");
                // Sorting by column 2 puts the descriptions in alphabetical order.
                m_Main.Call("lvwGateways_ColumnClick", m_Main.Controllers, new ColumnClickEventArgs(2));        // Description
                Assert.Equal(new[] { "Main hall", "Offices", "Store room" }, ControllersForm.Column(m_Main.Controllers, 2));
                m_Main.Call("lvwGroups_ColumnClick", m_Main.Groups, new ColumnClickEventArgs(6));               // Description
                Assert.Equal(new[] { "Car park", "Corridor", "Entrance", "Office lights" }, ControllersForm.Column(m_Main.Groups, 6));
                m_Main.Call("lvwGateways_ColumnClick", m_Main.Controllers, new ColumnClickEventArgs(3));        // Location
                // Sorting by Location puts the two "First" controllers before the "Ground" one.
                Assert.Equal(new[] { "Offices", "Store room", "Main hall" }, ControllersForm.Column(m_Main.Controllers, 2));

                // A new window over the same database must come up with both sort orders as they
                // were last clicked.
                m_Main.Form.Dispose();
                m_Main.Open();
                m_Main.Select("SiteCode 1");
                Assert.Equal(new[] { "Offices", "Store room", "Main hall" }, ControllersForm.Column(m_Main.Controllers, 2));
                Assert.Equal(new[] { "Car park", "Corridor", "Entrance", "Office lights" }, ControllersForm.Column(m_Main.Groups, 6));
            }
            finally
            {
                // Resets both lists to column 0, so the kept order does not carry into later
                // windows and tests.
                m_Main.Call("lvwGateways_ColumnClick", m_Main.Controllers, new ColumnClickEventArgs(0));
                m_Main.Call("lvwGroups_ColumnClick", m_Main.Groups, new ColumnClickEventArgs(0));
            }
        }

        [Fact]
        public void WithTheDatabaseDownTheOptionsDialogShowsAndTheLoadIsRetried()
        {
            // The old window goes first, so the next Open builds a window against the unreachable
            // server.
            m_Main.Form.Dispose();
            string live = m_Main.Database.ConnectionString;
            // Port 9 on the local host with a 2 s timeout, so the connection fails quickly.
            DaliDatabase.SetConnectionString("Data Source=127.0.0.1,9;Initial Catalog=DALIBuildings;User ID=sa;Password=dali;Connect Timeout=2");
            string shown = null;
            // First answer: OK on the error message box. Second: the connection string dialog,
            // whose shown string is kept before Cancel.
            using (Dialogs dialogs = new Dialogs(Dialogs.Press(DialogResult.OK), f =>
            {
                shown = ((MonitorConnectionString.BuildString)f).ConnectionString;
                // Restoring the working string inside the dialog means the retry after Cancel
                // loads the tree.
                DaliDatabase.SetConnectionString(live);         // the server is back before the retry
                f.DialogResult = DialogResult.Cancel;
            }))
            {
                m_Main.Open();
                // Exactly one message box appeared, and no answers are left over, so both windows
                // came up.
                Assert.Equal(new[] { "ERROR: Failed to connect to database." }, dialogs.Messages);
                Assert.Equal(0, dialogs.Left);
            }
            Assert.Contains("127.0.0.1,9", shown);
            // Both sites loaded after the retry.
            Assert.Equal(2, m_Main.Tree.Nodes.Count);
        }

        [Fact]
        public void SearchGroupsShowsTheFirstGroupFoundSelectedAmongItsControllersGroups()
        {
            m_Main.ShowGroups();
            // Index 4 of the dialog's combo boxes takes the group description.
            using (Dialogs dialogs = new Dialogs(Dialogs.Ok<dlgSearchGroups>(d => d.Get<ComboBox[]>("m_Combos")[4].Text = "Corridor")))
                m_Main.Click("mnuEditSearchGroups_Click");
            // Only the found group's controller is listed, and all three of its groups, with
            // Corridor selected.
            Assert.Equal(new[] { "Main hall" }, ControllersForm.Column(m_Main.Controllers, 2));
            Assert.Equal("Corridor", m_Main.Groups.SelectedItems.Cast<ListViewItem>().Single().SubItems[6].Text);
            Assert.Equal(3, m_Main.Groups.Items.Count);
        }

        [Fact]
        public void SearchLineControllersFindsTheControllersOfALineAndTheirGroups()
        {
            using (Dialogs dialogs = new Dialogs(Dialogs.Ok<dlgSearchControllers>(d =>
            {
                ComboBox[] choices = d.Get<ComboBox[]>("m_Combos");
                // Combo 0 picks site 1. Combo 4's line choices then come only from that site's
                // controllers: Office B is offered, and site 2's Depot A is not.
                choices[0].SelectedItem = "1";
                Assert.Contains("Office B", choices[4].Items.Cast<string>());
                Assert.DoesNotContain("Depot A", choices[4].Items.Cast<string>());
                choices[4].Text = "Office B";
            })))
                m_Main.Click("lineControllerToolMenuItem_Click");
            // Only the controller on line Office B is found, with its one group.
            Assert.Equal(new[] { "Offices" }, ControllersForm.Column(m_Main.Controllers, 2));
            Assert.Equal(new[] { "Office lights" }, ControllersForm.Column(m_Main.Groups, 6));
        }

        [Fact]
        public void SearchBoxNarrowsTheGroupNamesAndPickingOneSelectsItsRow()
        {
            m_Main.ShowGroups();
            m_Main.Select("SiteCode 1");
            ToolStripComboBox search = m_Main.Get<ToolStripComboBox>("cboGroupSearch");
            // The search box's click handler runs before typing, as it would when the user opens
            // the box.
            m_Main.Call("cboGroupSearch_Click", search, EventArgs.Empty);
            search.Text = "OR";
            // Upper-case "OR" matches the "or" in Corridor, so matching ignores case. No other
            // group of site 1 contains those letters.
            Assert.Equal(new[] { "Corridor" }, search.Items.Cast<string>());
            // The drop-down is closed and an item picked before DropDownClosed runs, which selects
            // the matching row.
            search.DroppedDown = false;
            search.SelectedIndex = 0;
            m_Main.Call("cboGroupSearch_DropDownClosed", search, EventArgs.Empty);
            Assert.Equal("Corridor", m_Main.Groups.SelectedItems.Cast<ListViewItem>().Single().SubItems[6].Text);
        }

        [Fact]
        public void CustomZoneIsCreatedFromCheckedControllersShownUnderItsSiteAndDeleted()
        {
            m_Main.Select("SiteCode 1");
            // The selected Main hall row makes EditCustom offer that controller already checked.
            m_Main.Row(m_Main.Controllers, 2, "Main hall");
            using (new Dialogs(Dialogs.Ok<EditCustom>(d =>
            {
                // The trailing space is trimmed from the stored name.
                d.Get<TextBox>("txtName").Text = "West wing ";
                ListView offered = d.Get<ListView>("lvwControllers");
                Assert.Equal(new[] { true, false, false }, offered.Items.Cast<ListViewItem>().Select(i => i.Checked));
                offered.Items[1].Checked = true;
            })))
                m_Main.Click("mnuControllerCreateCustom_Click");
            CustomZone zone = new DALIBuildings(m_Main.Database.ConnectionString).CustomZone.Single();
            // The zone stores its controllers as site:controller pairs joined by ";", here 1:1 and
            // 1:2.
            Assert.Equal(new object[] { "West wing", "1:1;1:2", 1 }, new object[] { zone.Name, zone.List, zone.SiteID });

            m_Main.Select("SiteCode 1", "Custom", "West wing");
            Assert.Equal(new[] { "Main hall", "Offices" }, ControllersForm.Column(m_Main.Controllers, 2));
            // The zone's groups are listed controller by controller: controller 1's three groups,
            // then controller 2's one.
            Assert.Equal(new[] { "Entrance", "Corridor", "Car park", "Office lights" }, ControllersForm.Column(m_Main.Groups, 6));

            using (Dialogs dialogs = new Dialogs(Dialogs.Press(DialogResult.Yes)))
            {
                m_Main.Click("mnuCustomZoneDelete_Click");
                // The confirmation is answered Yes, and its text names the zone.
                Assert.Equal(new[] { "Custom Zone: Do you really want to delete Custom Zone West wing ?" }, dialogs.Messages);
            }
            Assert.Empty(new DALIBuildings(m_Main.Database.ConnectionString).CustomZone);
            // The row is gone from the database, and the Custom node has no children.
            Assert.Empty(m_Main.Node("SiteCode 1", "Custom").Nodes);
        }

        /// <summary>Runs a Properties handler: checks the layout it shows, then saves another.</summary>
        void Properties(string handler, string shown, string saved)
        {
            // Reads the dialog's Graphics value before replacing it, so the layout shown and the
            // layout saved are both checked.
            string got = null;
            using (new Dialogs(Dialogs.Ok<dlgControllerProp>(d => { got = d.Graphics; d.Graphics = saved; })))
                m_Main.Click(handler);
            Assert.Equal(shown, got);
        }

        /// <summary>Custom zone "Hall" (controller 1 of site 1) stored, then the window opened again to show it.</summary>
        void AddZoneHallAndReopen()
        {
            // The zone is written straight to the database, then the window reopens so the tree
            // loads its node.
            DALISQLHelper.DALISQL sql = new DALISQLHelper.DALISQL();
            sql.Open(m_Main.Database.ConnectionString);
            sql.InsertCustom(new DALISQLHelper.DALICustom { Name = "Hall", Description = string.Empty, List = "1:1", SiteID = 1 });
            sql.Close();
            m_Main.Form.Dispose();
            m_Main.Open();
        }

        [Fact]
        public void PropertiesKeepTheLayoutOfEachSiteLevelControllerGroupAndZone()
        {
            // Adds custom zone Hall, so the zone node is among those checked.
            AddZoneHallAndReopen();

            // One node of each kind: site, level, controller, group and custom zone.
            foreach (string[] node in new[] { new[] { "SiteCode 1" }, new[] { "SiteCode 1", "Level 002" }, new[] { "SiteCode 1", "Level 001", "ID:001-Block 1" },
                new[] { "SiteCode 1", "Level 001", "ID:001-Block 1", "GRP:GA02-Corridor" }, new[] { "SiteCode 1", "Custom", "Hall" } })
            {
                // Each node gets a layout named after its own path, so a mix-up between nodes
                // would show.
                string layout = string.Join("/", node) + ".pdf";
                m_Main.RightClick(node);
                // No layout is stored at first, so the dialog shows an empty string and the
                // path-named layout is saved.
                Properties("cmenuTreeProperties_Click", string.Empty, layout);
                m_Main.RightClick(node);
                // Opening the dialog again must show the layout just saved.
                Properties("cmenuTreeProperties_Click", layout, layout);
            }
            DALIScheduler.LinqSupport linq = new DALIScheduler.LinqSupport();
            // The "Level 002" node's layout is stored under building level 22, 20 more than the
            // shown number.
            Assert.Equal("SiteCode 1/Level 002.pdf", linq.GetGraphicsLevel(1, 22, true));
            Assert.Equal("SiteCode 1/Level 001/ID:001-Block 1/GRP:GA02-Corridor.pdf", linq.GetGraphicsGroups(1, 1, 2, true));

            // The list's own Properties: a group, and the second controller of a level whose group list is shorter.
            m_Main.ShowGroups();
            // The group row shows the layout saved on the same group's tree node.
            m_Main.Select("SiteCode 1", "Level 001");
            m_Main.Row(m_Main.Groups, 6, "Corridor");
            Properties("mnuGroupsProperties_Click", "SiteCode 1/Level 001/ID:001-Block 1/GRP:GA02-Corridor.pdf", "corridor.png");
            Assert.Equal("corridor.png", linq.GetGraphicsGroups(1, 1, 2, true));
            m_Main.Select("SiteCode 1", "Level 002");
            m_Main.Row(m_Main.Controllers, 2, "Store room");
            // Controller 5 has no stored layout, so its dialog starts empty.
            Properties("mnuControllerProperties_Click", string.Empty, "http://127.0.0.6/");
            Assert.Equal("http://127.0.0.6/", linq.GetGraphicsController(1, 5, true));
        }

        /// <summary>
        /// The Corridor group has no layout of its own, so its graphic command must start the
        /// site's layout.
        /// </summary>
        [Fact]
        public void LayoutOfAGroupWithoutOneOpensItsSitesLayout()
        {
            // A unique temporary path serves as a marker file that only the started layout
            // creates.
            string started = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "dali-layout-" + Guid.NewGuid().ToString("N"));
            string layout = started + ".sh";
            // The layout is a shell script that touches the marker. chmod makes it executable so
            // the script can run.
            System.IO.File.WriteAllText(layout, "#!/bin/sh\ntouch '" + started + "'\n");
            System.Diagnostics.Process.Start("chmod", "+x '" + layout + "'").WaitForExit();
            // Only site 1 gets a layout.
            new DALIScheduler.LinqSupport().SetGraphicsSite(1, layout);

            m_Main.ShowGroups();
            m_Main.Select("SiteCode 1", "Level 001", "ID:001-Block 1");
            m_Main.Row(m_Main.Groups, 6, "Corridor");
            m_Main.Click("cmenuGroupsGraphic_Click");
            // The marker file appears within 5 s only if the site's layout was started.
            Assert.True(BMDALIManager.ManagerForm.WaitFor(() => System.IO.File.Exists(started), 5000));
            System.IO.File.Delete(started);
            System.IO.File.Delete(layout);
        }

        /// <summary>
        /// The message box text that each refused command shows.
        /// </summary>
        const string Refused = "Access warning: Unable to connect. This function is enabled by the appropriate Lorsalix Dongle";

        [Fact]
        public void WithoutADongleGroupAndControllerCommandsAndTheControllersListsAreRefused()
        {
            using (LineControllerStub stub = new LineControllerStub("127.0.0.2", 1, 2))
            {
                m_Main.ShowGroups();
                m_Main.Select("SiteCode 1", "Level 001", "ID:001-Block 1");
                m_Main.Row(m_Main.Groups, 6, "Corridor");
                m_Main.Row(m_Main.Controllers, 2, "Main hall");
                // Each group command first asks to confirm; Yes is pressed, then the refusal is
                // answered with OK.
                foreach (string handler in new[] { "mnuGroupOn_Click", "mnuGroupOff_Click", "maximumToolStripMenuItem_Click", "minimumToolStripMenuItem_Click" })
                    using (Dialogs dialogs = new Dialogs(Dialogs.Press(DialogResult.Yes), Dialogs.Press(DialogResult.OK)))
                    {
                        m_Main.Click(handler);
                        // Off commands name Off in the question; On, Maximum and Minimum name On.
                        // The caption is spelled as the program spells it.
                        Assert.Equal(new[] { "Warring: Do you want to switch controller: 1 Group: GA02 " + (handler.Contains("Off") ? "Off" : "On"), Refused }, dialogs.Messages);
                    }
                // Controller commands and the timer, sequence and holiday lists are refused at
                // once, without a question.
                foreach (string handler in new[] { "advancedToolStripMenuItem_Click", "mnuControlMaximum_Click", "mnuControlMinimum_Click", "mnuControlOff_Click",
                    "mnuControllersTimers_Click", "mnuControllerSeq_Click", "mnuControllerHolidays_Click" })
                    using (Dialogs dialogs = new Dialogs(Dialogs.Press(DialogResult.OK)))
                    {
                        m_Main.Click(handler);
                        Assert.Equal(new[] { Refused }, dialogs.Messages);
                    }
                // Gives any datagram time to arrive, then checks that the stub received none.
                System.Threading.Thread.Sleep(300);
                Assert.DoesNotContain("UDP from", stub.Output);
            }
        }

        [Fact]
        public void BehindTheDongleCheckAGroupCommandSwitchesTheGroupAndGetStatusReadsIt()
        {
            using (LineControllerStub stub = new LineControllerStub("127.0.0.2", 1, 2))
            {
                m_Main.ShowGroups();
                m_Main.Select("SiteCode 1", "Level 001", "ID:001-Block 1");
                // dlgControl is built directly with controller 1 and group 65, which is GB01.
                dlgControl control = new dlgControl { nController = 1, nGroup = 65 };       // GB01
                control.Get<RadioButton>("rbLevel").Checked = true;
                control.Get<NumericUpDown>("nudLevel").Value = 128;
                using (new Dialogs(f => f.Get<Button>("cmdOK").PerformClick()))
                    Assert.Equal(DialogResult.OK, control.ShowDialog());
                // A level of 128 for group 65 on controller 1 gives this command string.
                Assert.Equal("$001015007065818000*", control.sCommand);
                // Sends to the broadcast address; the stub reports the switch it applied.
                m_Main.Call("Send", control.sCommand, "255.255.255.255");
                Assert.True(stub.WaitFor("group 65 on"));

                m_Main.Row(m_Main.Groups, 6, "Entrance");
                m_Main.Click("mnuGroupContextStatus_Click");
                // Only GB01, the third row, reads On after the command; Entrance and Corridor stay
                // Off.
                Assert.Equal(new[] { "Enabled Off Timer=0", "Enabled Off Timer=0", "Enabled On Timer=0" }, ControllersForm.Column(m_Main.Groups, 7));
            }
        }

        [Fact]
        public void BehindTheDongleCheckOffRunsTheSequenceOfTheGroupsControllingSwitch()
        {
            string file = System.IO.Path.Combine(Dali.Common.DaliHelper.GetAccessDbFolder(), "127.0.0.2A.XML");
            System.IO.Directory.CreateDirectory(Dali.Common.DaliHelper.GetAccessDbFolder());
            // The written line holds a switch and a sensor.
            new RenleLio.ECGs().PageHomeSave(LineFiles.LineWithSwitchAndSensor(), file);
            try
            {
                using (LineControllerStub stub = new LineControllerStub("127.0.0.2", 1, 2, "--enhanced", "switch"))
                {
                    // What ControlCurrentGroup does after the check for Off of GA04 on controller 1.
                    WizardXML.ECDSupport ecd = m_Main.Get<WizardXML.ECDSupport>("_ECDXMLSupport");
                    // On controller 1's line, group 4 is controlled by switch 5.
                    Assert.Equal(5, ecd.FindControllingSwitch(new DALIScheduler.LinqSupport().GetControllerIP(1, 1), 0, 4));
                    // Runs the sequence worker directly and waits up to 10 s for it to finish.
                    System.ComponentModel.BackgroundWorker worker = m_Main.Get<System.ComponentModel.BackgroundWorker>("bgwECDSeq");
                    worker.RunWorkerAsync();
                    Assert.True(BMDALIManager.ManagerForm.WaitFor(() => !worker.IsBusy, 10000));
                    Assert.Contains("A3A30505", stub.Output);      // data 5: the first user sequence
                    Assert.Contains("A3C52A", stub.Output);        // 0x2A: run it
                }
            }
            finally
            {
                System.IO.File.Delete(file);
            }
        }

        /// <summary>
        /// Each dialog is primed with the controller list and site 1, controller 1, then its rows
        /// are compared with the seeded Timer, Sequence and Holiday.
        /// </summary>
        [Fact]
        public void TimersSequencesHolidaysAndSchedulesDialogsShowTheDatabasesRows()
        {
            m_Main.Select("SiteCode 1", "Level 001");
            m_Main.Row(m_Main.Controllers, 2, "Main hall");
            // What ControllerTimer, ControllerSequence and ControllerHistory do after the check.
            dlgTimers timers = new dlgTimers();
            timers.Prime(m_Main.Controllers, 1, 1);
            // The timer's columns follow the seeded fields in order, with the start date in the
            // current culture's short format.
            Assert.Equal(new[] { "1", "TM01", "Night", "True", "False", new DateTime(2024, 5, 6).ToShortDateString(), "0", "2", "127", "1", "1320", "360", "0" },
                timers.lvwList.Items[0].SubItems.Cast<ListViewItem.ListViewSubItem>().Select(i => i.Text));
            Assert.Contains("Main hall", timers.Text);
            dlgSequences sequences = new dlgSequences();
            sequences.Prime(m_Main.Controllers, 1, 1);
            Assert.Equal("GA01:80", sequences.lvwList.Items.Cast<ListViewItem>().Single().SubItems[4].Text);
            dlgHolidayList holidays = new dlgHolidayList();
            holidays.Prime(m_Main.Controllers, 1, 1);
            // Duration 3 from December 25 covers December 25 to 27.
            Assert.Equal("December 25 To December 27", holidays.lvwList.Items.Cast<ListViewItem>().Single().SubItems[4].Text);

            DALISQLHelper.DALISQL sql = new DALISQLHelper.DALISQL();
            sql.Open(m_Main.Database.ConnectionString);
            // A schedule is inserted through the SQL helper so the schedule manager has a row to
            // show.
            sql.InsertSchedule(new DALISQLHelper.DALISchedule { SchName = "Weekend", SchList = "1:1", Code = "TM01", Data = string.Empty, StartDate = DateTime.Today, TriggerTime = new DateTime(2024, 5, 10, 18, 0, 0), SchType = 2 });
            sql.Close();
            string[] shown = null;
            using (new Dialogs(f => { shown = ((dlgScheduleMgr)f).lvwList.Items[0].SubItems.Cast<ListViewItem.ListViewSubItem>().Select(i => i.Text).ToArray(); f.Close(); }))
                m_Main.Click("mnuSchedules_Click");
            // Column 0 is skipped; the next four are the name, the empty data, type 2 and the
            // controller list.
            Assert.Equal(new[] { "Weekend", "", "2", "1:1" }, shown.Skip(1).Take(4));
            // Column 6 reads Pending for the new schedule.
            Assert.Equal("Pending", shown[6]);
        }

        /// <summary>
        /// A file named like controller 9's database, but not an Access database, sits in the data
        /// folder; the finally block removes it.
        /// </summary>
        [Fact]
        public void DataFolderImportAndReimportRunUpToTheAccessDatabaseAndSayWhatTheyImported()
        {
            string folder = Dali.Common.DaliHelper.GetAccessDbFolder();
            string mdb = System.IO.Path.Combine(folder, "ctrl9.mdb");
            System.IO.Directory.CreateDirectory(folder);
            System.IO.File.WriteAllText(mdb, "no Access database");
            try
            {
                using (new Dialogs(Dialogs.Ok<dlgImport>(d => Assert.Equal(folder, d.Path))))
                    m_Main.Click("mnuFileDataFolder_Click");
                // The sync runs in the background; the status line is empty, then "Syncing...",
                // then its result.
                Assert.True(BMDALIManager.ManagerForm.WaitFor(() => m_Main.Status.Length > 0 && m_Main.Status != "Syncing...", 10000));
                // The tree still holds both sites after the sync.
                Assert.Equal("Sync finished. No database synced.", m_Main.Status);
                Assert.Equal(2, m_Main.Tree.Nodes.Count);

                // A changed path gives a warning to import, instead of a sync.
                using (Dialogs dialogs = new Dialogs(Dialogs.Ok<dlgImport>(d => d.Path = folder + "2"), Dialogs.Press(DialogResult.OK)))
                {
                    m_Main.Click("mnuFileDataFolder_Click");
                    Assert.Equal(new[] { "Warning: Path has been changed. Please do an 'Import'." }, dialogs.Messages);
                }

                // Import and Export of a controller of the tree, of a custom zone, and of a
                // controller with no database stored: each ends, and the window comes back.
                DALIBuildings db = new DALIBuildings(m_Main.Database.ConnectionString);
                // Controller 5 loses its database name, so one case covers a controller with none
                // stored.
                db.ControllerInfo.Single(c => c.ControllerId == 5).Controllerdb = null;
                db.SubmitChanges();
                AddZoneHallAndReopen();
                // Each of the three nodes is imported and then exported.
                foreach (string[] node in new[] { new[] { "SiteCode 1", "Level 001", "ID:001-Block 1" }, new[] { "SiteCode 1", "Custom", "Hall" }, new[] { "SiteCode 1", "Level 002", "ID:005-Block 1" } })
                foreach (string handler in new[] { "importToolStripMenuItem_Click", "exportToolStripMenuItem_Click" })
                {
                    m_Main.RightClick(node);
                    using (new Dialogs(Dialogs.Press(DialogResult.OK)))
                        m_Main.Click(handler);
                    string word = handler.StartsWith("import") ? "Import" : "Export";
                    // The node and the last status go into the failure message.
                    Assert.True(BMDALIManager.ManagerForm.WaitFor(() => m_Main.Status.StartsWith(word + " finished"), 10000), string.Join("/", node) + ": " + m_Main.Status);
                    Assert.Equal(word + " finished. No database " + word.ToLower() + "ed.", m_Main.Status);
                    // The tree and the window's control box are usable again after each run.
                    Assert.True(m_Main.Tree.Enabled && m_Main.Form.ControlBox);
                }
            }
            finally
            {
                System.IO.File.Delete(mdb);
            }
        }

        [Fact]
        public void ConfigureSaysWhenItsProgramIsNotThere()
        {
            m_Main.Select("SiteCode 1");
            m_Main.Row(m_Main.Controllers, 2, "Offices");
            using (Dialogs dialogs = new Dialogs(Dialogs.Press(DialogResult.OK)))
            {
                m_Main.Click("cmenuControllerConfigure_Click");
                Assert.Single(dialogs.Messages);
                // The message names the missing BM2697.exe by a full path ending in a backslash
                // and the file name.
                Assert.Matches(@"^Start Application: Unable to open '.*\\BM2697\.exe'\.$", dialogs.Messages[0]);
            }
        }
    }
}
