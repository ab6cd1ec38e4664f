using System.Windows.Forms;

namespace Controllers
{
    /// <summary>
    /// The data folder (the controllers' Access databases) and what to do with it: Import
    /// replaces every controller by the folder's databases, Re-import adds the databases that
    /// are not imported yet.
    /// </summary>
    public class dlgImport : dlgBase
    {
        private TextBox txtPath;
        private RadioButton rbImport;
        private RadioButton rbReimport;

        public dlgImport()
        {
            Text = "Data folder";
            txtPath = AddRow("Folder:", new TextBox());
            AddSideButton("...", delegate { Browse(); });
            rbImport = AddRow(null, new RadioButton { Text = "Import: replace all controllers by the folder's databases" });
            rbReimport = AddRow(null, new RadioButton { Text = "Re-import: add the databases that are not imported yet", Checked = true });
            AddButtons();
        }

        public string Path
        {
            get { return txtPath.Text.Trim(); }
            set { txtPath.Text = value ?? string.Empty; }
        }

        public bool Import
        {
            get { return rbImport.Checked; }
        }

        public bool Reimport
        {
            get { return rbReimport.Checked; }
        }

        private void Browse()
        {
            using (FolderBrowserDialog dlg = new FolderBrowserDialog())
            {
                dlg.SelectedPath = Path;
                if (dlg.ShowDialog(this) == DialogResult.OK)
                    Path = dlg.SelectedPath;
            }
        }
    }
}
