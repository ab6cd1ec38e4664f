/*
 * Checks two things on a new frmMain: edit panel text boxes cut back values out of range as they
 * are set, and a column click sorts the module list.
 */
using System.Windows.Forms;
using BMDALI_Manager;
using Xunit;

namespace DALI.Tests.BMDALIManager
{
    public class EditPanelTests
    {
        [Fact]
        public void OctetsOver255AndPanelIdsOutside1To999AreCutBack()
        {
            using (frmMain form = new frmMain())
            {
                TextBox ip = form.Get<TextBox>("txtIP1");
                TextBox mask = form.Get<TextBox>("txtMask4");
                TextBox id = form.Get<TextBox>("txtPanelID");

                // Out-of-range values lose their last character: 256 becomes 25 and 1000 becomes
                // 100, while 255 in a mask octet is kept as it is.
                ip.Text = "256";
                mask.Text = "255";
                id.Text = "1000";
                Assert.Equal(new[] { "25", "255", "100" }, new[] { ip.Text, mask.Text, id.Text });

                // Zero is below the panel ID range and "x" is not a digit; both are cleared to
                // empty rather than shortened.
                id.Text = "0";
                ip.Text = "x";
                Assert.Equal(new[] { "", "" }, new[] { id.Text, ip.Text });
            }
        }

        [Fact]
        public void ClickingAColumnSortsTheRowsByItsText()
        {
            using (frmMain form = new frmMain())
            {
                form.Show();
                form.Call("ParseWhoAreYou", ManagerForm.Reply("000", 0x02, 2700, "78067F0000053C7F0000061E"));
                form.Call("ParseWhoAreYou", ManagerForm.Reply("000", 0x02, 2042, ""));

                // Column 1 holds the version. The replies were listed as 2700 then 2042, so
                // sorting by text reverses them.
                form.Call("lvModules_ColumnClick", form.List(), new ColumnClickEventArgs(1));

                Assert.Equal(new[] { "2042", "2700" }, new[] { form.List().Items[0].SubItems[1].Text, form.List().Items[1].SubItems[1].Text });
            }
        }
    }
}
