/*
 * An About dialog built from dlgBase rows. Its version is read from the assembly's metadata at run
 * time. Only OK shows, since Cancel is hidden after AddButtons.
 */
using System.Windows.Forms;

namespace Controllers
{
    /// <summary>The program's name, version and purpose.</summary>
    public class AboutBox1 : dlgBase
    {
        public AboutBox1()
        {
            Text = "About DCBMDALIBuildings";
            AddRow(null, new Label { Text = "DALIBuildings" });
            AddRow(null, new Label { Text = "Version " + typeof(AboutBox1).Assembly.GetName().Version });
            // The taller 32-pixel row gives the longer text room.
            AddRow(null, new Label { Text = "Sites, levels, line controllers and DALI groups of the DALIBuildings database." }, 32);
            AddButtons();
            cmdCancel.Visible = false;
        }
    }
}
