namespace SensorEdit
{
    partial class dlgSwitch
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.cmdClose = new System.Windows.Forms.Button();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabSwitch1 = new System.Windows.Forms.TabPage();
            this.switchProfile1 = new SensorEdit.SwitchControl();
            this.tabSwitch2 = new System.Windows.Forms.TabPage();
            this.switchProfile2 = new SensorEdit.SwitchControl();
            this.tabSwitch3 = new System.Windows.Forms.TabPage();
            this.switchProfile3 = new SensorEdit.SwitchControl();
            this.tabSwitch4 = new System.Windows.Forms.TabPage();
            this.switchProfile4 = new SensorEdit.SwitchControl();
            this.mnuSwitch = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuSwitchDupTargets = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSwitchDuplicateConfig = new System.Windows.Forms.ToolStripMenuItem();
            this.pbProgress = new System.Windows.Forms.ProgressBar();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.cmdDeviceRead = new System.Windows.Forms.Button();
            this.tmrRead = new System.Windows.Forms.Timer(this.components);
            this.tmrWrite = new System.Windows.Forms.Timer(this.components);
            this.cmdOK = new System.Windows.Forms.Button();
            this.txtSource = new System.Windows.Forms.Label();
            this.cmdSync = new System.Windows.Forms.Button();
            this.cbSelectSwitch = new System.Windows.Forms.ComboBox();
            this.tabControl1.SuspendLayout();
            this.tabSwitch1.SuspendLayout();
            this.tabSwitch2.SuspendLayout();
            this.tabSwitch3.SuspendLayout();
            this.tabSwitch4.SuspendLayout();
            this.mnuSwitch.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // cmdClose
            // 
            this.cmdClose.Location = new System.Drawing.Point(542, 407);
            this.cmdClose.Name = "cmdClose";
            this.cmdClose.Size = new System.Drawing.Size(75, 23);
            this.cmdClose.TabIndex = 0;
            this.cmdClose.Text = "Cancel";
            this.cmdClose.UseVisualStyleBackColor = true;
            this.cmdClose.Click += new System.EventHandler(this.cmdClose_Click);
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabSwitch1);
            this.tabControl1.Controls.Add(this.tabSwitch2);
            this.tabControl1.Controls.Add(this.tabSwitch3);
            this.tabControl1.Controls.Add(this.tabSwitch4);
            this.tabControl1.Location = new System.Drawing.Point(0, 31);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(702, 350);
            this.tabControl1.TabIndex = 3;
            // 
            // tabSwitch1
            // 
            this.tabSwitch1.Controls.Add(this.switchProfile1);
            this.tabSwitch1.Location = new System.Drawing.Point(4, 22);
            this.tabSwitch1.Name = "tabSwitch1";
            this.tabSwitch1.Padding = new System.Windows.Forms.Padding(3);
            this.tabSwitch1.Size = new System.Drawing.Size(694, 324);
            this.tabSwitch1.TabIndex = 0;
            this.tabSwitch1.Text = "Profile 1";
            this.tabSwitch1.UseVisualStyleBackColor = true;
            // 
            // switchProfile1
            // 
            this.switchProfile1.DALILine = null;
            this.switchProfile1.Dirty = true;
            this.switchProfile1.Location = new System.Drawing.Point(0, 0);
            this.switchProfile1.Name = "switchProfile1";
            this.switchProfile1.Profile = 0;
            this.switchProfile1.ProfileSequenceDirty = true;
            this.switchProfile1.ShortAddress = 0;
            this.switchProfile1.Size = new System.Drawing.Size(688, 323);
            this.switchProfile1.TabIndex = 0;
            this.switchProfile1.VersionNumber = 0;
            // 
            // tabSwitch2
            // 
            this.tabSwitch2.Controls.Add(this.switchProfile2);
            this.tabSwitch2.Location = new System.Drawing.Point(4, 22);
            this.tabSwitch2.Name = "tabSwitch2";
            this.tabSwitch2.Padding = new System.Windows.Forms.Padding(3);
            this.tabSwitch2.Size = new System.Drawing.Size(694, 324);
            this.tabSwitch2.TabIndex = 1;
            this.tabSwitch2.Text = "Profile2";
            this.tabSwitch2.UseVisualStyleBackColor = true;
            // 
            // switchProfile2
            // 
            this.switchProfile2.DALILine = null;
            this.switchProfile2.Dirty = true;
            this.switchProfile2.Location = new System.Drawing.Point(0, 0);
            this.switchProfile2.Name = "switchProfile2";
            this.switchProfile2.Profile = 0;
            this.switchProfile2.ProfileSequenceDirty = true;
            this.switchProfile2.ShortAddress = 0;
            this.switchProfile2.Size = new System.Drawing.Size(688, 323);
            this.switchProfile2.TabIndex = 1;
            this.switchProfile2.VersionNumber = 0;
            // 
            // tabSwitch3
            // 
            this.tabSwitch3.Controls.Add(this.switchProfile3);
            this.tabSwitch3.Location = new System.Drawing.Point(4, 22);
            this.tabSwitch3.Name = "tabSwitch3";
            this.tabSwitch3.Size = new System.Drawing.Size(694, 324);
            this.tabSwitch3.TabIndex = 2;
            this.tabSwitch3.Text = "Profile 3";
            this.tabSwitch3.UseVisualStyleBackColor = true;
            // 
            // switchProfile3
            // 
            this.switchProfile3.DALILine = null;
            this.switchProfile3.Dirty = true;
            this.switchProfile3.Location = new System.Drawing.Point(0, 0);
            this.switchProfile3.Name = "switchProfile3";
            this.switchProfile3.Profile = 0;
            this.switchProfile3.ProfileSequenceDirty = true;
            this.switchProfile3.ShortAddress = 0;
            this.switchProfile3.Size = new System.Drawing.Size(691, 323);
            this.switchProfile3.TabIndex = 0;
            this.switchProfile3.VersionNumber = 0;
            // 
            // tabSwitch4
            // 
            this.tabSwitch4.Controls.Add(this.switchProfile4);
            this.tabSwitch4.Location = new System.Drawing.Point(4, 22);
            this.tabSwitch4.Name = "tabSwitch4";
            this.tabSwitch4.Size = new System.Drawing.Size(694, 324);
            this.tabSwitch4.TabIndex = 3;
            this.tabSwitch4.Text = "Profile 4";
            this.tabSwitch4.UseVisualStyleBackColor = true;
            // 
            // switchProfile4
            // 
            this.switchProfile4.DALILine = null;
            this.switchProfile4.Dirty = true;
            this.switchProfile4.Location = new System.Drawing.Point(0, 0);
            this.switchProfile4.Name = "switchProfile4";
            this.switchProfile4.Profile = 0;
            this.switchProfile4.ProfileSequenceDirty = true;
            this.switchProfile4.ShortAddress = 0;
            this.switchProfile4.Size = new System.Drawing.Size(691, 323);
            this.switchProfile4.TabIndex = 0;
            this.switchProfile4.VersionNumber = 0;
            // 
            // mnuSwitch
            // 
            this.mnuSwitch.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuSwitchDupTargets,
            this.mnuSwitchDuplicateConfig});
            this.mnuSwitch.Name = "mnuSwitch";
            this.mnuSwitch.Size = new System.Drawing.Size(198, 48);
            // 
            // mnuSwitchDupTargets
            // 
            this.mnuSwitchDupTargets.Name = "mnuSwitchDupTargets";
            this.mnuSwitchDupTargets.Size = new System.Drawing.Size(197, 22);
            this.mnuSwitchDupTargets.Text = "Duplicate Targets";
            this.mnuSwitchDupTargets.Click += new System.EventHandler(this.mnuSwitchDupTargets_Click);
            // 
            // mnuSwitchDuplicateConfig
            // 
            this.mnuSwitchDuplicateConfig.Name = "mnuSwitchDuplicateConfig";
            this.mnuSwitchDuplicateConfig.Size = new System.Drawing.Size(197, 22);
            this.mnuSwitchDuplicateConfig.Text = "Duplicate Configuration";
            this.mnuSwitchDuplicateConfig.Click += new System.EventHandler(this.mnuSwitchDuplicateConfig_Click);
            // 
            // pbProgress
            // 
            this.pbProgress.Location = new System.Drawing.Point(12, 437);
            this.pbProgress.Maximum = 10;
            this.pbProgress.Name = "pbProgress";
            this.pbProgress.Size = new System.Drawing.Size(686, 23);
            this.pbProgress.TabIndex = 20;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.cmdDeviceRead);
            this.groupBox1.Location = new System.Drawing.Point(12, 383);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(143, 43);
            this.groupBox1.TabIndex = 18;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Read from ECD";
            // 
            // cmdDeviceRead
            // 
            this.cmdDeviceRead.Location = new System.Drawing.Point(35, 14);
            this.cmdDeviceRead.Name = "cmdDeviceRead";
            this.cmdDeviceRead.Size = new System.Drawing.Size(75, 23);
            this.cmdDeviceRead.TabIndex = 0;
            this.cmdDeviceRead.Text = "Read";
            this.cmdDeviceRead.UseVisualStyleBackColor = true;
            this.cmdDeviceRead.Click += new System.EventHandler(this.cmdDeviceRead_Click);
            // 
            // tmrRead
            // 
            this.tmrRead.Interval = 20;
            this.tmrRead.Tick += new System.EventHandler(this.tmrRead_Tick);
            // 
            // tmrWrite
            // 
            this.tmrWrite.Interval = 20;
            this.tmrWrite.Tick += new System.EventHandler(this.tmrWrite_Tick);
            // 
            // cmdOK
            // 
            this.cmdOK.Location = new System.Drawing.Point(461, 407);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.Size = new System.Drawing.Size(75, 23);
            this.cmdOK.TabIndex = 21;
            this.cmdOK.Text = "OK";
            this.cmdOK.UseVisualStyleBackColor = true;
            this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
            // 
            // txtSource
            // 
            this.txtSource.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.txtSource.Location = new System.Drawing.Point(499, 387);
            this.txtSource.Name = "txtSource";
            this.txtSource.Size = new System.Drawing.Size(199, 18);
            this.txtSource.TabIndex = 34;
            this.txtSource.Text = "Current configuration is from the file";
            // 
            // cmdSync
            // 
            this.cmdSync.Location = new System.Drawing.Point(623, 407);
            this.cmdSync.Name = "cmdSync";
            this.cmdSync.Size = new System.Drawing.Size(75, 23);
            this.cmdSync.TabIndex = 35;
            this.cmdSync.Text = "Sync";
            this.cmdSync.UseVisualStyleBackColor = true;
            this.cmdSync.Click += new System.EventHandler(this.cmdSync_Click);
            // 
            // cbSelectSwitch
            // 
            this.cbSelectSwitch.FormattingEnabled = true;
            this.cbSelectSwitch.Items.AddRange(new object[] {
            "Switch 1",
            "Switch 2",
            "Switch 3",
            "Switch 4"});
            this.cbSelectSwitch.Location = new System.Drawing.Point(1, 4);
            this.cbSelectSwitch.Name = "cbSelectSwitch";
            this.cbSelectSwitch.Size = new System.Drawing.Size(121, 21);
            this.cbSelectSwitch.TabIndex = 36;
            this.cbSelectSwitch.SelectedIndexChanged += new System.EventHandler(this.cbSelectSwitch_SelectedIndexChanged);
            // 
            // dlgDC200
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(702, 461);
            this.ContextMenuStrip = this.mnuSwitch;
            this.Controls.Add(this.cbSelectSwitch);
            this.Controls.Add(this.cmdSync);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.pbProgress);
            this.Controls.Add(this.txtSource);
            this.Controls.Add(this.tabControl1);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.cmdClose);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "dlgDC200";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Edit switch";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.dlgSwitch_FormClosing);
            this.Load += new System.EventHandler(this.dlgSwitch_Load);
            this.tabControl1.ResumeLayout(false);
            this.tabSwitch1.ResumeLayout(false);
            this.tabSwitch2.ResumeLayout(false);
            this.tabSwitch3.ResumeLayout(false);
            this.tabSwitch4.ResumeLayout(false);
            this.mnuSwitch.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button cmdClose;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabSwitch1;
        private SwitchControl switchProfile1;
        private System.Windows.Forms.TabPage tabSwitch2;
        private SwitchControl switchProfile2;
        private System.Windows.Forms.TabPage tabSwitch3;
        private SwitchControl switchProfile3;
        private System.Windows.Forms.TabPage tabSwitch4;
        private SwitchControl switchProfile4;
        private System.Windows.Forms.ProgressBar pbProgress;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Button cmdDeviceRead;
        private System.Windows.Forms.Timer tmrRead;
        private System.Windows.Forms.Timer tmrWrite;
        private System.Windows.Forms.Button cmdOK;
        private System.Windows.Forms.Label txtSource;
        private System.Windows.Forms.ContextMenuStrip mnuSwitch;
        private System.Windows.Forms.ToolStripMenuItem mnuSwitchDupTargets;
        private System.Windows.Forms.ToolStripMenuItem mnuSwitchDuplicateConfig;
        private System.Windows.Forms.Button cmdSync;
        private System.Windows.Forms.ComboBox cbSelectSwitch;
    }
}
