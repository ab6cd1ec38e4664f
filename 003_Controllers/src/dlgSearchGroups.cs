using System.Collections;
using System.Collections.Generic;

namespace Controllers
{
    /// <summary>Finds the groups of a description (all, if none is given) where the choices lead.</summary>
    public class dlgSearchGroups : dlgSearch
    {
        public List<Dali.Data.GroupLevels> m_Groups;

        public dlgSearchGroups() : base("Search groups", "Group:")
        {
        }

        protected override ArrayList LastChoices()
        {
            return m_Linq.GetUniqueGroups(SiteID, Level, Address, Controller);
        }

        protected override bool Search()
        {
            m_Groups = m_Linq.GetGroupsResult(SiteID, Level, Address, Controller, Last);
            return m_Groups.Count > 0;
        }
    }
}
