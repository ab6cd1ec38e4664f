/*
 * Drives the switch, sensor, PIR and light-level editors opened from SensorMain as a user would,
 * then checks what reached the device through Comms and what was saved to the ECGs line record.
 * Dialogs.Run shows an editor modally. A WinForms timer, ticking inside the modal loop, hands the
 * topmost visible form to each step in turn; a step that gets the wrong form type is retried on
 * the next tick. Steps set controls reached by reflection and queue button clicks with
 * Dialogs.Click, so a dialog a click opens becomes the form the next step sees. Online tests talk
 * to LineControllerStub; offline ones pass an unconnected Comms and check only the line record.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Diagnostics;
using System.Reflection;
using System.Windows.Forms;
using DALI.Tests.Support;
using RenleLio;
using SensorEdit;
using Xunit;

namespace DALI.Tests
{
    /// <summary>Drives the editors SensorMain opens and the dialogs they open, step by step.</summary>
    static class Dialogs
    {
        /// <summary>
        /// Walks up the base types because GetField with NonPublic finds only private fields
        /// declared on that exact type, so a field declared in a base class such as SensorDialog
        /// would otherwise be missed.
        /// </summary>
        public static T Get<T>(object o, string name)
        {
            for (Type t = o.GetType(); t != null; t = t.BaseType)
            {
                FieldInfo f = t.GetField(name, BindingFlags.NonPublic | BindingFlags.Instance);
                if (f != null)
                    return (T)f.GetValue(o);
            }
            throw new MissingFieldException(o.GetType().Name, name);
        }

        /// <summary>Clicks once the step has returned, so that a dialog it opens runs the next steps.</summary>
        public static void Click(object o, string button)
        {
            Button b = Get<Button>(o, button);
            // BeginInvoke on the button's form queues the click, so the tick handler returns
            // before any modal dialog the click opens starts its own loop.
            b.FindForm().BeginInvoke((Action)b.PerformClick);
        }

        /// <summary>A step that waits for a T on top and acts on it.</summary>
        public static Func<Form, bool> On<T>(Action<T> act) where T : Form
        {
            return f =>
            {
                if (!(f is T))
                    return false;
                act((T)f);
                return true;
            };
        }

        /// <summary>Shows a dialog (show returns when it closes) and runs the steps on it and the dialogs it opens.</summary>
        public static void Run(Action show, params Func<Form, bool>[] steps)
        {
            int next = 0;
            Stopwatch clock = Stopwatch.StartNew();
            // The Timer here is the WinForms one. Its ticks run on the UI thread, and keep running
            // inside the modal loops that show() and any later dialogs run.
            using (Timer timer = new Timer { Interval = 50 })
            {
                timer.Tick += (s, e) =>
                {
                    Form top = null;
                    // The last visible form in Application.OpenForms is taken as the one on top.
                    foreach (Form f in Application.OpenForms)
                        if (f.Visible)
                            top = f;
                    if (top == null)
                        return;
                    // After 60 s, each tick closes the top form, so a stuck step ends the test
                    // instead of hanging it. Otherwise next is advanced before a step runs, and
                    // moved back if the step rejects the form.
                    if (clock.Elapsed.TotalSeconds > 60)
                        top.Close();
                    else if (next < steps.Length && !steps[next++](top))
                        next--;
                };
                timer.Start();
                try
                {
                    // Returns only when the shown dialog closes, normally through the last step's
                    // click.
                    show();
                }
                finally
                {
                    // Disposing a form removes it from OpenForms, so the loop works on a copy.
                    // This also clears forms left open by a step that failed.
                    foreach (Form f in new List<Form>(Application.OpenForms.Cast<Form>()))
                        f.Dispose();
                }
            }
            // Checks that every step ran; a step still waiting for its form type leaves next short
            // of the count.
            Assert.Equal(steps.Length, next);
        }

        /// <summary>SensorMain set up as the wizard does for the device at address 0.</summary>
        public static SensorMain Main(Comms comms, ECGs line, int version, int switchCount = 1)
        {
            SensorMain main = new SensorMain();
            main.Cyvetia = comms;
            main.DALILine = line;
            main.ShortAddress = 0;
            main.VersionNumber = version;
            // This serial number is what the offline switch test expects to find in the saved
            // record.
            main.SerialNumber = 10501;
            main.SlaveType = 0;
            main.Peek = false;
            main.SwitchCount = switchCount;
            return main;
        }
    }

    public class SensorEditJobsTests
    {
        static Comms Connect(LineControllerStub stub)
        {
            Comms comms = new Comms();
            Assert.True(comms.Connect(stub.Address));
            comms.DALILine = 0;
            return comms;
        }

        [Fact]
        public void OKWritesTheEditedSwitchProfilesToTheDeviceAndTheLine()
        {
            using (LineControllerStub stub = new LineControllerStub("127.0.0.2", 1, 1, "--enhanced", "switch"))
            {
                Comms comms = Connect(stub);
                ECGs line = new ECGs();
                // The first step edits the switch dialog, the second the single-sequence dialog
                // opened from profile 4. The third clicks OK once the switch dialog is back on
                // top.
                Dialogs.Run(() => Dialogs.Main(comms, line, 0x206).ShowSwitch(false),
                    Dialogs.On<dlgSwitch>(f =>
                    {
                        SwitchControl profile2 = Dialogs.Get<SwitchControl>(f, "switchProfile2");
                        // A group target at address index 3 gives 0x87, the same (3 << 1) | 0x81
                        // that LineFiles builds.
                        Dialogs.Get<ComboBox>(profile2, "cbSwitchTarget2").SelectedIndex = 1;       // group
                        Dialogs.Get<ComboBox>(profile2, "cbSwitchTargetAddr2").SelectedIndex = 3;
                        Dialogs.Get<TabControl>(f, "tabControl1").SelectedIndex = 3;
                        // SelectedIndex 3 selects the fourth tab before profile 4's sequence
                        // button is clicked.
                        Dialogs.Click(Dialogs.Get<SwitchControl>(f, "switchProfile4"), "cmdProfileSequence");
                    }),
                    Dialogs.On<dlgSequenceSingle>(f =>
                    {
                        Dialogs.Get<ucSequenceAction[,]>(f, "m_Actions")[0, 1].Prime(5);          // Recall Max
                        // Delay [0, 0] and action [0, 1] come back as d1 = 7 and a2 = 5, both from
                        // the device and from the record.
                        Dialogs.Get<NumericUpDown[,]>(f, "m_Delays")[0, 0].Value = 7;
                        ((Button)f.AcceptButton).PerformClick();
                    }),
                    Dialogs.On<dlgSwitch>(f => Dialogs.Click(f, "cmdOK")));

                byte t1 = 0, t2 = 0, t3 = 0, t4 = 0, a1, d1, a2, d2, a3;
                // Profile index 1 is the dialog's switchProfile2, since profiles are counted from
                // zero.
                comms.SensorTargetsRead(0, 1, true, ref t1, ref t2, ref t3, ref t4);
                Assert.Equal(0x87, t2);                                                     // group 3, as a command
                // Profile index 3 is switchProfile4, whose sequence was edited.
                comms.ProfileSequenceRead(0, 3, 1, out a1, out d1, out a2, out d2, out a3);
                Assert.Equal(new byte[] { 7, 5 }, new[] { d1, a2 });

                // OK added a switch record at address 0 to the line, with the device type set by
                // the editor.
                CyvetiaSwitchECD saved = (CyvetiaSwitchECD)line.GetECGs(0, true);
                Assert.Equal(DeviceCode.DALI_CYVETIA_SWITCH, saved.DeviceType);
                Assert.Equal(0x87, saved.Profiles[1].SwitchTargets[1].Target);
                saved.Profiles[3].ProfileSequence.GetSeqence(out a1, out d1, out a2, out d2, out a3);
                Assert.Equal(new byte[] { 7, 5 }, new[] { d1, a2 });
                comms.Disconnect();
            }
        }

        [Fact]
        public void OfflineTheSwitchDialogsAndDuplicateTargetsEndInTheLineRecordOnly()
        {
            // The record is seeded with profile 1's target 0x0B, so the duplicate-targets command
            // has something to copy.
            ECGs line = new ECGs();
            CyvetiaSwitchECD record = new CyvetiaSwitchECD(0, true);
            record.Profiles[0].SwitchTargets[1].Target = 0x0B;                              // address 5
            line.AddECGs(record);
            Dialogs.Run(() => Dialogs.Main(new Comms(), line, 0x206).ShowSwitch(false),
                Dialogs.On<dlgSwitch>(f =>
                {
                    // With an unconnected Comms, the device read button is disabled.
                    Assert.False(Dialogs.Get<Button>(f, "cmdDeviceRead").Enabled);
                    // After the duplicate command, the final check finds profile 4 holding the
                    // same 0x0B.
                    Dialogs.Get<ToolStripMenuItem>(f, "mnuSwitchDupTargets").PerformClick();
                    Dialogs.Click(Dialogs.Get<SwitchControl>(f, "switchProfile1"), "cmdAdvanced");
                }),
                Dialogs.On<dlgSwitchAdvanced>(f =>
                {
                    Dialogs.Get<NumericUpDown[]>(f, "m_Timing")[0].Value = 9;                 // debounce
                    ((Button)f.AcceptButton).PerformClick();
                }),
                Dialogs.On<dlgSwitch>(f => Dialogs.Click(Dialogs.Get<SwitchControl>(f, "switchProfile1"), "cmdSequence")),
                Dialogs.On<dlgSequence>(f =>
                {
                    // Row 1 of the action grid is user sequence 1, as the check of
                    // UserSequences[1] below shows.
                    Dialogs.Get<ucSequenceAction[,]>(f, "m_Actions")[1, 0].Prime(0x10);       // scene 0
                    Dialogs.Get<NumericUpDown[,]>(f, "m_Delays")[1, 0].Value = 4;
                    ((Button)f.AcceptButton).PerformClick();
                }),
                Dialogs.On<dlgSwitch>(f => Dialogs.Click(f, "cmdOK")));

            CyvetiaSwitchECD saved = (CyvetiaSwitchECD)line.GetECGs(0, true);
            Assert.Equal(9, saved.SwitchTiming.Debounce);
            byte a1, d1, a2, d2, a3;
            saved.UserSequences[1].GetSeqence(out a1, out d1, out a2, out d2, out a3);
            Assert.Equal(new byte[] { 0x10, 4 }, new[] { a1, d1 });
            Assert.Equal(0x0B, saved.Profiles[3].SwitchTargets[1].Target);
            // The serial comes from Dialogs.Main, so an offline save takes it from SensorMain.
            Assert.Equal(10501u, saved.SerialNumber);
        }

        [Fact]
        public void OKWritesTheEditedSensorProfileAndItsLightLevelToTheDeviceAndTheLine()
        {
            using (LineControllerStub stub = new LineControllerStub("127.0.0.2", 1, 1, "--enhanced", "sensor"))
            {
                Comms comms = Connect(stub);
                ECGs line = new ECGs();
                Dialogs.Run(() => Dialogs.Main(comms, line, 0x206).ShowSensor(),
                    Dialogs.On<dlgSensor>(f =>
                    {
                        SensorControl pir = Dialogs.Get<SensorControl[]>(f, "m_Pir")[0];
                        // The test reads back 2 both as the device's detection action and as the
                        // record's sensor_on_mode.
                        UIHelper.SetTagIndex(Dialogs.Get<ComboBox>(pir, "cbSensorOnMode"), 2);  // ARC level
                        Dialogs.Get<NumericUpDown>(pir, "numSensorOnLevel").Value = 200;
                        // A group target at address index 2 gives 0x85, that is (2 << 1) | 0x81.
                        Dialogs.Get<ComboBox>(pir, "cbSensorTarget1").SelectedIndex = 1;
                        Dialogs.Get<ComboBox>(pir, "cbSensorTargetAddr1").SelectedIndex = 2;
                        PeControl pe = Dialogs.Get<PeControl[]>(f, "m_Pe")[0];
                        // Enabling the PE with a 500 lux target shows as device mode 1 and a
                        // record target of 500.
                        pe.PEEnabled = true;
                        pe.PESet(500);
                        Dialogs.Click(f, "cmdOK");
                    }));

                byte t1 = 0, t2 = 0, t3 = 0, t4 = 0;
                comms.SensorTargetsRead(0, 0, true, ref t1, ref t2, ref t3, ref t4);
                Assert.Equal(0x85, t1);
                Assert.Equal(2, comms.SensorDetectionActionRead(0, true, 0));
                Assert.Equal(200, comms.SensorOnLevelRead(0, true, 0));
                Assert.Equal(1, comms.SensorModeRead(0, true, 0));                         // presence, PE on
                float lux;
                comms.SensorPELuxTargeRead(0, 0, 1000, out lux);
                Assert.InRange(lux, 499f, 501f);

                CyvetiaSensorECD saved = (CyvetiaSensorECD)line.GetECGs(0, true);
                Assert.Equal(DeviceCode.DALI_CYVETIA_SENSOR, saved.DeviceType);
                Assert.Equal(2, saved.Profiles[0].sensor_on_mode);
                Assert.Equal(0x85, saved.Profiles[0].SensorTargets[0].Target);
                Assert.Equal(500f, saved.Profiles[0].sensor_target_lux_hb);
                comms.Disconnect();
            }
        }

        [Fact]
        public void ReadOfANeverWrittenPIRAndSensorReadsAllProfilesAndOKWritesWhatTheEditorShows()
        {
            // Never written, a profile holds detection mode 0 (Disabled: on-mode "No action", 4)
            // and on-mode 0, which no entry of the list holds. Profile 4 is written beforehand:
            // presence (ignoring the light level) with on-mode 2, ARC level.
            using (LineControllerStub stub = new LineControllerStub("127.0.0.2", 1, 1, "--enhanced", "pir,sensor"))
            {
                Comms comms = Connect(stub);
                foreach (byte address in new byte[] { 0, 1 })
                {
                    // Profile index 3 is written beforehand; profiles 0 to 2 stay as never
                    // written.
                    comms.SensorModeWrite(address, true, 3, 2);
                    comms.SensorMotionTurnOnWrite(address, 0x08);
                    comms.SensorDetectionActionWrite(address, true, 3, 2);
                    SensorMain main = Dialogs.Main(comms, new ECGs(), 0x206);
                    main.ShortAddress = address;
                    // One branch is cast because method groups have no type of their own, so the
                    // conditional operator needs a delegate type to work with.
                    Dialogs.Run(address == 0 ? (Action)main.ShowPIR : main.ShowSensor,
                        Dialogs.On<SensorDialog>(f => Dialogs.Click(f, "cmdRead")),
                        Dialogs.On<SensorDialog>(f =>
                        {
                            Assert.Equal(SwitchConst.TEXT_CONFIG_DEVICE_ORIGINAL, Dialogs.Get<Label>(f, "txtSource").Text);
                            SensorControl[] pir = Dialogs.Get<SensorControl[]>(f, "m_Pir");
                            Assert.Equal(new byte[] { 4, 4, 4, 2 }, pir.Select(p => UIHelper.GetTagValue(Dialogs.Get<ComboBox>(p, "cbSensorOnMode"), 0)));
                            Dialogs.Get<ComboBox>(pir[0], "cbSensorTarget1").SelectedIndex = 2;
                            Dialogs.Click(f, "cmdOK");
                        }));
                    // OK wrote the 4 the editor showed for profile 0, not the device's 0, while
                    // profile 3 kept its 2.
                    Assert.Equal(4, comms.SensorDetectionActionRead(address, true, 0));
                    Assert.Equal(2, comms.SensorDetectionActionRead(address, true, 3));
                }
                comms.Disconnect();
            }
        }

        [Fact]
        public void TheLightLevelEditorReadsTheLiveLuxAndWritesItsOwnTargets()
        {
            using (LineControllerStub stub = new LineControllerStub("127.0.0.2", 1, 1, "--enhanced", "pe"))
            {
                Comms comms = Connect(stub);
                ECGs line = new ECGs();
                CyvetiaPEECD stored = new CyvetiaPEECD(0, true);
                stored.Profiles[0].sensor_target_lux_hb = 40000;                             // beyond the editor's 32000
                line.AddECGs(stored);
                Dialogs.Run(() => Dialogs.Main(comms, line, 0x206).ShowPe(),
                    Dialogs.On<DlgPe>(f =>
                    {
                        PeControl pe = Dialogs.Get<PeControl[]>(f, "m_Pe")[0];
                        Assert.Equal(32000, (int)Dialogs.Get<NumericUpDown>(pe, "numLux").Value);
                        pe.PEEnabled = true;
                        Dialogs.Get<Button>(pe, "cmdUseCurrent").PerformClick();                // "Read Lux level"
                        // The stub reports 125 lux as the live reading, and the record ends up
                        // with that same value.
                        Assert.Equal(125, (int)Dialogs.Get<NumericUpDown>(pe, "numLux").Value);
                        Dialogs.Get<ComboBox>(pe, "cbPETarget1").SelectedIndex = 2;
                        Dialogs.Get<ComboBox>(pe, "cbPETargetAddr1").SelectedIndex = 5;
                        Dialogs.Click(f, "cmdOK");
                    }));

                byte t1 = 0, t2 = 0, t3 = 0, t4 = 0;
                comms.SensorTargetsRead(0, 0, true, ref t1, ref t2, ref t3, ref t4);
                // Type index 2 with address index 5 gives 0x0B, the value the offline switch test
                // uses for address 5.
                Assert.Equal(0x0B, t1);
                Assert.Equal(3, comms.SensorModeRead(0, true, 0));                         // PE enabled

                CyvetiaPEECD saved = (CyvetiaPEECD)line.GetECGs(0, true);
                Assert.Equal(0x0B, saved.Profiles[0].PETargets[0].Target);
                Assert.Equal(125, (int)saved.Profiles[0].sensor_target_lux_hb);
                comms.Disconnect();
            }
        }

        [Fact]
        public void OfflineThePIREditorSavesAnAbsenceProfileToTheLineRecord()
        {
            ECGs line = new ECGs();
            Dialogs.Run(() => Dialogs.Main(new Comms(), line, 0x206).ShowPIR(),
                Dialogs.On<dlgPIR>(f =>
                {
                    Assert.False(Dialogs.Get<Button>(f, "cmdRead").Enabled);
                    SensorControl pir = Dialogs.Get<SensorControl[]>(f, "m_Pir")[1];
                    Dialogs.Get<ComboBox>(pir, "cbDetectionMode").SelectedIndex = 1;          // absence
                    Dialogs.Get<ComboBox>(pir, "cbSensorTarget1").SelectedIndex = 2;
                    // Type index 2 with address index 7 gives 0x0F, where address 5 gave 0x0B.
                    Dialogs.Get<ComboBox>(pir, "cbSensorTargetAddr1").SelectedIndex = 7;
                    Dialogs.Click(f, "cmdOK");
                }));

            CyvetiaSensorECD saved = (CyvetiaSensorECD)line.GetECGs(0, true);
            // The record class is CyvetiaSensorECD, but ShowPIR saves it with the PIR device type.
            Assert.Equal(DeviceCode.DALI_CYVETIA_PIR, saved.DeviceType);
            Assert.Equal(0x0F, saved.Profiles[1].SensorTargets[0].Target);
            Assert.Equal(1, saved.Profiles[1].sensor_listen_off_mode);                      // absence: no action on Off
            Assert.Equal(0, saved.sensor_motion_on & 0x02);                               // no ON with motion
            Assert.Equal(2, saved.Profiles[1].sensor_mode);                                 // no PE: ignored
        }

        [Fact]
        public void StatusShowsTheSensorsStatusBits()
        {
            dlgStatus status = new dlgStatus();
            // 0x21 has bits 0 and 5 set, and exactly two of the four boxes come out checked.
            status.Prime(0x21, 0);
            Assert.True(Dialogs.Get<CheckBox>(status, "chkTargetsOn").Checked);
            Assert.False(Dialogs.Get<CheckBox>(status, "chkMode").Checked);
            Assert.True(Dialogs.Get<CheckBox>(status, "chkLuxDetection").Checked);
            Assert.False(Dialogs.Get<CheckBox>(status, "chkInhibit").Checked);
        }
    }
}
