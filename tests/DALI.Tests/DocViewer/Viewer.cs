/*
 * Runs Form1 against a private copy of the project, exposes its private state to tests, and
 * provides a UDP listener for what the form broadcasts. The constructor copies the page images and
 * PageDescription.xml into a new temporary folder and makes that folder current. Only then does it
 * create and show the form. Dispose undoes these steps in turn, starting with the poll thread,
 * which it stops through the static exit flag. Get, Set and Call reach private fields and handlers
 * by reflection. Press writes to the key file and waits for the poll thread to pick the status up.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using DALIDocViewer;
using DALIMaps;

namespace DALI.Tests.DocViewer
{
    /// <summary>
    /// The viewer as Main starts it, in a folder holding a copy of the shipped project; with a key
    /// file, the panel's key device reads the presses written to it.
    /// </summary>
    sealed class Viewer : IDisposable
    {
        const BindingFlags Private = BindingFlags.Instance | BindingFlags.NonPublic;
        /// <summary>
        /// The GUID in the name keeps each Viewer's folder separate from every other.
        /// </summary>
        public readonly string Folder = Path.Combine(Path.GetTempPath(), "docviewer-" + Guid.NewGuid().ToString("N"));
        public readonly Form1 Form;
        /// <summary>
        /// Captured before the constructor changes the current directory, so Dispose can restore
        /// it.
        /// </summary>
        readonly string previous = Environment.CurrentDirectory;
        /// <summary>
        /// Null unless a key device is requested; that null then removes DALI_PANEL_KEYS from the
        /// environment.
        /// </summary>
        readonly string keys;

        public Viewer(bool keyDevice = false, Func<string, string> edit = null)
        {
            string shipped = AppDomain.CurrentDomain.BaseDirectory;
            Directory.CreateDirectory(Folder);
            foreach (string image in Directory.GetFiles(shipped, "page*.png"))
                File.Copy(image, In(Path.GetFileName(image)));
            string xml = File.ReadAllText(Path.Combine(shipped, "PageDescription.xml"));
            // edit works on the raw XML text, letting a test change a value such as an image name
            // or an offset before the form reads the file.
            File.WriteAllText(In("PageDescription.xml"), edit == null ? xml : edit(xml));
            if (keyDevice)
            {
                keys = In("keys");
                File.WriteAllText(keys, "");
            }
            // Set before the form is created, so the form reads it; with keys null the variable is
            // removed and no earlier key file carries over.
            Environment.SetEnvironmentVariable("DALI_PANEL_KEYS", keys);
            Environment.CurrentDirectory = Folder;
            Form = new Form1();
            Form.Show();
            if (!keyDevice)
                Form.m_PollThread.Join();
        }

        public string In(string name) => Path.Combine(Folder, name);
        /// <summary>
        /// Looks only at private instance fields of Form1; a wrong name makes GetField return null,
        /// so the call throws.
        /// </summary>
        public T Get<T>(string field) => (T)typeof(Form1).GetField(field, Private).GetValue(Form);
        public void Set(string field, object value) => typeof(Form1).GetField(field, Private).SetValue(Form, value);
        /// <summary>
        /// Handlers receive the form as sender, and EventArgs.Empty when the test passes no
        /// arguments.
        /// </summary>
        public void Call(string handler, EventArgs e = null) =>
            typeof(Form1).GetMethod(handler, Private).Invoke(Form, new object[] { Form, e ?? EventArgs.Empty });
        /// <summary>
        /// Buttons are named with two digits, so Button(1) reads cmdCommand01.
        /// </summary>
        public Button Button(int n) => Get<Button>("cmdCommand" + n.ToString("00"));
        /// <summary>
        /// Follows m_CurrentPage, so after navigation it returns the page now shown; tests change
        /// this object to alter the loaded project.
        /// </summary>
        public Page Page => Get<PageHome>("m_PageHome").Pages[Get<int>("m_CurrentPage")];

        /// <summary>Writes a key status to the key device and waits until the poll thread has read it.</summary>
        public void Press(int status)
        {
            File.AppendAllText(keys, status + "\n");
            Stopwatch waited = Stopwatch.StartNew();
            // Gives up silently after 3 s and leaves the caller's assertions to fail. If the field
            // already holds the status, the wait ends at once.
            while (Get<int>("m_ButtonStatus") != status && waited.ElapsedMilliseconds < 3000)
                Thread.Sleep(10);
        }

        public void Dispose()
        {
            // m_Exit is static and shared by every Form1. It is set so the poll thread ends, then
            // cleared so the next test starts with it false.
            Form1.m_Exit = true;
            Form.m_PollThread.Join();
            Form1.m_Exit = false;
            Form.Dispose();
            Environment.CurrentDirectory = previous;
            Environment.SetEnvironmentVariable("DALI_PANEL_KEYS", null);
            // The folder is deleted last, after it is no longer the current directory.
            Directory.Delete(Folder, true);
        }
    }

    /// <summary>Receives what the viewer broadcasts on a port: 1235 for commands, 1234 for traces.</summary>
    sealed class Broadcasts : IDisposable
    {
        readonly UdpClient udp = new UdpClient();

        public Broadcasts(int port)
        {
            // ReuseAddress is set before Bind, so this socket can share the port with other
            // sockets bound to it.
            udp.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
            udp.Client.Bind(new IPEndPoint(IPAddress.Any, port));
        }

        /// <summary>The next message, or null when none comes in time.</summary>
        public string Next(int milliseconds = 2000)
        {
            // The timeout is set on each call. A Receive that times out throws SocketException,
            // which Next turns into null.
            udp.Client.ReceiveTimeout = milliseconds;
            try
            {
                IPEndPoint from = null;
                return Encoding.ASCII.GetString(udp.Receive(ref from));
            }
            catch (SocketException)
            {
                return null;
            }
        }

        public void Dispose() => udp.Close();
    }
}
