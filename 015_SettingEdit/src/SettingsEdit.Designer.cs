namespace SettingEdit
{
    partial class SettingsEdit
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.cboFlags = new System.Windows.Forms.ComboBox();
            this.numARC = new System.Windows.Forms.NumericUpDown();
            this.cboCommands = new System.Windows.Forms.ComboBox();
            this.gbGlue = new System.Windows.Forms.GroupBox();
            this.chkOff = new System.Windows.Forms.CheckBox();
            this.chkUnoccupied = new System.Windows.Forms.CheckBox();
            this.chkON = new System.Windows.Forms.CheckBox();
            this.chkEnabled = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)(this.numARC)).BeginInit();
            this.gbGlue.SuspendLayout();
            this.SuspendLayout();
            // 
            // cboFlags
            // 
            this.cboFlags.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboFlags.FormattingEnabled = true;
            this.cboFlags.Items.AddRange(new object[] {
            "00:DALI",
            "01:ARC",
            "02:SEQ",
            "03:SEQ_STEP",
            "04:EMERGENCY",
            "05:LIST",
            "06:PROFILE",
            "07:IOCONTROL",
            "08:GUARD",
            "09:GROUP SETTINGS",
            "10:EXTERNAL TIMER",
            "11:ENHANCED SWITCH",
            "12:ENHANCED SEQ",
            "13:ENHANCED PROFILE",
            "14:ENHANCED EXTENDED"});
            this.cboFlags.Location = new System.Drawing.Point(6, 14);
            this.cboFlags.Name = "cboFlags";
            this.cboFlags.Size = new System.Drawing.Size(188, 21);
            this.cboFlags.TabIndex = 7;
            this.cboFlags.SelectedIndexChanged += new System.EventHandler(this.cboFlags_SelectedIndexChanged);
            this.cboFlags.Click += new System.EventHandler(this.cboFlags_Click);
            // 
            // numARC
            // 
            this.numARC.Location = new System.Drawing.Point(200, 14);
            this.numARC.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numARC.Name = "numARC";
            this.numARC.Size = new System.Drawing.Size(92, 20);
            this.numARC.TabIndex = 6;
            // 
            // cboCommands
            // 
            this.cboCommands.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboCommands.FormattingEnabled = true;
            this.cboCommands.Items.AddRange(new object[] {
            "Off",
            "Up",
            "Down",
            "Step up",
            "Step down",
            "Max",
            "Min",
            "Scene 00",
            "Scene 01",
            "Scene 02",
            "Scene 03",
            "Scene 04",
            "Scene 05",
            "Scene 06",
            "Scene 07",
            "Scene 08",
            "Scene 09",
            "Scene 10",
            "Scene 11",
            "Scene 12",
            "Scene 13",
            "Scene 14",
            "Scene 15"});
            this.cboCommands.Location = new System.Drawing.Point(200, 14);
            this.cboCommands.Name = "cboCommands";
            this.cboCommands.Size = new System.Drawing.Size(163, 21);
            this.cboCommands.TabIndex = 5;
            // 
            // gbGlue
            // 
            this.gbGlue.Controls.Add(this.numARC);
            this.gbGlue.Controls.Add(this.cboFlags);
            this.gbGlue.Controls.Add(this.cboCommands);
            this.gbGlue.Location = new System.Drawing.Point(3, 3);
            this.gbGlue.Name = "gbGlue";
            this.gbGlue.Size = new System.Drawing.Size(371, 41);
            this.gbGlue.TabIndex = 6;
            this.gbGlue.TabStop = false;
            this.gbGlue.Text = "Command";
            // 
            // chkOff
            // 
            this.chkOff.AutoSize = true;
            this.chkOff.Location = new System.Drawing.Point(141, 73);
            this.chkOff.Name = "chkOff";
            this.chkOff.Size = new System.Drawing.Size(78, 17);
            this.chkOff.TabIndex = 15;
            this.chkOff.Text = "Only if OFF";
            this.chkOff.UseVisualStyleBackColor = true;
            // 
            // chkUnoccupied
            // 
            this.chkUnoccupied.AutoSize = true;
            this.chkUnoccupied.Location = new System.Drawing.Point(9, 73);
            this.chkUnoccupied.Name = "chkUnoccupied";
            this.chkUnoccupied.Size = new System.Drawing.Size(116, 17);
            this.chkUnoccupied.TabIndex = 14;
            this.chkUnoccupied.Text = "Only if Unoccupied";
            this.chkUnoccupied.UseVisualStyleBackColor = true;
            // 
            // chkON
            // 
            this.chkON.AutoSize = true;
            this.chkON.Location = new System.Drawing.Point(141, 50);
            this.chkON.Name = "chkON";
            this.chkON.Size = new System.Drawing.Size(74, 17);
            this.chkON.TabIndex = 13;
            this.chkON.Text = "Only if ON";
            this.chkON.UseVisualStyleBackColor = true;
            // 
            // chkEnabled
            // 
            this.chkEnabled.AutoSize = true;
            this.chkEnabled.Location = new System.Drawing.Point(9, 50);
            this.chkEnabled.Name = "chkEnabled";
            this.chkEnabled.Size = new System.Drawing.Size(65, 17);
            this.chkEnabled.TabIndex = 12;
            this.chkEnabled.Text = "Enabled";
            this.chkEnabled.UseVisualStyleBackColor = true;
            // 
            // SettingsEdit
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.chkOff);
            this.Controls.Add(this.chkUnoccupied);
            this.Controls.Add(this.chkON);
            this.Controls.Add(this.chkEnabled);
            this.Controls.Add(this.gbGlue);
            this.Name = "SettingsEdit";
            this.Size = new System.Drawing.Size(419, 106);
            ((System.ComponentModel.ISupportInitialize)(this.numARC)).EndInit();
            this.gbGlue.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.Windows.Forms.ComboBox cboCommands;
        private System.Windows.Forms.NumericUpDown numARC;
        private System.Windows.Forms.ComboBox cboFlags;
        private System.Windows.Forms.GroupBox gbGlue;
        private System.Windows.Forms.CheckBox chkOff;
        private System.Windows.Forms.CheckBox chkUnoccupied;
        private System.Windows.Forms.CheckBox chkON;
        private System.Windows.Forms.CheckBox chkEnabled;
    }
}
