/*
 * Feeds replies built by ManagerForm.Reply to frmMain's ParseWhoAreYou and reads the single list
 * row it adds. The fixed part of the reply is always read. The bytes after the version are read
 * field by field, and the firmware version decides which fields. Fields that are not read keep
 * defaults. The alarm field and the status byte decide the row's colour and its Run/Stop and
 * ON/OFF texts.
 */
using System.Drawing;
using System.Windows.Forms;
using BMDALI_Manager;
using Xunit;

namespace DALI.Tests.BMDALIManager
{
    public class ReplyParserTests
    {
        /// <summary>
        /// Each reply is parsed by its own new form, so the row under test is always Items[0].
        /// </summary>
        static ListViewItem Parse(string reply)
        {
            using (frmMain form = new frmMain())
            {
                form.Call("ParseWhoAreYou", reply);
                return form.List().Items[0];
            }
        }

        /// <summary>
        /// Copies the row's cell texts in column order, so a whole row can be compared with one
        /// expected array.
        /// </summary>
        static string[] Row(ListViewItem item)
        {
            string[] row = new string[item.SubItems.Count];
            for (int i = 0; i < row.Length; i++)
            {
                row[i] = item.SubItems[i].Text;
            }
            return row;
        }

        [Fact]
        public void OldFirmwareReplyGivesTheFixedFieldsAndDefaultsForTheVersionedOnes()
        {
            // Below version 2043 the bytes after the version are not read.
            ListViewItem item = Parse(ManagerForm.Reply("000", 0x06, 2042, "78027F0000050A"));

            // The versioned columns show defaults even though the tail carries values: level 0,
            // UDP flags 00, delay 32, both addresses zero and NV delay 0A.
            Assert.Equal(new[] { "BM2660-DALI", "2042", "Run", "0004A3000001", "127.000.000.002", "255.255.255.000",
                "1001", "SITE1", "7", "Hall", "Floor 2", "0", "Lights A", "Lights B", "ON", "06",
                "000.000.000.000", "00", "32", "000.000.000.000", "0A" }, Row(item));
            Assert.NotEqual(Color.Red, item.ForeColor);
        }

        [Theory]
        [InlineData(2043, "FF05", "234", "05", "000.000.000.000", "32", "000.000.000.000", "0A")]
        [InlineData(2698, "78027F0000050A", "100", "02", "127.000.000.005", "0F", "000.000.000.000", "0A")]
        [InlineData(2700, "78067F0000053C7F0000061E", "100", "06", "127.000.000.005", "3C", "127.000.000.006", "1E")]
        public void EachFirmwareVersionAddsItsFields(int version, string tail, string level, string udp,
            string gateway, string delay, string dataTarget, string nvDelay)
        {
            // From 2043: level (less 20, at most 234) and UDP flags; from 2698: the first address and
            // the delay (shown as at least 15); from 2700: the second address and the NV delay.
            string[] row = Row(Parse(ManagerForm.Reply("000", 0x02, version, tail)));

            // Worked cases: at 2043, FF is 255 and less 20 gives 235, which is capped to 234. At
            // 2698, 78 is 120 and less 20 gives 100, and delay 0A (10) is raised to 0F (15). At
            // 2700, delay 3C (60) is kept as it is.
            Assert.Equal(new[] { level, udp, gateway, delay, dataTarget, nvDelay },
                new[] { row[11], row[17], row[16], row[18], row[19], row[20] });
        }

        [Fact]
        public void TruncatedVersionedBlockZeroesOnlyTheLevel()
        {
            // A 2700 reply whose tail stops inside the first address: the level is zeroed instead
            // of 100, the UDP flags 02 are kept, and the address and delay keep their defaults.
            string[] row = Row(Parse(ManagerForm.Reply("000", 0x02, 2700, "7802" + "7F00")));

            Assert.Equal(new[] { "0", "02", "000.000.000.000", "32" }, new[] { row[11], row[17], row[16], row[18] });
        }

        [Fact]
        public void ControllerInAlarmShowsRed()
        {
            // Alarm field "012" instead of "000", with status byte 00 instead of the 02 or 06 used
            // elsewhere.
            ListViewItem item = Parse(ManagerForm.Reply("012", 0x00, 2700, "78067F0000053C7F0000061E"));

            Assert.Equal(Color.Red, item.ForeColor);
            Assert.Equal(new[] { "Stop", "OFF" }, new[] { item.SubItems[2].Text, item.SubItems[14].Text });
        }
    }
}
