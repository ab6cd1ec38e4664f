using System.Collections;
using System.Windows.Forms;

namespace Controllers
{
    /// <summary>
    /// Narrows the database by site, level, location and controller, each list holding what the
    /// choices above it leave, and a last choice of the subclass (group or line). OK runs
    /// Search; a search that finds nothing keeps the dialog open.
    /// </summary>
    public abstract class dlgSearch : dlgBase
    {
        protected LinqSupport m_Linq = new LinqSupport();
        private ComboBox[] m_Combos;

        protected dlgSearch(string sTitle, string sLast)
        {
            Text = sTitle;
            m_Combos = new ComboBox[] { Combo("Site:"), Combo("Level:"), Combo("Location:"), Combo("Controller:"), Combo(sLast) };
            m_Combos[4].DropDownStyle = ComboBoxStyle.DropDown;
            for (int i = 0; i < 4; i++)
            {
                int nNext = i + 1;
                m_Combos[i].SelectedIndexChanged += delegate { Refill(nNext); };
            }
            AddButtons();
            cmdOK.Click += delegate
            {
                if (!Search())
                {
                    MessageBox.Show(this, "Nothing found.", Text);
                    DialogResult = DialogResult.None;
                }
            };
            Load += delegate { Refill(0); };
        }

        private ComboBox Combo(string sLabel)
        {
            return AddRow(sLabel, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
        }

        /// <summary>Refills the choices from nFirst on; the first entry of each is "All …".</summary>
        private void Refill(int nFirst)
        {
            for (int i = nFirst; i < m_Combos.Length; i++)
            {
                ArrayList items;
                switch (i)
                {
                    case 0: items = m_Linq.GetUniqueSiteCodes(); break;
                    case 1: items = m_Linq.GetUniqueLevels(SiteID); break;
                    case 2: items = m_Linq.GetUniqueAddress(SiteID, Level); break;
                    case 3: items = m_Linq.GetUniqueControllers(SiteID, Level, Address); break;
                    default: items = LastChoices(); break;
                }
                m_Combos[i].Items.Clear();
                m_Combos[i].Items.AddRange(items.ToArray());
                if (i < 4 && items.Count > 0)
                    m_Combos[i].SelectedIndex = 0;
            }
        }

        /// <summary>The choices of the last list for the choices above it.</summary>
        protected abstract ArrayList LastChoices();

        /// <summary>Finds what the choices select; false if nothing.</summary>
        protected abstract bool Search();

        /// <summary>-1 for all sites.</summary>
        protected int SiteID
        {
            get { return m_Combos[0].SelectedIndex > 0 ? int.Parse((string)m_Combos[0].SelectedItem) : -1; }
        }

        /// <summary>The stored building level (the list shows floors, 20 below it); -1 for all.</summary>
        protected int Level
        {
            get { return m_Combos[1].SelectedIndex > 0 ? int.Parse((string)m_Combos[1].SelectedItem) + 20 : -1; }
        }

        /// <summary>Empty for all locations.</summary>
        protected string Address
        {
            get { return m_Combos[2].SelectedIndex > 0 ? (string)m_Combos[2].SelectedItem : string.Empty; }
        }

        /// <summary>-1 for all controllers.</summary>
        protected int Controller
        {
            get { return m_Combos[3].SelectedIndex > 0 ? int.Parse((string)m_Combos[3].SelectedItem) : -1; }
        }

        /// <summary>The text of the last list; empty for all.</summary>
        protected string Last
        {
            get { return m_Combos[4].Text.StartsWith("All ") ? string.Empty : m_Combos[4].Text.Trim(); }
        }
    }
}
