/*
 * Unit tests for three libraries: SettingsEdit's encoding of group commands, saving and loading a
 * line file through ECGs, and ECDSupport finding a group's switch in a line file in the data
 * folder. LineFiles builds the one line that both file tests save: a switch at 5 that controls
 * group 3, and a sensor at 9.
 */
using System;
using System.IO;
using Dali.Common;
using RenleLio;
using SettingEdit;
using WizardXML;
using Xunit;

namespace DALI.Tests
{
    public class SettingEditTests
    {
        [Fact]
        public void ExtractBuildsTheGroupCommandForADaliCommandAndAnArcLevel()
        {
            // The two enabled results for 5 and 12 are the exact strings the viewer tests call
            // Scene and AllOn.
            SettingsEdit edit = new SettingsEdit();
            edit.Prime(0x08, 0x00, 16);                 // enabled, DALI command "Scene 00"
            Assert.Equal("$005015007012801000*", edit.Extract(5, 12));

            edit.Prime(0x08, 0x01, 0x40);               // enabled, arc level 64
            Assert.Equal("$005015007012814000*", edit.Extract(5, 12));

            edit.Prime(0x00, 0x01, 0x40);               // disabled: DALI "Off"
            Assert.Equal("$001015007002800000*", edit.Extract(1, 2));
        }
    }

    public static class LineFiles
    {
        /// <summary>A line with a switch at 5 that switches group 3 on through its first user sequence, and a sensor at 9.</summary>
        public static ECGs LineWithSwitchAndSensor()
        {
            ECGs line = new ECGs();
            CyvetiaSwitchECD sw = new CyvetiaSwitchECD(5, true);
            // (3 << 1) | 0x81 is 0x87, the value SensorEditJobsTests expects for a target of group
            // 3.
            sw.Profiles[0].SwitchTargets[1].Target = (byte)((3 << 1) | 0x81);
            sw.Profiles[0].Actions[0].Action = 0x90;
            sw.UserSequences[0].SetSeqence(0, 0, 0xe9, 0, 0xea);
            line.AddECGs(sw);
            line.AddECGs(new CyvetiaSensorECD(9, true));
            return line;
        }
    }

    public class RenleLioTests
    {
        [Fact]
        public void SavedLineLoadsBackAndFindsTheControllingSwitch()
        {
            // The temp file name is fixed, so each run overwrites the previous file.
            string file = Path.Combine(Path.GetTempPath(), "renlelio-line.xml");
            ECGs line = new ECGs();
            // The line written is the argument, a freshly built one, not the empty ECGs the method
            // is called on.
            line.PageHomeSave(LineFiles.LineWithSwitchAndSensor(), file);

            ECGs loaded;
            Assert.True(line.PageHomeLoad(file, out loaded));
            Assert.IsType<CyvetiaSwitchECD>(loaded.GetECGs(5, true));
            Assert.IsType<CyvetiaSensorECD>(loaded.GetECGs(9, true));

            // Group 3 is the group named in the switch's target; group 4 has no switch controlling
            // it.
            FoundSeq found = loaded.FindControllingSwitch(3);
            Assert.True(found.IsFound);
            Assert.Equal(5, found.ShortAddress);
            Assert.Equal(0, found.SeqID);
            Assert.False(loaded.FindControllingSwitch(4).IsFound);

            // A save that cannot be written tells its caller, which shows the message.
            Assert.Throws<DirectoryNotFoundException>(() => line.PageHomeSave(loaded, "/nonexistent/line.xml"));
        }

        [Fact]
        public void MissingFileGivesNoLine()
        {
            ECGs loaded;
            // A missing file makes the load return false with out set to null, rather than throw.
            Assert.False(new ECGs().PageHomeLoad("/nonexistent/line.xml", out loaded));
            Assert.Null(loaded);
        }
    }

    public class WizardXMLTests
    {
        [Fact]
        public void FindsTheSwitchOfAGroupInTheLineFileOfTheDataFolder()
        {
            // The line file goes into the folder ECDSupport reads, named after the controller's
            // address.
            string folder = DaliHelper.GetAccessDbFolder();
            Directory.CreateDirectory(folder);
            new ECGs().PageHomeSave(LineFiles.LineWithSwitchAndSensor(), Path.Combine(folder, "127.0.0.9B.XML"));

            ECDSupport support = new ECDSupport();
            // Loop 1 selects the file ending in B.XML written above.
            Assert.True(support.LoadXML("127.0.0.9", 1));
            Assert.Equal(5, support.FindControllingSwitch("127.0.0.9", 1, 4));     // group numbers are one-based
            // Group 5 is internal group 4, which has no switch; 255 means nothing was found.
            Assert.Equal(255, support.FindControllingSwitch("127.0.0.9", 1, 5));
            Assert.Equal(255, support.FindControllingSwitch("127.0.0.9", 0, 4));   // no file for loop A
        }
    }
}
