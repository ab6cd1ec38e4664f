using System;
using System.Reflection;
using System.Windows.Forms;
using BMDALI_Manager;

namespace DALI.Tests.BMDALIManager
{
    /// <summary>Reaches frmMain's controls and handlers by name, as its designer code wires them.</summary>
    public static class ManagerForm
    {
        const BindingFlags Any = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;

        public static T Get<T>(this frmMain form, string field)
        {
            return (T)typeof(frmMain).GetField(field, Any).GetValue(form);
        }

        public static void Call(this frmMain form, string method, params object[] args)
        {
            typeof(frmMain).GetMethod(method, Any).Invoke(form, args);
        }

        public static ListView List(this frmMain form)
        {
            return form.Get<ListView>("lvModules");
        }

        /// <summary>A reply to the search in the layout ParseWhoAreYou reads: controller 7 at
        /// 127.0.0.2, its alarm field, status byte and version, then the versioned tail.</summary>
        public static string Reply(string alarm, int status, int version, string tail)
        {
            return "$007502" + "00154" + "0004A3000001" + "7F000002" + "FFFFFF00" + "E903" + "0700" + "DCB"
                + "Hall".PadRight(30) + "Floor 2".PadRight(10) + "SITE1".PadRight(10)
                + "Lights A".PadRight(10) + "Lights B".PadRight(10)
                + alarm + status.ToString("X2") + version.ToString("0000") + tail;
        }

        /// <summary>Pumps the form's messages until the condition holds or the time is up.</summary>
        public static bool WaitFor(Func<bool> condition, int milliseconds)
        {
            DateTime end = DateTime.Now.AddMilliseconds(milliseconds);
            while (!condition() && DateTime.Now < end)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
            return condition();
        }
    }
}
