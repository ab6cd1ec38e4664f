/*
 * Edits one stored setting: cboFlags picks the command type, and the CmdRoot subclass from GetRoot
 * fills cboCommands and converts between its position and the value byte, while numARC replaces
 * the list for type 1. Prime loads a flags, type and value triple into the controls, and the two
 * Extract methods read them back as bytes or as a framed text command. Changing cboFlags refills
 * cboCommands, so the type must be selected before a value position is set.
 */
using System;
using System.Windows.Forms;



namespace SettingEdit
{
    public partial class SettingsEdit : UserControl
    {
        /// <summary>
        /// Condition bits packed into the flags byte; Prime tests them, and Extract sets the same
        /// bit values as literals.
        /// </summary>
        public byte DALICOMMAND_ENABLED = 0x08;
        public byte DALICOMMAND_IF_ON = 0x04;
        public byte DALICOMMAND_IF_OFF = 0x02;
        public byte DALICOMMAND_IF_UNOCC = 0x01;

        /// <summary>
        /// Type number parsed from the selected cboFlags label on each selection change.
        /// </summary>
        byte m_Flags;

        public int ControllerID;
        public int GroupID;

        public SettingsEdit()
        {
            InitializeComponent();

            cboCommands.SelectedIndex = 0;
            // Moving cboFlags from no selection to 0 fires the change handler, which rebuilds
            // cboCommands as the DALI command list.
            cboFlags.SelectedIndex = 0;
        }
        public void Prime(byte Flags, byte nType, byte nValue)
        {
            // Without the enabled bit, type and value are reset to 0, which shows DALI "Off".
            if ((Flags & 0x08) != 0x08)
            {
                nType = 0x00;
                nValue = 0x00;
            }
            CmdRoot ceBase = GetRoot(nType);
            // Selecting the type fires cboFlags_SelectedIndexChanged when the position changes,
            // refilling cboCommands for this type before the value position is set below.
            cboFlags.SelectedIndex = ceBase.GetIndex();

            int nSetValue = ceBase.SetValue(nValue);
            if (cboFlags.SelectedIndex == 0x01)         // ARC is special
            {
                numARC.Value = nSetValue;
            }
            else
            {
                cboCommands.SelectedIndex = nSetValue;
            }

            chkEnabled.Checked = (Flags & DALICOMMAND_ENABLED) > 0x00;
            chkON.Checked = (Flags & DALICOMMAND_IF_ON) > 0x00;
            chkOff.Checked = (Flags & DALICOMMAND_IF_OFF) > 0x00;
            chkUnoccupied.Checked = (Flags & DALICOMMAND_IF_UNOCC) > 0x00;
        }
        public string Extract(int nControllerID, int nGroupID)
        {
            string strRet = string.Empty;
            byte bytFlags;
            byte bytCmd;
            byte bytValue;
            Extract(out bytFlags, out bytCmd, out bytValue);
            // Sets the high bit, so type 0 goes out as 0x80 and type 14 as 0x8E; the flags byte is
            // not part of the string.
            bytCmd |= 0x80;                   // Let the host know this is a command
            // Example: controller 5, group 12, type 0 with "Scene 00" (value 16) gives
            // "$005015007012801000*"; numbers up to 999 keep three digits.
            strRet = "$" + nControllerID.ToString("000");
            strRet += "015007";
            strRet += nGroupID.ToString("000");
            strRet += bytCmd.ToString("X2");
            strRet += bytValue.ToString("X2");
            strRet += "00*";

            return strRet;
        }
        public void Extract(out byte Flags, out byte bytCmd, out byte bytValue)
        {
            // The type comes from the two-digit prefix of the type label, e.g. "11:ENHANCED
            // SWITCH" gives 11.
            bytCmd = byte.Parse(cboFlags.Text.Substring(0, 0x02));
            CmdRoot ceBase = GetRoot(bytCmd);
            // GetRoot attached cboFlags; this points the helper at cboCommands so Extract reads
            // the value list, not the type list.
            ceBase.SetCombo(cboCommands);
     
            if (bytCmd == 0x01)      // ARC is special
            {
                // numARC allows 0 to 255, so the cast to byte cannot overflow.
                bytValue = (byte) numARC.Value;
            }
            else
            {
                bytValue = ceBase.Extract();
            }
            
            Flags = 0x00;
            if (chkEnabled.Checked)
            {
                Flags |= 0x08;
            }
            if (chkON.Checked)
            {
                Flags |= 0x04;
            }
            if (chkOff.Checked)
            {
                Flags |= 0x02;
            }
            if (chkUnoccupied.Checked)
            {
                Flags |= 0x01;
            }
        }
        /// <summary>
        /// Type 0 shows the command list and any other value shows numARC; both sit at the same
        /// place in the group box, so only one is visible.
        /// </summary>
        private void SetValues(int Type)
        {
            if (Type == 0)
            {
                numARC.Visible = false;
                cboCommands.Visible = true;
            }
            else
            {
                numARC.Visible = true;
                cboCommands.Visible = false;
            }
         }
        private void cboFlags_Click(object sender, EventArgs e)
        {
        }
        private CmdRoot GetRoot (byte Flags)
        {
            CmdRoot root = null;

            // Only the low four bits select the class, so 0x81 also gives DaliArc; 15 matches no
            // case, leaving root null so the SetCombo call below throws.
            switch (Flags & 0x0f)
            {
                case 0x00:                                  // DALI Commands
                root = new DaliCmd();
                break;

            case 0x01:                                      // DALI Arc Value
                root = new DaliArc();
                break;

            case 0x02:                                      // Sequences
                root = new Sequences();
                break;

                    
            case 0x03:                                      // Step Commands
                root = new SeqStep();
                break;

                case 0x04:                                  // Emergency Light
                   root = new Emergency();
                   break;

                case 0x05:                                  // Lists
                   root = new DaliLists();
                   break;
                    
                case 0x06:                                  // Profiles
                   root = new Profiles();
                   break;

                case 0x07:                                  // IO Commands
                    root = new DaliIOControl();
                    break;

                case 0x08:
                    root = new Guard();
                    break;

                case 0x09:
                    root = new CancelOverride();
                    break;

                case 10:
                        root = new ExternalTimer();
                    break;

                case 11:
                        root = new   EnhancedSwitch();
                    break;

                case 12:
                        root = new EnhancedSequence();
                    break;

                case 13:
                        root = new EnhancedProfile();
                    break;

                  case 14:
                        root = new EnhancedExtended();
                        break;
            }

            root.SetCombo(cboFlags);

            return root;
        }

        private void cboFlags_SelectedIndexChanged(object sender, EventArgs e)
        {
            CmdRoot ceRoot = null;
            m_Flags = byte.Parse(cboFlags.Text.Substring(0, 2));
            ceRoot = GetRoot(m_Flags);

            if (m_Flags == 0x01)
            {
                SetValues(0x01);        // ARC
            }
            else
            { 
                SetValues(0);           // DALI Command
            }

            if (ceRoot != null)
            {
                // Refills cboCommands with this type's list and selects position 0; for ARC the
                // list is filled but stays hidden behind numARC.
                ceRoot.PrimeCBO(cboCommands);
            }
        }

    }
}
