/*
 * Lists one controller's sequences from the database, one row per sequence in ID order, with Steps
 * in a 180-pixel column. Call Prime once per dialog, since each call adds rows and extends the
 * title.
 */
using System.Linq;
using System.Windows.Forms;

namespace Controllers
{
    /// <summary>The sequences of a controller, from the database.</summary>
    public class dlgSequences : dlgList
    {
        public dlgSequences() : base("Sequences", "ID", "Code", "Description", "Enabled", "Steps")
        {
        }

        public void Prime(ListView lvwGateways, int SiteID, int ControllerID)
        {
            NameController(lvwGateways, SiteID, ControllerID);
            foreach (Dali.Data.Sequence s in Database().Sequence.Where(s => s.SiteId == SiteID && s.ControllerId == ControllerID).OrderBy(s => s.Id))
                AddItem(s.Id, s.Code, s.Description, s.Enabled, s.Steps);
        }
    }
}
