using System.Collections;
using System.Collections.Generic;
using Dali.Common;
using DALISQLHelper;

namespace Controllers
{
    /// <summary>Finds the line controllers, and their groups, on a line (all, if none is given) where the choices lead.</summary>
    public class dlgSearchControllers : dlgSearch
    {
        public List<Dali.Data.ControllerInfo> m_Controllers;
        public List<Dali.Data.GroupLevels> m_Groups;

        public dlgSearchControllers() : base("Search line controllers", "Line:")
        {
        }

        protected override ArrayList LastChoices()
        {
            DALISQL sql = new DALISQL();
            sql.Open(DaliHelper.GetConnectionString());
            ArrayList lines = sql.GetUniqueLines(SiteID, Level, Address, Controller);
            sql.Close();
            return lines;
        }

        protected override bool Search()
        {
            m_Controllers = m_Linq.GetControllersResult(SiteID, Level, Address, Controller, Last);
            // Here a controller of 0 stands for all.
            m_Groups = m_Linq.GetGroupFromCtrlResult(SiteID, Level, Address, Controller < 0 ? 0 : Controller, Last);
            return m_Controllers.Count > 0;
        }
    }
}
