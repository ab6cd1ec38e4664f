using System.Collections.Generic;
using System.Windows.Forms;

namespace Controllers
{
    /// <summary>
    /// A custom zone: its name, description and the controllers it holds, checked among the rows
    /// of the controller list. Extract gives the list as "site:controller" entries separated by
    /// ';' (as ManageListViews reads it) and the site of the zone, the site of its first
    /// controller.
    /// </summary>
    public class EditCustom : dlgBase
    {
        private TextBox txtName;
        private TextBox txtDescription;
        private ListView lvwControllers;
        private int m_SiteID;

        public EditCustom()
        {
            Text = "Custom zone";
            txtName = AddRow("Name:", new TextBox { MaxLength = 50 });
            txtDescription = AddRow("Description:", new TextBox { MaxLength = 100 });
            lvwControllers = AddRow(null, new ListView { View = View.Details, CheckBoxes = true, FullRowSelect = true }, 200);
            lvwControllers.Columns.Add("SiteID", 60);
            lvwControllers.Columns.Add("ControllerID", 80);
            lvwControllers.Columns.Add("Description", 220);
            AddButtons();
        }

        /// <summary>Offers the rows of the controller list (SiteID, ControllerID, Description); selected rows start checked.</summary>
        public void Prime(ListView lvwGateways, int SiteID, string sName, string sDescription)
        {
            m_SiteID = SiteID;
            txtName.Text = sName;
            txtDescription.Text = sDescription;
            foreach (ListViewItem row in lvwGateways.Items)
            {
                ListViewItem item = lvwControllers.Items.Add(row.SubItems[0].Text);
                item.SubItems.Add(row.SubItems[1].Text);
                item.SubItems.Add(row.SubItems[2].Text);
                item.Checked = row.Selected;
            }
        }

        public void Extract(out string sName, out string sDescription, out string sList, out int nSiteID)
        {
            List<string> entries = new List<string>();
            nSiteID = m_SiteID;
            foreach (ListViewItem item in lvwControllers.CheckedItems)
            {
                if (entries.Count == 0)
                    nSiteID = int.Parse(item.Text);
                entries.Add(item.Text + ":" + item.SubItems[1].Text);
            }
            sName = txtName.Text.Trim();
            sDescription = txtDescription.Text.Trim();
            sList = string.Join(";", entries.ToArray());
        }
    }
}
