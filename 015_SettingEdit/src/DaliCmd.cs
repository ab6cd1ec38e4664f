/*
 * Lists DALI commands for type 0 and maps between list position and command byte. The seven basic
 * commands keep their position, while the sixteen scenes are shifted up by nine, so the bytes 7 to
 * 15 are never produced.
 */
using System.Windows.Forms;

namespace SettingEdit
{
    class DaliCmd : CmdRoot
    {
        public DaliCmd()
        { 
        }

        public override byte GetIndex()
        {
            return 0;
        }
        public override void PrimeCBO(ComboBox cbo)
        {
            cbo.Items.Clear();
            cbo.Items.Add("Off");
            cbo.Items.Add("Up");
            cbo.Items.Add("Down");
            cbo.Items.Add("Step up");
            cbo.Items.Add("Step down");
            cbo.Items.Add("Max");
            cbo.Items.Add("Min");
            cbo.Items.Add("Scene 00");
            cbo.Items.Add("Scene 01");
            cbo.Items.Add("Scene 02");
            cbo.Items.Add("Scene 03");
            cbo.Items.Add("Scene 04");
            cbo.Items.Add("Scene 05");
            cbo.Items.Add("Scene 06");
            cbo.Items.Add("Scene 07");
            cbo.Items.Add("Scene 08");
            cbo.Items.Add("Scene 09");
            cbo.Items.Add("Scene 10");
            cbo.Items.Add("Scene 11");
            cbo.Items.Add("Scene 12");
            cbo.Items.Add("Scene 13");
            cbo.Items.Add("Scene 14");
            cbo.Items.Add("Scene 15");

            cbo.SelectedIndex = 0;
            m_cbo = cbo;
        }
        public override byte Extract()
        {
            byte bytReturn = (byte)this.m_cbo.SelectedIndex;
            // Positions above 6 are scenes: "Scene 00" at position 7 becomes 16 and "Scene 15" at
            // position 22 becomes 31.
            if (bytReturn > 6)
                bytReturn += 9;

            return bytReturn;
        }

        public override int SetValue(byte btCmd)
        {
            int nValue = 0;
            // Reverses Extract: 16 maps back to position 7 and 31 to 22; a byte from 7 to 15 gives
            // a negative position.
            if (btCmd < 0x07)
            {
                nValue = (int)btCmd;
            }
            else
            {
                nValue = (int)btCmd - 9;
            }

            return nValue;

        }

    }

}
