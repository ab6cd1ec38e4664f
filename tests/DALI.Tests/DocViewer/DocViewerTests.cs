/*
 * Exercises the viewer form end to end through the Viewer harness. It covers page navigation,
 * command buttons and hot zones that broadcast over UDP, launch buttons, hardware keys read by the
 * poll thread, screen blanking, exit and restart files, and missing images. Each test builds a
 * fresh Viewer over its own copy of the project. Where a test checks a broadcast, its Broadcasts
 * listener is opened before the Viewer, so the socket is already bound when the form starts
 * sending. Private handlers such as timer ticks, mouse events and paint are invoked by reflection
 * rather than by real timers or input, so every step runs in a fixed order on the test thread.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using DALIDocViewer;
using DALIMaps;
using Xunit;
using Timer = System.Windows.Forms.Timer;

namespace DALI.Tests.DocViewer
{
    public class DocViewerTests
    {
        /// <summary>
        /// These are the expected wire strings. LibraryTests shows SettingsEdit.Extract(5, 12)
        /// building AllOn for arc level 64 and Scene for the DALI command Scene 00, so these
        /// constants and that encoding change together.
        /// </summary>
        const string AllOn = "$005015007012814000*";
        const string Scene = "$005015007012801000*";

        [Fact]
        public void StartShowsPageZeroWithItsButtonsAndImage()
        {
            using (Viewer v = new Viewer())
            {
                // The title is "DALI Maps: " followed by the current page's caption; the restart
                // test relies on this when it renames the Reception caption.
                Assert.Equal("DALI Maps: Reception", v.Form.Text);
                Assert.True(v.Button(1).Visible);
                Assert.Equal("Offices", v.Button(1).Text);
                Assert.False(v.Button(6).Visible);      // a label, painted as text
                Assert.False(v.Button(7).Visible);      // a hot zone
                Assert.False(v.Button(8).Visible);      // unused
                // The thumbnail is checked by size only, read straight from the form's private
                // field.
                Assert.Equal(new Size(240, 144), v.Get<Image>("thumbnail").Size);
            }
        }

        [Fact]
        public void PageButtonGoesToItsPage()
        {
            using (Viewer v = new Viewer())
            {
                // Button 1 on page 0 is a page button. After the click, button 2 carries the
                // Offices page's own caption, so the button texts are rebuilt for the new page.
                v.Button(1).PerformClick();
                Assert.Equal("DALI Maps: Offices", v.Form.Text);
                Assert.Equal("Meeting room", v.Button(2).Text);
            }
        }

        [Fact]
        public void CommandButtonAndHotZoneBroadcastTheirCommandAndAHeldZoneRepeats()
        {
            // With a title offset of 30 the hot zone (layout Y 0 to 144) lies at panel Y -30 to 114.
            using (Broadcasts line = new Broadcasts(1235))
            using (Viewer v = new Viewer(edit: xml => xml.Replace("<Offset>0</Offset>", "<Offset>30</Offset>")))
            {
                // Button 2 on page 0 is a command button; its command arrives on port 1235 as the
                // AllOn string.
                v.Button(2).PerformClick();
                // Next waits up to 2 s; if nothing arrives it returns null and the assertion
                // fails.
                Assert.Equal(AllOn, line.Next());

                // Panel Y 10 plus the offset of 30 is layout Y 40, inside the zone from 0 to 144.
                // Pressing there sends Scene at once and starts the repeat timer.
                v.Call("panelFrame_MouseDown", new MouseEventArgs(MouseButtons.Left, 1, 100, 10, 0));
                Assert.Equal(Scene, line.Next());
                // The hold timer is the form's private WinForms Timer, read only to see whether it
                // runs; its ticks are called by hand below.
                Timer repeat = v.Get<Timer>("tmrLongDown");
                Assert.True(repeat.Enabled);
                // Each invoked tick resends the zone's command, and after a tick the timer's
                // interval is 200 ms.
                v.Call("tmrLongDown_Tick");
                Assert.Equal(Scene, line.Next());
                Assert.Equal(200, repeat.Interval);

                // Held and moved 90 px down, still inside the zone: it keeps repeating.
                v.Call("panelFrame_MouseMove", new MouseEventArgs(MouseButtons.Left, 0, 100, 100, 0));
                // Panel Y 100 plus 30 is layout Y 130, still below the zone's bottom at 144, so
                // the timer stays on.
                Assert.True(repeat.Enabled);
                v.Call("tmrLongDown_Tick");
                Assert.Equal(Scene, line.Next());
                // Moved out of it: the repeat stops.
                v.Call("panelFrame_MouseMove", new MouseEventArgs(MouseButtons.Left, 0, 100, 120, 0));
                // Panel Y 120 plus 30 is layout Y 150, past 144, so the move alone turns the
                // repeat off without any mouse up.
                Assert.False(repeat.Enabled);

                // A new press sends the command again and restarts the repeat; MouseUp then stops
                // it even though the pointer never left the zone.
                v.Call("panelFrame_MouseDown", new MouseEventArgs(MouseButtons.Left, 1, 100, 10, 0));
                Assert.Equal(Scene, line.Next());
                v.Call("panelFrame_MouseUp", new MouseEventArgs(MouseButtons.Left, 1, 100, 10, 0));
                Assert.False(repeat.Enabled);
            }
        }

        [Fact]
        public void LaunchButtonsStartTheirProgramOrSayWhyNot()
        {
            using (Viewer v = new Viewer())
            {
                // The script creates this marker file. Because the program runs in a separate
                // process, the marker is the only sign that it ran.
                string started = v.In("started");
                string program = v.In("program.sh");
                File.WriteAllText(program, "#!/bin/sh\ntouch '" + started + "'\n");
                // Starting the script directly needs the executable bit, so chmod is run and
                // awaited before the click.
                Process.Start("chmod", "+x '" + program + "'").WaitForExit();
                // Buttons is zero-based, so index 4 is the fifth button, cmdCommand05, which is
                // clicked below.
                v.Page.Buttons[4].Command = program;    // "Clock", type 3
                v.Button(5).PerformClick();
                Stopwatch waited = Stopwatch.StartNew();
                // The child process runs on its own schedule, so the test polls every 20 ms for up
                // to 5 s before asserting.
                while (!File.Exists(started) && waited.ElapsedMilliseconds < 5000)
                    Thread.Sleep(20);
                Assert.True(File.Exists(started));

                // Type 2 opens its database with BM2697.exe beside the executable; the test runner has none.
                string message = null;
                // The failing launch shows a modal box, and PerformClick does not return until
                // that box closes. This WinForms timer ticks inside the box's message loop, takes
                // its title and private text, then closes it so the click can return.
                Timer answer = new Timer { Interval = 100 };
                answer.Tick += delegate
                {
                    Form box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f != v.Form);
                    // Ticks that fire before the box opens find only the viewer's own form and do
                    // nothing.
                    if (box == null)
                        return;
                    message = box.Text + ": " + box.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(box);
                    box.Close();
                };
                answer.Start();
                v.Button(4).PerformClick();             // "Controllers", type 2
                // The timer is disposed as soon as the click returns, so it cannot close forms
                // opened later in the test.
                answer.Dispose();
                // If no box ever appeared, message stays null and the match fails.
                Assert.Matches(@"^Start Application: Unable to open '.*\\BM2697\.exe'\.$", message);
            }
        }

        [Fact]
        public void HardwareKeyFiresThePagesKeyButton()
        {
            using (Broadcasts line = new Broadcasts(1235))
            using (Viewer v = new Viewer(keyDevice: true))
            {
                // The test moves to page 1 first, so the keys used are that page's key buttons and
                // key 1 can be seen taking the viewer back.
                v.Button(1).PerformClick();
                v.Press(4);                             // key 3: "All on"
                // Press only returns once m_ButtonStatus holds the value; the key's button fires
                // when tmrButtons_Tick is then invoked.
                v.Call("tmrButtons_Tick");
                Assert.Equal(AllOn, line.Next());
                v.Press(1);                             // key 1: page 0
                v.Call("tmrButtons_Tick");
                // On Offices, key 1 is a page button leading back to page 0.
                Assert.Equal("DALI Maps: Reception", v.Form.Text);
            }
        }

        [Fact]
        public void EachSingleKeyFiresItsKeyButtonAndTwoKeysTogetherFireNone()
        {
            using (Broadcasts line = new Broadcasts(1235))
            using (Viewer v = new Viewer())
            {
                // Page 0's seven key buttons are rewritten in memory as type 4 with commands K1 to
                // K7, so each broadcast shows which key fired.
                MimicButtons[] keys = v.Page.Keys;
                for (int k = 0; k < 7; k++)
                {
                    keys[k].Type = 4;
                    keys[k].Command = "K" + (k + 1);
                }
                for (int k = 0; k < 7; k++)
                {
                    // Writing m_ButtonStatus directly takes the poll thread's place. 1 << k gives
                    // 1, 2, 4 and so on up to 64, for keys 1 to 7.
                    v.Set("m_ButtonStatus", 1 << k);
                    v.Call("tmrButtons_Tick");
                    Assert.Equal("K" + (k + 1), line.Next());
                }
                // Status 3 means keys 1 and 2 are both down; no command may arrive within 300 ms.
                v.Set("m_ButtonStatus", 3);
                v.Call("tmrButtons_Tick");
                Assert.Null(line.Next(300));
            }
        }

        [Fact]
        public void ScreenBlanksAfterTheTimeoutAndAKeyOnlyWakesItOnPageZero()
        {
            using (Broadcasts line = new Broadcasts(1235))
            using (Viewer v = new Viewer(keyDevice: true))
            {
                v.Button(1).PerformClick();
                v.Set("m_LastPress", DateTime.Now.AddMinutes(-2));    // ScreenTimeout 2: not yet
                v.Call("tmrButtons_Tick");
                Assert.True(v.Get<bool>("m_SceenOn"));
                // Setting the last press three minutes back passes the timeout, so this tick
                // blanks the screen.
                v.Set("m_LastPress", DateTime.Now.AddMinutes(-3));
                v.Call("tmrButtons_Tick");
                Assert.False(v.Get<bool>("m_SceenOn"));

                // Key 3, pressed while the screen is dark, only wakes it: the viewer goes back to
                // page 0 and key 3's All on is not sent.
                v.Press(4);
                v.Call("tmrButtons_Tick");
                Assert.True(v.Get<bool>("m_SceenOn"));
                Assert.Equal("DALI Maps: Reception", v.Form.Text);
                // Nothing arriving within 300 ms shows that the waking key sent no command.
                Assert.Null(line.Next(300));
            }
        }

        [Fact]
        public void Key7ExitsOnlyWhenTheExitFileIsThere()
        {
            using (Viewer v = new Viewer())
            {
                // Status 64 is bit 6, key 7. It stays set across both ticks, so the only
                // difference between them is the exit file.
                v.Set("m_ButtonStatus", 64);
                v.Call("tmrButtons_Tick");
                Assert.False(Form1.m_Exit);
                File.WriteAllText(v.In("ExitFile.txt"), "");
                v.Call("tmrButtons_Tick");
                Assert.True(Form1.m_Exit);
                Assert.False(File.Exists(v.In("ExitFile.txt")));
            }
        }

        [Fact]
        public void RestartFileReloadsTheProjectOnPageZero()
        {
            using (Viewer v = new Viewer())
            {
                v.Button(1).PerformClick();
                // Editing the copied project changes nothing by itself. The tick reloads only when
                // RestartFile.txt exists; it then shows page 0 of the new project and deletes the
                // file.
                string xml = v.In("PageDescription.xml");
                File.WriteAllText(xml, File.ReadAllText(xml).Replace("Caption=\"Reception\"", "Caption=\"Lobby\""));
                v.Call("tmrRestart_Tick");
                Assert.Equal("DALI Maps: Offices", v.Form.Text);
                File.WriteAllText(v.In("RestartFile.txt"), "");
                v.Call("tmrRestart_Tick");
                Assert.Equal("DALI Maps: Lobby", v.Form.Text);
                Assert.False(File.Exists(v.In("RestartFile.txt")));

                // A config file that cannot be read is traced, and the loaded project stays.
                string good = File.ReadAllText(xml);
                // An unclosed root element makes the file unreadable as a project.
                File.WriteAllText(xml, "<PageHome>");
                // The test leaves page 0 first, so the title after the failed reload shows the
                // viewer went back to page 0 of the project it kept, Lobby.
                v.Button(1).PerformClick();
                // The trace listener is bound only around this reload, so traces sent earlier are
                // not received.
                using (Broadcasts trace = new Broadcasts(1234))
                {
                    File.WriteAllText(v.In("RestartFile.txt"), "");
                    v.Call("tmrRestart_Tick");
                    Assert.Contains("08Invalid config: ", trace.Next());
                }
                Assert.Equal("DALI Maps: Lobby", v.Form.Text);
                // Restoring a valid file, with the caption changed again, shows the reload still
                // works after a failure.
                File.WriteAllText(xml, good.Replace("Lobby", "Hall"));
                File.WriteAllText(v.In("RestartFile.txt"), "");
                v.Call("tmrRestart_Tick");
                Assert.Equal("DALI Maps: Hall", v.Form.Text);
            }
        }

        [Fact]
        public void PageWithAMissingImageSendsTheErrorTraceAndStillPaints()
        {
            using (Broadcasts trace = new Broadcasts(1234))
            using (Viewer v = new Viewer(edit: xml => xml.Replace("page1.png", "missing.png")))
            {
                v.Button(1).PerformClick();
                // The pattern pins the trace's layout: a # and 12 hex digits, 9999, four hex
                // digits, 08, then the message naming the missing file.
                Assert.Matches(@"^#[0-9A-F]{12}9999[0-9A-F]{4}08Invalid image: .*missing\.png", trace.Next());
                using (Bitmap screen = new Bitmap(801, 460))
                using (Graphics g = Graphics.FromImage(screen))
                {
                    // Both paint handlers draw into an offscreen 801 by 460 bitmap; the test
                    // passes if neither throws while the image is missing.
                    v.Call("Form1_Paint", new PaintEventArgs(g, new Rectangle(0, 0, 801, 460)));
                    v.Call("panelFrame_Paint", new PaintEventArgs(g, new Rectangle(0, 0, 801, 460)));
                }
            }
        }
    }
}
