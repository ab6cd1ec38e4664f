/*
 * Each list is filled by two overloads. One queries LinqSupport with the key filters and the saved
 * order. The other clears the ListView and adds one row per record between BeginUpdate and
 * EndUpdate. A custom zone queries controllers and groups for each pair parsed from its list, then
 * fills both lists. Select and GetControllersGroups match rows by cell text, so they depend on the
 * cell positions and formatting used here.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using Dali.Data;

namespace Controllers
{
    /// <summary>
    /// Fills the controller list (SiteID, ControllerID, Description, Location, Level, LineA,
    /// LineB, IPAddress, SubnetMask) and the group list (SiteID, ControllerID, Level, Address,
    /// Line, Code, Description, Status) from the database, in the orders last chosen by a column
    /// click (Settings.ControllerCurrentFilter, GroupCurrentFilter). Keys passed as -1 (a
    /// controller as 0 or less) are not filtered on.
    /// </summary>
    class ManageListViews
    {
        /// <summary>
        /// Header names in cell order; SelectGroupCode and SelectGroupname use indices 5 (Code) and
        /// 6 (Description) from this order.
        /// </summary>
        private static readonly string[] GroupColumns = { "SiteID", "ControllerID", "Level", "Address", "Line", "Code", "Description", "Status" };

        private LinqSupport m_Linq = new LinqSupport();

        public void FillControllerView(ListView lvwGateways, int SiteID, int nLevel, int nController)
        {
            // A new Settings reads the saved order at each call, so an order stored after a column
            // click applies on the next fill.
            FillControllerView(lvwGateways, m_Linq.GetControllersResult(SiteID, nLevel, string.Empty, nController, string.Empty, new Properties.Settings().ControllerCurrentFilter));
        }

        public void FillControllerView(ListView lvwGateways, List<ControllerInfo> Controllers)
        {
            // Repainting is suspended while the list is cleared and refilled; rows keep the order
            // of the given list.
            lvwGateways.BeginUpdate();
            lvwGateways.Items.Clear();
            foreach (ControllerInfo c in Controllers)
                AddController(lvwGateways, c);
            lvwGateways.EndUpdate();
        }

        /// <summary>
        /// A custom zone: its controllers (the zone's List, "site:controller" entries separated by
        /// ';') and all their groups.
        /// </summary>
        public void FillControllerView(ListView lvwGateways, ListView lvwGroups, int nZoneID)
        {
            // One Settings read serves every key of the zone.
            Properties.Settings profile = new Properties.Settings();
            List<ControllerInfo> controllers = new List<ControllerInfo>();
            List<GroupLevels> groups = new List<GroupLevels>();
            // Example: a List of "1:4;2:7" queries site 1 controller 4, then site 2 controller 7,
            // with level -1 (unfiltered). Results are appended per key, so rows are grouped by
            // zone entry, each in its query's saved order.
            foreach (int[] key in ParseZoneList(m_Linq.GetCustomZone(nZoneID).List))
            {
                controllers.AddRange(m_Linq.GetControllersResult(key[0], -1, string.Empty, key[1], string.Empty, profile.ControllerCurrentFilter));
                groups.AddRange(m_Linq.GetGroupsResult(key[0], -1, string.Empty, key[1], string.Empty, profile.GroupCurrentFilter));
            }
            FillControllerView(lvwGateways, controllers);
            FillGroupView(lvwGroups, groups);
        }

        /// <summary>The (site, controller) pairs of a custom zone's list; malformed entries are skipped.</summary>
        public static List<int[]> ParseZoneList(string sList)
        {
            List<int[]> keys = new List<int[]>();
            // A null list counts as empty; Split then yields one empty entry, which fails the
            // two-part test, so the zone gives no rows.
            foreach (string sEntry in (sList ?? string.Empty).Split(';'))
            {
                string[] parts = sEntry.Split(':');
                int nSite, nController;
                // Example: "3:12" gives {3, 12}, while "3", "3:x" and "1:2:3" are skipped.
                // Duplicates are kept, so a pair listed twice is shown twice.
                if (parts.Length == 2 && int.TryParse(parts[0], out nSite) && int.TryParse(parts[1], out nController))
                    keys.Add(new[] { nSite, nController });
            }
            return keys;
        }

        public void FillGroupView(ListView lvwGroups, int SiteID, int nLevel, int nController)
        {
            FillGroupView(lvwGroups, m_Linq.GetGroupsResult(SiteID, nLevel, string.Empty, nController, string.Empty, new Properties.Settings().GroupCurrentFilter));
        }

        public void FillGroupView(ListView lvwGroups, List<GroupLevels> Groups)
        {
            lvwGroups.BeginUpdate();
            // Headers are built only when the count differs, so later fills keep them and any
            // widths the user changed.
            if (lvwGroups.Columns.Count != GroupColumns.Length)
            {
                lvwGroups.Columns.Clear();
                foreach (string sColumn in GroupColumns)
                    lvwGroups.Columns.Add(sColumn, sColumn == "Description" || sColumn == "Status" ? 160 : 80);
            }
            lvwGroups.Items.Clear();
            foreach (GroupLevels g in Groups)
            {
                // A null code becomes empty; the code is trimmed before the GB test and shown
                // trimmed.
                string sCode = (g.Code ?? string.Empty).Trim();
                ListViewItem item = lvwGroups.Items.Add(g.SiteID.ToString());
                item.SubItems.Add(g.ControllerID.ToString());
                item.SubItems.Add(g.BuildingLevel.ToString());
                item.SubItems.Add(Text(g.Address));
                // GBnn groups are on line B, the others on line A.
                item.SubItems.Add(Text(sCode.StartsWith("GB") ? g.LineB : g.LineA));
                item.SubItems.Add(sCode);
                item.SubItems.Add(Text(g.Description));
                // The Status cell is added empty so every row has all eight cells.
                item.SubItems.Add(string.Empty);
            }
            lvwGroups.EndUpdate();
        }

        /// <summary>
        /// Cells follow the controller list's nine columns in order; EditCustom.Prime copies cells
        /// 0 to 2 from these rows.
        /// </summary>
        private static void AddController(ListView lvwGateways, ControllerInfo c)
        {
            ListViewItem item = lvwGateways.Items.Add(c.SiteId.ToString());
            item.SubItems.Add(c.ControllerId.ToString());
            item.SubItems.Add(Text(c.Description));
            item.SubItems.Add(Text(c.Location));
            item.SubItems.Add(c.BuildingLevel.ToString());
            item.SubItems.Add(Text(c.LineA));
            item.SubItems.Add(Text(c.LineB));
            item.SubItems.Add(Text(c.IPAddress));
            item.SubItems.Add(Text(c.SubnetMask));
        }

        /// <summary>
        /// Trims every database string cell, turning null into an empty cell.
        /// </summary>
        private static string Text(string s)
        {
            return s == null ? string.Empty : s.Trim();
        }

        public void SelectGroupCode(ListView lvwGroups, string sCode)
        {
            // Column 5 holds the code, trimmed as FillGroupView writes it.
            Select(lvwGroups, 5, sCode);
        }

        public void SelectGroupname(ListView lvwGroups, string sName)
        {
            Select(lvwGroups, 6, sName);
        }

        /// <summary>Selects, focuses and shows the first row whose column holds the text.</summary>
        private static void Select(ListView lvw, int nColumn, string sText)
        {
            // The old selection is cleared even when no row matches, leaving nothing selected.
            lvw.SelectedItems.Clear();
            foreach (ListViewItem item in lvw.Items)
            {
                // The text is trimmed like the cells and compared exactly, case included; null
                // matches an empty cell.
                if (item.SubItems[nColumn].Text == (sText ?? string.Empty).Trim())
                {
                    item.Selected = true;
                    item.Focused = true;
                    item.EnsureVisible();
                    return;
                }
            }
        }

        /// <summary>The rows of the group list that belong to this site and controller.</summary>
        public ArrayList GetControllersGroups(string sSite, string sController, ListView lvwGroups)
        {
            ArrayList result = new ArrayList();
            foreach (ListViewItem item in lvwGroups.Items)
            {
                // The match is on cell text, so sSite and sController must be formatted as
                // int.ToString writes them, for example "5" not "05".
                if (item.SubItems[0].Text == sSite && item.SubItems[1].Text == sController)
                    result.Add(item);
            }
            return result;
        }
    }
}
