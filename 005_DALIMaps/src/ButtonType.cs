/*
 * Lets a user edit one button's settings: a caption, enabled and visible flags, and one of four
 * action kinds (page, controller, execute, command), each with its own overlapping group box.
 * Choosing a radio button, or setting ButtonStyle, shows and enables only the matching group box.
 * ButtonCommand reads or writes the action as one string whose form depends on which radio is
 * checked; command strings pass through Prime and Extract, which trade values with the
 * SettingsEdit control. Each change handler calls FlagAsDirty, which sets Dirty unless ReadOnly is
 * true. Set ButtonStyle before ButtonCommand, because the setter routes the string by the checked
 * radio.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Net.Sockets;
using System.Windows.Forms;

namespace DALIMaps
{
    public class ButtonType : System.Windows.Forms.UserControl
    {
        #region Designer generated code
        //UserControl overrides dispose to clean up the 
        //component list.
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if( components != null )
                {
                    components.Dispose( );
                }
            }
            base.Dispose( disposing );
        }

        //Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// The four option group boxes all sit at x=328 and overlap. gbCommands starts hidden, and
        /// the other three stay stacked until a style is chosen. All four radio buttons share
        /// rbtypePage_CheckedChanged.
        /// </summary>
        private void InitializeComponent( )
        {
            this.gbButtonType = new System.Windows.Forms.GroupBox();
            this.rbCommand = new System.Windows.Forms.RadioButton();
            this.rbtypeExe = new System.Windows.Forms.RadioButton();
            this.rbtypeController = new System.Windows.Forms.RadioButton();
            this.rbtypePage = new System.Windows.Forms.RadioButton();
            this.txtButtonID = new System.Windows.Forms.Label();
            this.gbPageNumber = new System.Windows.Forms.GroupBox();
            this.cbPagenumber = new System.Windows.Forms.ComboBox();
            this.txtCaption = new System.Windows.Forms.TextBox();
            this.chkEnabled = new System.Windows.Forms.CheckBox();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.chkVisible = new System.Windows.Forms.CheckBox();
            this.gbCommands = new System.Windows.Forms.GroupBox();
            this.seControl = new SettingEdit.SettingsEdit();
            this.cboGlueID = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.cboGateway = new System.Windows.Forms.ComboBox();
            this.gbExecute = new System.Windows.Forms.GroupBox();
            this.txtExecute = new System.Windows.Forms.TextBox();
            this.gbControllers = new System.Windows.Forms.GroupBox();
            this.cmdBrowseController = new System.Windows.Forms.Button();
            this.txtController = new System.Windows.Forms.TextBox();
            this.gbButtonType.SuspendLayout();
            this.gbPageNumber.SuspendLayout();
            this.gbCommands.SuspendLayout();
            this.gbExecute.SuspendLayout();
            this.gbControllers.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbButtonType
            // 
            this.gbButtonType.Controls.Add(this.rbCommand);
            this.gbButtonType.Controls.Add(this.rbtypeExe);
            this.gbButtonType.Controls.Add(this.rbtypeController);
            this.gbButtonType.Controls.Add(this.rbtypePage);
            this.gbButtonType.Location = new System.Drawing.Point(164, 3);
            this.gbButtonType.Name = "gbButtonType";
            this.gbButtonType.Size = new System.Drawing.Size(158, 88);
            this.gbButtonType.TabIndex = 0;
            this.gbButtonType.TabStop = false;
            this.gbButtonType.Text = "ButtonType";
            // 
            // rbCommand
            // 
            this.rbCommand.AutoSize = true;
            this.rbCommand.Location = new System.Drawing.Point(6, 65);
            this.rbCommand.Name = "rbCommand";
            this.rbCommand.Size = new System.Drawing.Size(72, 17);
            this.rbCommand.TabIndex = 5;
            this.rbCommand.TabStop = true;
            this.rbCommand.Text = "Command";
            this.rbCommand.UseVisualStyleBackColor = true;
            this.rbCommand.CheckedChanged += new System.EventHandler(this.rbtypePage_CheckedChanged);
            // 
            // rbtypeExe
            // 
            this.rbtypeExe.AutoSize = true;
            this.rbtypeExe.Location = new System.Drawing.Point(6, 47);
            this.rbtypeExe.Name = "rbtypeExe";
            this.rbtypeExe.Size = new System.Drawing.Size(64, 17);
            this.rbtypeExe.TabIndex = 2;
            this.rbtypeExe.TabStop = true;
            this.rbtypeExe.Text = "Execute";
            this.rbtypeExe.UseVisualStyleBackColor = true;
            this.rbtypeExe.CheckedChanged += new System.EventHandler(this.rbtypePage_CheckedChanged);
            // 
            // rbtypeController
            // 
            this.rbtypeController.AutoSize = true;
            this.rbtypeController.Location = new System.Drawing.Point(6, 30);
            this.rbtypeController.Name = "rbtypeController";
            this.rbtypeController.Size = new System.Drawing.Size(69, 17);
            this.rbtypeController.TabIndex = 1;
            this.rbtypeController.TabStop = true;
            this.rbtypeController.Text = "Controller";
            this.rbtypeController.UseVisualStyleBackColor = true;
            this.rbtypeController.CheckedChanged += new System.EventHandler(this.rbtypePage_CheckedChanged);
            // 
            // rbtypePage
            // 
            this.rbtypePage.AutoSize = true;
            this.rbtypePage.Location = new System.Drawing.Point(6, 14);
            this.rbtypePage.Name = "rbtypePage";
            this.rbtypePage.Size = new System.Drawing.Size(50, 17);
            this.rbtypePage.TabIndex = 0;
            this.rbtypePage.TabStop = true;
            this.rbtypePage.Text = "Page";
            this.rbtypePage.UseVisualStyleBackColor = true;
            this.rbtypePage.CheckedChanged += new System.EventHandler(this.rbtypePage_CheckedChanged);
            // 
            // txtButtonID
            // 
            this.txtButtonID.AutoSize = true;
            this.txtButtonID.Location = new System.Drawing.Point(12, 4);
            this.txtButtonID.Name = "txtButtonID";
            this.txtButtonID.Size = new System.Drawing.Size(53, 13);
            this.txtButtonID.TabIndex = 1;
            this.txtButtonID.Text = "Button 01";
            // 
            // gbPageNumber
            // 
            this.gbPageNumber.Controls.Add(this.cbPagenumber);
            this.gbPageNumber.Location = new System.Drawing.Point(328, 4);
            this.gbPageNumber.Name = "gbPageNumber";
            this.gbPageNumber.Size = new System.Drawing.Size(227, 64);
            this.gbPageNumber.TabIndex = 2;
            this.gbPageNumber.TabStop = false;
            this.gbPageNumber.Text = "Page";
            // 
            // cbPagenumber
            // 
            this.cbPagenumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPagenumber.DropDownWidth = 300;
            this.cbPagenumber.FormattingEnabled = true;
            this.cbPagenumber.Location = new System.Drawing.Point(17, 24);
            this.cbPagenumber.Name = "cbPagenumber";
            this.cbPagenumber.Size = new System.Drawing.Size(204, 21);
            this.cbPagenumber.TabIndex = 0;
            this.cbPagenumber.SelectedIndexChanged += new System.EventHandler(this.cbPagenumber_SelectedIndexChanged);
            // 
            // txtCaption
            // 
            this.txtCaption.Location = new System.Drawing.Point(3, 28);
            this.txtCaption.Name = "txtCaption";
            this.txtCaption.Size = new System.Drawing.Size(155, 20);
            this.txtCaption.TabIndex = 4;
            this.txtCaption.TextChanged += new System.EventHandler(this.txtCaption_TextChanged);
            // 
            // chkEnabled
            // 
            this.chkEnabled.AutoSize = true;
            this.chkEnabled.Location = new System.Drawing.Point(15, 54);
            this.chkEnabled.Name = "chkEnabled";
            this.chkEnabled.Size = new System.Drawing.Size(65, 17);
            this.chkEnabled.TabIndex = 5;
            this.chkEnabled.Text = "Enabled";
            this.chkEnabled.UseVisualStyleBackColor = true;
            this.chkEnabled.Click += new System.EventHandler(this.chkEnabled_Click);
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.DefaultExt = "mdb";
            this.openFileDialog1.FileName = "openFile1";
            // 
            // chkVisible
            // 
            this.chkVisible.AutoSize = true;
            this.chkVisible.Checked = true;
            this.chkVisible.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkVisible.Location = new System.Drawing.Point(81, 54);
            this.chkVisible.Name = "chkVisible";
            this.chkVisible.Size = new System.Drawing.Size(56, 17);
            this.chkVisible.TabIndex = 7;
            this.chkVisible.Text = "Visible";
            this.chkVisible.UseVisualStyleBackColor = true;
            this.chkVisible.Click += new System.EventHandler(this.chkVisible_Click);
            // 
            // gbCommands
            // 
            this.gbCommands.Controls.Add(this.seControl);
            this.gbCommands.Controls.Add(this.cboGlueID);
            this.gbCommands.Controls.Add(this.label1);
            this.gbCommands.Controls.Add(this.cboGateway);
            this.gbCommands.Enabled = false;
            this.gbCommands.Location = new System.Drawing.Point(328, 3);
            this.gbCommands.Name = "gbCommands";
            this.gbCommands.Size = new System.Drawing.Size(633, 88);
            this.gbCommands.TabIndex = 8;
            this.gbCommands.TabStop = false;
            this.gbCommands.Text = "Commands";
            this.gbCommands.Visible = false;
            // 
            // cboGlueID
            // 
            this.cboGlueID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboGlueID.FormattingEnabled = true;
            this.cboGlueID.Location = new System.Drawing.Point(90, 35);
            this.cboGlueID.Name = "cboGlueID";
            this.cboGlueID.Size = new System.Drawing.Size(118, 21);
            this.cboGlueID.TabIndex = 9;
            this.cboGlueID.SelectedIndexChanged += new System.EventHandler(this.cboGlueID_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(16, 19);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(51, 13);
            this.label1.TabIndex = 14;
            this.label1.Text = "Controller";
            // 
            // cboGateway
            // 
            this.cboGateway.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboGateway.FormattingEnabled = true;
            this.cboGateway.Items.AddRange(new object[] {
            "001",
            "002",
            "003",
            "004",
            "005",
            "006"});
            this.cboGateway.Location = new System.Drawing.Point(18, 35);
            this.cboGateway.Name = "cboGateway";
            this.cboGateway.Size = new System.Drawing.Size(66, 21);
            this.cboGateway.TabIndex = 10;
            this.cboGateway.SelectedIndexChanged += new System.EventHandler(this.cboGateway_SelectedIndexChanged);
            // 
            // gbExecute
            // 
            this.gbExecute.Controls.Add(this.txtExecute);
            this.gbExecute.Location = new System.Drawing.Point(328, 3);
            this.gbExecute.Name = "gbExecute";
            this.gbExecute.Size = new System.Drawing.Size(233, 82);
            this.gbExecute.TabIndex = 9;
            this.gbExecute.TabStop = false;
            this.gbExecute.Text = "Execute";
            // 
            // txtExecute
            // 
            this.txtExecute.Location = new System.Drawing.Point(6, 36);
            this.txtExecute.Name = "txtExecute";
            this.txtExecute.Size = new System.Drawing.Size(221, 20);
            this.txtExecute.TabIndex = 0;
            this.txtExecute.TextChanged += new System.EventHandler(this.txtExecute_TextChanged);
            // 
            // gbControllers
            // 
            this.gbControllers.Controls.Add(this.cmdBrowseController);
            this.gbControllers.Controls.Add(this.txtController);
            this.gbControllers.Location = new System.Drawing.Point(328, 4);
            this.gbControllers.Name = "gbControllers";
            this.gbControllers.Size = new System.Drawing.Size(187, 67);
            this.gbControllers.TabIndex = 10;
            this.gbControllers.TabStop = false;
            this.gbControllers.Text = "Controller";
            // 
            // cmdBrowseController
            // 
            this.cmdBrowseController.Location = new System.Drawing.Point(156, 32);
            this.cmdBrowseController.Name = "cmdBrowseController";
            this.cmdBrowseController.Size = new System.Drawing.Size(25, 25);
            this.cmdBrowseController.TabIndex = 1;
            this.cmdBrowseController.Text = "...";
            this.cmdBrowseController.UseVisualStyleBackColor = true;
            this.cmdBrowseController.Click += new System.EventHandler(this.cmdBrowseController_Click_1);
            // 
            // txtController
            // 
            this.txtController.Location = new System.Drawing.Point(6, 35);
            this.txtController.Name = "txtController";
            this.txtController.Size = new System.Drawing.Size(144, 20);
            this.txtController.TabIndex = 0;
            this.txtController.TextChanged += new System.EventHandler(this.txtController_TextChanged);
            // 
            // seControl
            // 
            this.seControl.Location = new System.Drawing.Point(214, 17);
            this.seControl.Name = "seControl";
            this.seControl.Size = new System.Drawing.Size(413, 50);
            this.seControl.TabIndex = 15;
            // 
            // ButtonType
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gbCommands);
            this.Controls.Add(this.gbPageNumber);
            this.Controls.Add(this.chkVisible);
            this.Controls.Add(this.chkEnabled);
            this.Controls.Add(this.gbControllers);
            this.Controls.Add(this.txtCaption);
            this.Controls.Add(this.txtButtonID);
            this.Controls.Add(this.gbButtonType);
            this.Controls.Add(this.gbExecute);
            this.Name = "ButtonType";
            this.Size = new System.Drawing.Size(970, 101);
            this.gbButtonType.ResumeLayout(false);
            this.gbButtonType.PerformLayout();
            this.gbPageNumber.ResumeLayout(false);
            this.gbCommands.ResumeLayout(false);
            this.gbCommands.PerformLayout();
            this.gbExecute.ResumeLayout(false);
            this.gbExecute.PerformLayout();
            this.gbControllers.ResumeLayout(false);
            this.gbControllers.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private GroupBox gbButtonType;
        private Label txtButtonID;
        private RadioButton rbtypeController;
        private RadioButton rbtypePage;
        private GroupBox gbPageNumber;
        private ComboBox cbPagenumber;
        private TextBox txtCaption;
        private CheckBox chkEnabled;
        private OpenFileDialog openFileDialog1;
        private RadioButton rbtypeExe;
        private CheckBox chkVisible;
        private RadioButton rbCommand;
        private GroupBox gbCommands;
        private ComboBox cboGlueID;
        private Label label1;
        private ComboBox cboGateway;
        private GroupBox gbExecute;
        private TextBox txtExecute;
        private GroupBox gbControllers;
        private Button cmdBrowseController;
        private TextBox txtController;
        private SettingEdit.SettingsEdit seControl;
        private byte m_Flags;

        #region Property Declares
        public bool ButtonEnabled
        {
            get
            {
                return chkEnabled.Checked;
            }
            set
            {
                chkEnabled.Checked = value;
            }
        }
        public bool ButtonVisible
        {
            get
            {
                return chkVisible.Checked;
            }
            set
            {
                chkVisible.Checked = value;
            }
        }

        private int m_ButtonID = 1;
        /// <summary>
        /// The label shows GetButtonName's form of the id, so 3 gives "Button 03" and 0 gives
        /// "Button On".
        /// </summary>
        public int ButtonID
        {
            get { return m_ButtonID; }
            set
            {
                m_ButtonID = value;
                this.txtButtonID.Text = "Button " + GetButtonName();
            }
        }

        public string ButtonCaption
        {
            get
            {
                return this.txtCaption.Text;
            }
            set
            {
                this.txtCaption.Text = value;
            }
        }

        /// <summary>
        /// Codes are 1 page, 2 controller, 3 execute and 4 command. Checking a radio that was not
        /// already checked raises CheckedChanged, which repeats this layout and marks the control
        /// dirty.
        /// </summary>
        public int ButtonStyle
        {
            get
            {
                if (this.rbtypePage.Checked)
                    return 1;
                if (this.rbtypeController.Checked)
                    return 2;
                if (this.rbtypeExe.Checked)
                    return 3;
                if( this.rbCommand.Checked )
                    return 4;

                // Reached only when no radio is checked, for example before any style has been
                // set.
                return 5;
            }

            set
            {
                if (value == 1)
                {
                    this.rbtypePage.Checked = true;
                    gbPageNumber.Enabled = true;
                    gbPageNumber.Visible = true;

                    gbControllers.Enabled = false;
                    gbControllers.Visible = false;

                    gbExecute.Enabled = false;
                    gbExecute.Visible = false;

                    gbCommands.Enabled = false;
                    gbCommands.Visible = false;
                }

                else if (value == 2)
                {
                    this.rbtypeController.Checked = true;
                    gbPageNumber.Enabled = false;
                    gbPageNumber.Visible = false;

                    gbControllers.Enabled = true;
                    gbControllers.Visible = true;

                    gbExecute.Enabled = false;
                    gbExecute.Visible = false;

                    gbCommands.Enabled = false;
                    gbCommands.Visible = false;

                }

                else if (value == 3)
                {
                    this.rbtypeExe.Checked = true;
                    gbPageNumber.Enabled = false;
                    gbPageNumber.Visible = false;

                    gbControllers.Enabled = false;
                    gbControllers.Visible = false;

                    gbExecute.Enabled = true;
                    gbExecute.Visible = true;

                    gbCommands.Enabled = false;
                    gbCommands.Visible = false;
                }

                else if (value == 4) //COMMAND
                {
                    rbCommand.Checked = true;
                    gbPageNumber.Enabled = false;
                    gbPageNumber.Visible = false;

                    gbControllers.Enabled = false;
                    gbControllers.Visible = false;

                    gbExecute.Enabled = false;
                    gbExecute.Visible = false;

                    gbCommands.Enabled = true;
                    gbCommands.Visible = true;
                }

                else if( value == 5)
                {
                    gbPageNumber.Enabled = false;
                    gbPageNumber.Visible = false;

                    gbControllers.Enabled = false;
                    gbControllers.Visible = false;

                    gbExecute.Enabled = true;
                    gbExecute.Visible = true;

                    gbCommands.Enabled = false;
                    gbCommands.Visible = false;

                }
                
            }
                
        }


        /// <summary>
        /// Page mode returns the zero-based list index, so the item "005" gives "4". When no radio
        /// is checked, the final branch returns the execute text.
        /// </summary>
        public string ButtonCommand
        {
            get
            {
                if (this.rbtypePage.Checked)
                    return this.cbPagenumber.SelectedIndex.ToString();
                else if (this.rbtypeController.Checked)
                    return this.txtController.Text;
                else if (rbCommand.Checked)
                    return Extract();
                else //executable
                    return this.txtExecute.Text;
            }
            set
            {
                // In page mode, a non-numeric or out-of-range value throws and lands in the catch,
                // which selects the first page. Prime swallows its own parse errors.
                try
                {
                    if (rbtypePage.Checked)
                        cbPagenumber.SelectedIndex = int.Parse(value);
                    else if (rbtypeController.Checked)
                        txtController.Text = value;
                    else if (rbCommand.Checked)
                        Prime(value);
                    else
                        txtExecute.Text = value;
                }
                catch (Exception)
                {
                    cbPagenumber.SelectedIndex = 0;
                }

            }
        }


        //**********************************************************************
        private bool m_Dirty = false;
        /// <summary>
        /// Only FlagAsDirty sets this, and nothing in this class sets it back to false.
        /// </summary>
        public bool Dirty
        {
            get { return m_Dirty; }
            protected set { m_Dirty = value; }
        }
        /// <summary>
        /// While true, edits do not mark the control dirty, so setting it before filling in values
        /// keeps those changes from counting.
        /// </summary>
        public bool ReadOnly
        { get; set; }
        #endregion
        public  ButtonType()
        {
            InitializeComponent();

            int i;
            string sDali;

            PageHome Pages = PageHome.Instance;
            // Builds 100 entries labelled "001" to "100". The page name comes from PageHome at
            // index i-1, so an entry's SelectedIndex equals its page number minus one, matching
            // ButtonCommand.
            for (i = 1; i <= 100; i++)
            {
                string s = string.Empty;
                // With no PageHome instance, the entries show only the number.
                if (Pages != null)
                {
                    s = Pages.GetPageName(i - 1);
                    if (!s.Equals(string.Empty)) s = " - " + s;

                }

                cbPagenumber.Items.Add(String.Format("{0}{1}", i.ToString("000"), s));
            }

            cbPagenumber.SelectedIndex = 0;
            // Replaces the designer's six items with "000" to "998", so each item's index equals
            // its number.
            cboGateway.Items.Clear();
            for (i = 0; i < 999; i++)
            {
                cboGateway.Items.Add(i.ToString("000"));
            }
            // Builds 128 entries: "DALI A:01" to "DALI A:64", then "DALI B:01" to "DALI B:64".
            // Extract sends index+1, so "DALI B:01" becomes 65.
            cboGlueID.Items.Clear();
            sDali = "DALI A";
            for (i = 1; i <= 64; i++)
            {
                cboGlueID.Items.Add(sDali + ":" + i.ToString("00"));
            }

            sDali = "DALI B";
            for (i = 1; i <= 64; i++)
            {
                cboGlueID.Items.Add(sDali + ":" + i.ToString("00"));
            }
            // These selections raise SelectedIndexChanged while ReadOnly is still false, so Dirty
            // is already true when construction ends.
            cboGlueID.SelectedIndex = 0;

            cboGateway.SelectedIndex = 1;
        }
        /// <summary>
        /// Reads fixed positions from sData: characters 1-3 give the gateway text, 10-12 the
        /// one-based glue number, 13-14 the command in hex, and 15-16 the group in hex. Input
        /// shorter than 17 characters, or with bad digits, throws and is swallowed. Any field set
        /// before the failure keeps its new value.
        /// </summary>
        public void Prime(string sData)
        {
            int iGroup = 0;

            try
            {
                cboGateway.Text = sData.Substring(1, 3);
                // One-based to zero-based, so "065" selects index 64, which is "DALI B:01".
                cboGlueID.SelectedIndex = Int32.Parse(sData.Substring(10, 3)) - 1;

                // Hex pairs are parsed, so "1F" gives 31 before the byte cast.
                int iCommand = int.Parse(sData.Substring(13, 2), System.Globalization.NumberStyles.HexNumber);
                iGroup = int.Parse(sData.Substring(15, 2), System.Globalization.NumberStyles.HexNumber);


                seControl.Prime((byte)0x80, (byte)iCommand, (byte)iGroup);
            }
            catch
            {

            }

            
        }
        /// <summary>
        /// Parses the gateway from the selected text, so "002" gives 2. If no gateway is selected,
        /// the empty text makes Int32.Parse throw, and nothing here catches it, so the exception
        /// reaches the ButtonCommand getter.
        /// </summary>
        public string Extract()
        {

            string sData = string.Empty;



            int iGateway =  Int32.Parse(this.cboGateway.Text);
            int iGlueId = this.cboGlueID.SelectedIndex + 1;
            
            sData = seControl.Extract(iGateway, iGlueId);


            return sData;
        }

        //**********************************************************************

        #region GUI Control Events

        private void rbtypePage_CheckedChanged(object sender, EventArgs e)
        {
            // Runs once for the radio losing its check and once for the one gaining it. The layout
            // is the same as the ButtonStyle setter's for codes 1 to 4.
            if (this.rbtypePage.Checked)
            {
                gbPageNumber.Enabled = true;
                gbPageNumber.Visible = true;

                gbControllers.Enabled = false;
                gbControllers.Visible = false;

                gbExecute.Enabled = false;
                gbExecute.Visible = false;

                gbCommands.Enabled = false;
                gbCommands.Visible = false;
            }
            if (this.rbtypeController.Checked)
            {
                gbPageNumber.Enabled = false;
                gbPageNumber.Visible = false;

                gbControllers.Enabled = true;
                gbControllers.Visible = true;

                gbExecute.Enabled = false;
                gbExecute.Visible = false;

                gbCommands.Enabled = false;
                gbCommands.Visible = false;

            }
            if (this.rbtypeExe.Checked)
            {
                gbPageNumber.Enabled = false;
                gbPageNumber.Visible = false;

                gbControllers.Enabled = false;
                gbControllers.Visible = false;

                gbExecute.Enabled = true;
                gbExecute.Visible = true;

                gbCommands.Enabled = false;
                gbCommands.Visible = false;
            }
            if (this.rbCommand.Checked)
            {
                gbPageNumber.Enabled = false;
                gbPageNumber.Visible = false;

                gbCommands.Enabled = true;
                gbCommands.Visible = true;

                gbControllers.Enabled = false;
                gbControllers.Visible = false;

                gbExecute.Enabled = false;
                gbExecute.Visible = false;
            }

            FlagAsDirty();
        }
        private void cmdBrowseController_Click(object sender, EventArgs e)
        {



        }
        /// <summary>
        /// Stores only the chosen file name without its folder. Writing txtController raises
        /// TextChanged, which marks the control dirty.
        /// </summary>
        private void cmdBrowseController_Click_1(object sender, EventArgs e)
        {
            this.openFileDialog1.Filter = "Database files (*.mdb)|*.mdb";
            this.openFileDialog1.FileName = this.txtController.Text;
            if (this.openFileDialog1.ShowDialog() == DialogResult.OK)
            {
                this.txtController.Text = this.openFileDialog1.SafeFileName;
            }
        }

        //======================================================================
        protected string GetButtonName()
        {
            // 0 maps to "On" and 6 maps to "Off". Other ids are padded to two digits, so 12 gives
            // "12" and 100 gives "100".
            switch (m_ButtonID)
            {
                case 0:
                    return "On";
                case 6:
                    return "Off";
                default:
                    return m_ButtonID.ToString("00");
            }

        }

        
        private void FlagAsDirty()
        {
            if (!ReadOnly)
                Dirty = true;
        }

        private void txtCaption_TextChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        /// <summary>
        /// Uses Click rather than CheckedChanged, so setting ButtonVisible or ButtonEnabled from
        /// code does not mark the control dirty; only user clicks do.
        /// </summary>
        private void chkVisible_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        /// <summary>
        /// Same as chkVisible: only a click marks the control dirty, not setting ButtonEnabled from
        /// code.
        /// </summary>
        private void chkEnabled_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void cboGateway_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void cboGlueID_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void cbPagenumber_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void txtController_TextChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
        }

        private void txtExecute_TextChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
        }
        #endregion

    }
}
