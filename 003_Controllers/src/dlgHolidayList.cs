/*
 * Shows one controller's holidays from the database, one row per holiday in ID order, with the
 * Period column worked out by a Holidays object instead of read from the row. Call Prime once
 * before showing the dialog, since each call adds rows and extends the title again.
 */
using System.Linq;
using System.Windows.Forms;

namespace Controllers
{
    /// <summary>The holidays of a controller, from the database, each with its active period.</summary>
    public class dlgHolidayList : dlgList
    {
        /// <summary>
        /// Period is one of the columns dlgList makes 180 wide; the other columns are 80.
        /// </summary>
        public dlgHolidayList() : base("Holidays", "ID", "Code", "Description", "Enabled", "Period")
        {
        }

        public void Prime(ListView lvwGateways, int SiteID, int ControllerID)
        {
            NameController(lvwGateways, SiteID, ControllerID);
            // Only rows whose site and controller both match are listed, read through a new data
            // context from Database().
            foreach (Dali.Data.Holiday h in Database().Holiday.Where(h => h.SiteId == SiteID && h.ControllerId == ControllerID).OrderBy(h => h.Id))
            {
                Holidays hol = new Holidays();
                // A missing start date or duration becomes the default of its type, so a holiday
                // with no duration gets its period worked out with a duration of zero.
                hol.StartDate = h.StartDate.GetValueOrDefault();
                hol.Duration = (short)h.Duration.GetValueOrDefault();
                AddItem(h.Id, h.Code, h.Description, h.Enabled, hol.ActivePeriod());
            }
        }
    }
}
