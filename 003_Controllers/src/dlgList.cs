/*
 * Lays out a dialog as a details list that fills the form above a right-to-left strip of buttons
 * starting with Close. Subclasses name their columns in the constructor, add buttons with
 * AddButton and rows with AddItem, whose values fill the columns in order. Each subclass must
 * therefore pass its values in the order of its column names.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Controllers
{
    /// <summary>
    /// A list of database rows (lvwList) with the buttons below it: the layout of the timers,
    /// sequences, holidays and schedule manager dialogs.
    /// </summary>
    public class dlgList : Form
    {
        /// <summary>
        /// Public, so callers can read the rows or the selection after the dialog closes.
        /// </summary>
        public ListView lvwList = new ListView();
        protected FlowLayoutPanel pnlButtons = new FlowLayoutPanel();

        public dlgList(string sTitle, params string[] Columns)
        {
            Text = sTitle;
            ClientSize = new Size(760, 360);
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            lvwList.Dock = DockStyle.Fill;
            lvwList.View = View.Details;
            lvwList.FullRowSelect = true;
            lvwList.HideSelection = false;
            foreach (string sColumn in Columns)
                lvwList.Columns.Add(sColumn, sColumn.StartsWith("Desc") || sColumn == "Steps" || sColumn == "Period" ? 180 : 80);
            pnlButtons.Dock = DockStyle.Bottom;
            // Right to left, so Close, added first, sits at the right edge and each later button
            // lands to its left.
            pnlButtons.FlowDirection = FlowDirection.RightToLeft;
            pnlButtons.Height = 34;
            Button cmdClose = AddButton("Close", null);
            // With the Cancel result and the CancelButton role, both the button and Escape end a
            // modal dialog.
            cmdClose.DialogResult = DialogResult.Cancel;
            CancelButton = cmdClose;
            // The fill list is added before the bottom-docked panel so that WinForms docks the
            // panel first and the list takes only the space above it.
            Controls.Add(lvwList);
            Controls.Add(pnlButtons);
        }

        protected Button AddButton(string sText, System.EventHandler onClick)
        {
            Button button = new Button { Text = sText };
            if (onClick != null)
                button.Click += onClick;
            pnlButtons.Controls.Add(button);
            return button;
        }

        /// <summary>Adds a row; the values are shown as text.</summary>
        protected ListViewItem AddItem(params object[] Values)
        {
            // The first value becomes the row's own text without trimming and must not be null;
            // the later values fill the subitems, and a null value gives an empty cell.
            ListViewItem item = lvwList.Items.Add(Values[0].ToString());
            for (int i = 1; i < Values.Length; i++)
                item.SubItems.Add(Values[i] == null ? string.Empty : Values[i].ToString().Trim());
            return item;
        }

        /// <summary>Names the controller (its row in the controller list, lvwGateways) in the title.</summary>
        protected void NameController(ListView lvwGateways, int SiteID, int ControllerID)
        {
            // Site 2 and controller 7 turn "Timers" into "Timers - site 2, controller 7". If a row
            // is selected in lvwGateways, the third column of the first selected row is appended.
            Text += " - site " + SiteID + ", controller " + ControllerID;
            if (lvwGateways.SelectedItems.Count > 0)
                Text += " " + lvwGateways.SelectedItems[0].SubItems[2].Text;
        }

        protected static Dali.Data.DALIBuildings Database()
        {
            // Each call opens a new data context on LinqSupport's connection string.
            return new Dali.Data.DALIBuildings(LinqSupport.m_ConnectionString);
        }
    }
}
