using System.Windows.Forms;

namespace Controllers
{
    /// <summary>
    /// The properties of a site, level, controller, group or custom zone: its layout (the
    /// graphics file or URL that Layout... opens).
    /// </summary>
    public class dlgControllerProp : dlgBase
    {
        private TextBox txtGraphics;

        public dlgControllerProp()
        {
            Text = "Properties";
            txtGraphics = AddRow("Layout:", new TextBox());
            AddSideButton("...", delegate { Browse(); });
            AddButtons();
        }

        public string Graphics
        {
            get { return txtGraphics.Text.Trim(); }
            set { txtGraphics.Text = value ?? string.Empty; }
        }

        private void Browse()
        {
            using (OpenFileDialog dlg = new OpenFileDialog())
            {
                dlg.FileName = Graphics;
                if (dlg.ShowDialog(this) == DialogResult.OK)
                    Graphics = dlg.FileName;
            }
        }
    }
}
