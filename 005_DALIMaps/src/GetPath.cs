/*
 * Dialog for choosing the folder that holds the project's graphics: Path reads and writes the text
 * box directly, the browse button opens a folder picker starting from the current text and
 * replaces it only when the user confirms, and OK hides the form so the caller can read Path
 * afterwards.
 */
using System;
using System.Windows.Forms;

namespace DALIMaps
{
    public partial class GetPath : Form
    {
        public string Path
        {
            set
            {
                this.txtPath.Text = value;
            }
            get
            {
                return this.txtPath.Text;
            }
        }
        public GetPath()
        {
            InitializeComponent();
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            this.Hide();
        }

        private void cmdBrowse_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog d = new FolderBrowserDialog();
            d.SelectedPath = this.txtPath.Text;
            if (d.ShowDialog() == DialogResult.OK)
            {
                this.txtPath.Text = d.SelectedPath;
            }

        }
    }

    }
