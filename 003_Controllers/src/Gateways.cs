using System.Collections.Generic;

namespace Controllers
{
    /// <summary>The gateways (controllers) read from the data folder's Access databases.</summary>
    class Gateways
    {
        private List<Gateway> m_List = new List<Gateway>();

        public void Add(Gateway gw)
        {
            m_List.Add(gw);
        }

        /// <summary>The gateway with this ID, or null.</summary>
        public Gateway FindGateway(int nID)
        {
            return m_List.Find(gw => gw.ID == nID);
        }
    }
}
