/*
 * Lists one controller's timers from the database, one row per timer in ID order, passing thirteen
 * values to AddItem in column order. Call Prime once, since each call adds rows and extends the
 * title.
 */
using System.Linq;
using System.Windows.Forms;

namespace Controllers
{
    /// <summary>The timers of a controller, from the database.</summary>
    public class dlgTimers : dlgList
    {
        public dlgTimers() : base("Timers", "ID", "Code", "Description", "Enabled", "Suspended", "Start date", "Duration", "Frequency", "Mask", "Style", "Start time", "End time", "Interval")
        {
        }

        public void Prime(ListView lvwGateways, int SiteID, int ControllerID)
        {
            NameController(lvwGateways, SiteID, ControllerID);
            // A timer without a start date gets an empty Start date cell; every other value is
            // shown as its trimmed text.
            foreach (Dali.Data.Timer t in Database().Timer.Where(t => t.SiteId == SiteID && t.ControllerId == ControllerID).OrderBy(t => t.Id))
                AddItem(t.Id, t.Code, t.Description, t.Enabled, t.Suspended, t.StartDate.HasValue ? t.StartDate.Value.ToShortDateString() : null,
                    t.Duration, t.Frequency, t.Mask, t.Style, t.StartTime, t.EndTime, t.Interval);
        }
    }
}
