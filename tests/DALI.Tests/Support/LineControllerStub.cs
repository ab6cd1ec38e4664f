using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading;

namespace DALI.Tests.Support
{
    /// <summary>
    /// Runs the line controller stand-in (stubs/LineController, copied beside the test assembly)
    /// as a child process for one test: the constructor returns once it listens, Dispose kills
    /// it. Tests run inside the loopback-only network namespace (tests/run), as root.
    /// </summary>
    public sealed class LineControllerStub : IDisposable
    {
        readonly Process m_Process;
        readonly StringBuilder m_Output = new StringBuilder();

        public string Address { get; private set; }
        public int ID { get; private set; }

        /// <param name="more">further options, e.g. "--new", "2", "--alarms", "1"</param>
        public LineControllerStub(string address = "127.0.0.2", int id = 1, int devices = 4, params string[] more)
        {
            Address = address;
            ID = id;
            string exe = Path.Combine(Path.GetDirectoryName(typeof(LineControllerStub).Assembly.Location), "LineController.exe");
            string args = "\"" + exe + "\" --ip " + address + " --id " + id + " --devices " + devices;
            foreach (string m in more)
                args += " \"" + m + "\"";
            ProcessStartInfo psi = new ProcessStartInfo("mono", args);
            psi.UseShellExecute = false;
            psi.RedirectStandardOutput = true;
            psi.RedirectStandardError = true;
            m_Process = new Process { StartInfo = psi };
            m_Process.OutputDataReceived += (s, e) => { if (e.Data != null) lock (m_Output) m_Output.AppendLine(e.Data); };
            m_Process.ErrorDataReceived += (s, e) => { if (e.Data != null) lock (m_Output) m_Output.AppendLine(e.Data); };
            m_Process.Start();
            m_Process.BeginOutputReadLine();
            m_Process.BeginErrorReadLine();
            if (!WaitFor(" listening on ", 15000))
            {
                Dispose();
                throw new InvalidOperationException("The line controller stand-in did not start:\n" + Output);
            }
        }

        /// <summary>Everything the stand-in printed so far (each datagram and frame it got).</summary>
        public string Output
        {
            get { lock (m_Output) return m_Output.ToString(); }
        }

        /// <summary>Waits until the stand-in has printed the text; false after the timeout or if it ended.</summary>
        public bool WaitFor(string text, int timeoutMs = 5000)
        {
            DateTime end = DateTime.Now.AddMilliseconds(timeoutMs);
            while (DateTime.Now < end)
            {
                if (Output.Contains(text))
                    return true;
                if (m_Process.HasExited)
                    return Output.Contains(text);
                Thread.Sleep(20);
            }
            return false;
        }

        public void Dispose()
        {
            try
            {
                if (!m_Process.HasExited)
                    m_Process.Kill();
                m_Process.WaitForExit(5000);
            }
            catch (InvalidOperationException)
            {
            }
            m_Process.Dispose();
        }
    }
}
