using System.Windows.Forms;
using SensorEdit;
using Xunit;

namespace DALI.Tests
{
    /// <summary>The encodings the editors' device writes rest on (UIHelper through the profile controls).</summary>
    public class SensorEditRulesTests
    {
        [Theory]
        [InlineData(0xFF, 0xFF)]        // broadcast
        [InlineData(0xFE, 0xFF)]        // broadcast, direct: sent back as a command
        [InlineData(0x87, 0x87)]        // group 3
        [InlineData(0x86, 0x87)]        // group 3, direct
        [InlineData(0x0B, 0x0B)]        // address 5
        [InlineData(0x7F, 0x7F)]        // address 63
        [InlineData(0x00, 0x00)]        // empty: disabled
        public void ATargetByteShownInASwitchProfileIsWrittenBackAsACommandTarget(byte target, byte written)
        {
            SwitchControl profile = new SwitchControl();
            profile.SwitchTargetsSet(target, 0x81, 0, 0);
            byte t1, t2, t3, t4;
            profile.SwitchTargetsGet(out t1, out t2, out t3, out t4);
            Assert.Equal(written, t1);
            Assert.Equal(0x81, t2);                     // group 0
        }

        [Fact]
        public void AnActionNoEntryHoldsIsKeptAsACustomValueExceptInTheToggleDeviceTypeList()
        {
            SwitchControl profile = new SwitchControl();
            profile.SwitchConfigSet(0, 0, 0, 1);                    // action switch: the full command list
            profile.SwitchActionsSet(0x10, 0x42, 0xFF, 0x05);
            byte a1, a2, a3, a4;
            profile.SwitchActionsGet(out a1, out a2, out a3, out a4);
            Assert.Equal(new byte[] { 0x10, 0x42, 0xFF, 0x05 }, new[] { a1, a2, a3, a4 });
            Assert.Equal("Custom", Dialogs.Get<ComboBox>(profile, "cbAction2").Text);

            profile.SwitchConfigSet(1, 0, 0, 1);                    // toggle: actions 3 and 4 are device types
            profile.SwitchActionsSet(0x05, 0x00, 0x42, 0x06);
            profile.SwitchActionsGet(out a1, out a2, out a3, out a4);
            Assert.Equal(new byte[] { 0x05, 0x00, 0xFF, 0x06 }, new[] { a1, a2, a3, a4 });
        }

        [Fact]
        public void TheSwitchConfigPacksTheSequenceFlagsAndScalesTheLedBrightnessFromVersion261()
        {
            SwitchControl profile = new SwitchControl();
            profile.VersionNumber = 261;
            profile.SwitchConfigSet(2, 0x85, 120, 1);
            byte type, advanced, brightness, led;
            profile.SwitchConfigGet(out type, out advanced, out brightness, out led);
            Assert.Equal(new byte[] { 2, 0x85, 120, 1 }, new[] { type, advanced, brightness, led });

            profile.SwitchConfigSet(2, 0, 255, 1);                   // shown as 20 of 20, written as full
            profile.SwitchConfigGet(out type, out advanced, out brightness, out led);
            Assert.Equal(255, brightness);

            profile.SlaveType = 2;                                  // a rotary slave on switch 1 is always type 8
            profile.SwitchNo = 1;
            profile.SwitchConfigGet(out type, out advanced, out brightness, out led);
            Assert.Equal(8, type);
        }

        [Theory]
        [InlineData(1, 17, 21, 17, 21)]     // presence: idle-off "store in scene 16, 2 min", on mode scene 16
        [InlineData(4, 17, 21, 7, 4)]       // disabled: no action, do not turn off
        public void ASensorProfileGivesBackTheDetectionAndIdleOffCodesItWasPrimedWith(byte mode, byte idleOff, byte onMode, byte idleOffBack, byte onModeBack)
        {
            SensorControl profile = new SensorControl();
            profile.SetEnableMotionOn(0x01);
            profile.SensorConfigPrime(mode, idleOff, onMode, 20, 0xFE, 0, 1, 0);
            byte m, off, on, time, level, advanced, external, warn;
            profile.SensorConfigRead(out m, out off, out on, out time, out level, out advanced, out external, out warn);
            Assert.Equal(new[] { idleOffBack, onModeBack }, new[] { off, on });
            Assert.Equal(mode == 1 ? 2 : 4, m);                     // no light-level part: ignored or disabled
        }
    }
}
