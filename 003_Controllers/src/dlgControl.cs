using System;
using System.Windows.Forms;

namespace Controllers
{
    /// <summary>
    /// Advanced control of a group of a controller: a DALI command or an arc level. OK leaves
    /// the controller's group command in sCommand: "$", controller (3 digits), "015007", group
    /// (3 digits), "80" and the DALI command or "81" and the arc level (2 hex digits), "00*".
    /// </summary>
    public class dlgControl : dlgBase
    {
        /// <summary>The DALI commands offered, by their number.</summary>
        private static readonly string[] Commands = { "0 Off", "1 Up", "2 Down", "3 Step up", "4 Step down", "5 Recall max level", "6 Recall min level", "7 Step down and off", "8 On and step up" };

        public int nController;
        /// <summary>The controller's group, 1-128 (line B's groups are 65-128).</summary>
        public int nGroup;
        public string sCommand;

        private RadioButton rbCommand;
        private ComboBox cboCommand;
        private RadioButton rbLevel;
        private NumericUpDown nudLevel;

        public dlgControl()
        {
            rbCommand = AddRow(null, new RadioButton { Text = "DALI command", Checked = true });
            cboCommand = AddRow("Command:", new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
            cboCommand.Items.AddRange(Commands);
            for (int nScene = 0; nScene < 16; nScene++)
                cboCommand.Items.Add((16 + nScene) + " Go to scene " + nScene);
            cboCommand.SelectedIndex = 0;
            rbLevel = AddRow(null, new RadioButton { Text = "Arc level" });
            nudLevel = AddRow("Level (0-254):", new NumericUpDown { Maximum = 254 });
            AddButtons();
            cmdOK.Click += delegate { sCommand = BuildCommand(); };
            Load += delegate { Text = "Control controller " + nController + ", group " + nGroup; };
        }

        private string BuildCommand()
        {
            byte nValue;
            string sType;
            if (rbLevel.Checked)
            {
                sType = "81";
                nValue = (byte)nudLevel.Value;
            }
            else
            {
                sType = "80";
                nValue = byte.Parse(((string)cboCommand.SelectedItem).Split(' ')[0]);
            }
            return "$" + nController.ToString("000") + "015007" + nGroup.ToString("000") + sType + nValue.ToString("X2") + "00*";
        }
    }
}
