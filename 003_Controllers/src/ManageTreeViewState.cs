/*
 * Public class with only an empty constructor; it holds no state.
 */
using System.Security.Cryptography;
using System.Windows.Forms;
using System.Data.SqlClient;

namespace Controllers
{
    public class ManageTreeViewState
    {
        public ManageTreeViewState()
        {

        }
    }
}
