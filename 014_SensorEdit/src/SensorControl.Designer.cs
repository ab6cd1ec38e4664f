namespace SensorEdit
{
    partial class SensorControl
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

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.cbSensorTargetAddr4 = new System.Windows.Forms.ComboBox();
            this.cbSensorTargetAddr3 = new System.Windows.Forms.ComboBox();
            this.cbSensorTargetAddr2 = new System.Windows.Forms.ComboBox();
            this.cbSensorTargetAddr1 = new System.Windows.Forms.ComboBox();
            this.numSensorOnLevel = new System.Windows.Forms.NumericUpDown();
            this.label4 = new System.Windows.Forms.Label();
            this.cbSensorTarget4 = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.cbSensorTarget3 = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.cbSensorTarget2 = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.cbSensorTarget1 = new System.Windows.Forms.ComboBox();
            this.cbSensorIdleOff = new System.Windows.Forms.ComboBox();
            this.label13 = new System.Windows.Forms.Label();
            this.label12 = new System.Windows.Forms.Label();
            this.numSensorIdleTime = new System.Windows.Forms.NumericUpDown();
            this.label11 = new System.Windows.Forms.Label();
            this.cbSensorOnMode = new System.Windows.Forms.ComboBox();
            this.label10 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.gbFrame = new System.Windows.Forms.GroupBox();
            this.chkSensorPing = new System.Windows.Forms.CheckBox();
            this.lbWarnMode = new System.Windows.Forms.Label();
            this.cbWarnMode = new System.Windows.Forms.ComboBox();
            this.label15 = new System.Windows.Forms.Label();
            this.numExternalOverride = new System.Windows.Forms.NumericUpDown();
            this.label14 = new System.Windows.Forms.Label();
            this.chkEnableMotionOn = new System.Windows.Forms.CheckBox();
            this.label7 = new System.Windows.Forms.Label();
            this.numAdvancedFunction = new System.Windows.Forms.NumericUpDown();
            this.label8 = new System.Windows.Forms.Label();
            this.cmdAdvanced = new System.Windows.Forms.Button();
            this.cbDetectionMode = new System.Windows.Forms.ComboBox();
            this.label6 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.chkEnabled = new System.Windows.Forms.CheckBox();
            this.ttSensor = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.numSensorOnLevel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSensorIdleTime)).BeginInit();
            this.gbFrame.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numExternalOverride)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numAdvancedFunction)).BeginInit();
            this.SuspendLayout();
            // 
            // cbSensorTargetAddr4
            // 
            this.cbSensorTargetAddr4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSensorTargetAddr4.FormattingEnabled = true;
            this.cbSensorTargetAddr4.Location = new System.Drawing.Point(238, 274);
            this.cbSensorTargetAddr4.Name = "cbSensorTargetAddr4";
            this.cbSensorTargetAddr4.Size = new System.Drawing.Size(56, 21);
            this.cbSensorTargetAddr4.TabIndex = 57;
            this.cbSensorTargetAddr4.SelectedIndexChanged += new System.EventHandler(this.cbSensorTargetAddr4_SelectedIndexChanged);
            // 
            // cbSensorTargetAddr3
            // 
            this.cbSensorTargetAddr3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSensorTargetAddr3.FormattingEnabled = true;
            this.cbSensorTargetAddr3.Location = new System.Drawing.Point(238, 246);
            this.cbSensorTargetAddr3.Name = "cbSensorTargetAddr3";
            this.cbSensorTargetAddr3.Size = new System.Drawing.Size(56, 21);
            this.cbSensorTargetAddr3.TabIndex = 56;
            this.cbSensorTargetAddr3.SelectedIndexChanged += new System.EventHandler(this.cbSensorTargetAddr3_SelectedIndexChanged);
            // 
            // cbSensorTargetAddr2
            // 
            this.cbSensorTargetAddr2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSensorTargetAddr2.FormattingEnabled = true;
            this.cbSensorTargetAddr2.Location = new System.Drawing.Point(238, 220);
            this.cbSensorTargetAddr2.Name = "cbSensorTargetAddr2";
            this.cbSensorTargetAddr2.Size = new System.Drawing.Size(56, 21);
            this.cbSensorTargetAddr2.TabIndex = 55;
            this.cbSensorTargetAddr2.SelectedIndexChanged += new System.EventHandler(this.cbSensorTargetAddr2_SelectedIndexChanged);
            // 
            // cbSensorTargetAddr1
            // 
            this.cbSensorTargetAddr1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSensorTargetAddr1.FormattingEnabled = true;
            this.cbSensorTargetAddr1.Location = new System.Drawing.Point(238, 193);
            this.cbSensorTargetAddr1.Name = "cbSensorTargetAddr1";
            this.cbSensorTargetAddr1.Size = new System.Drawing.Size(56, 21);
            this.cbSensorTargetAddr1.TabIndex = 54;
            this.cbSensorTargetAddr1.SelectedIndexChanged += new System.EventHandler(this.cbSensorTargetAddr1_SelectedIndexChanged);
            // 
            // numSensorOnLevel
            // 
            this.numSensorOnLevel.Location = new System.Drawing.Point(293, 41);
            this.numSensorOnLevel.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numSensorOnLevel.Name = "numSensorOnLevel";
            this.numSensorOnLevel.Size = new System.Drawing.Size(58, 20);
            this.numSensorOnLevel.TabIndex = 53;
            this.numSensorOnLevel.Visible = false;
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(58, 277);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(50, 13);
            this.label4.TabIndex = 51;
            this.label4.Text = "Target 4:";
            // 
            // cbSensorTarget4
            // 
            this.cbSensorTarget4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSensorTarget4.FormattingEnabled = true;
            this.cbSensorTarget4.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Disabled"});
            this.cbSensorTarget4.Location = new System.Drawing.Point(111, 274);
            this.cbSensorTarget4.Name = "cbSensorTarget4";
            this.cbSensorTarget4.Size = new System.Drawing.Size(121, 21);
            this.cbSensorTarget4.TabIndex = 50;
            this.cbSensorTarget4.SelectedIndexChanged += new System.EventHandler(this.cbSensorTarget4_SelectedIndexChanged);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(58, 250);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(50, 13);
            this.label3.TabIndex = 49;
            this.label3.Text = "Target 3:";
            // 
            // cbSensorTarget3
            // 
            this.cbSensorTarget3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSensorTarget3.FormattingEnabled = true;
            this.cbSensorTarget3.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Disabled"});
            this.cbSensorTarget3.Location = new System.Drawing.Point(111, 247);
            this.cbSensorTarget3.Name = "cbSensorTarget3";
            this.cbSensorTarget3.Size = new System.Drawing.Size(121, 21);
            this.cbSensorTarget3.TabIndex = 48;
            this.cbSensorTarget3.SelectedIndexChanged += new System.EventHandler(this.cbSensorTarget3_SelectedIndexChanged);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(58, 223);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(50, 13);
            this.label2.TabIndex = 47;
            this.label2.Text = "Target 2:";
            // 
            // cbSensorTarget2
            // 
            this.cbSensorTarget2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSensorTarget2.FormattingEnabled = true;
            this.cbSensorTarget2.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Disabled"});
            this.cbSensorTarget2.Location = new System.Drawing.Point(111, 220);
            this.cbSensorTarget2.Name = "cbSensorTarget2";
            this.cbSensorTarget2.Size = new System.Drawing.Size(121, 21);
            this.cbSensorTarget2.TabIndex = 46;
            this.cbSensorTarget2.SelectedIndexChanged += new System.EventHandler(this.cbSensorTarget2_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(58, 196);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(50, 13);
            this.label1.TabIndex = 45;
            this.label1.Text = "Target 1:";
            // 
            // cbSensorTarget1
            // 
            this.cbSensorTarget1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSensorTarget1.FormattingEnabled = true;
            this.cbSensorTarget1.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Disabled"});
            this.cbSensorTarget1.Location = new System.Drawing.Point(111, 193);
            this.cbSensorTarget1.Name = "cbSensorTarget1";
            this.cbSensorTarget1.Size = new System.Drawing.Size(121, 21);
            this.cbSensorTarget1.TabIndex = 44;
            this.cbSensorTarget1.SelectedIndexChanged += new System.EventHandler(this.cbSensorTarget1_SelectedIndexChanged);
            // 
            // cbSensorIdleOff
            // 
            this.cbSensorIdleOff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSensorIdleOff.FormattingEnabled = true;
            this.cbSensorIdleOff.Items.AddRange(new object[] {
            "Goto Off Without Delay",
            "Goto Min Level Without Delay",
            "Goto Off dimming over time",
            "Goto Min dimming over time",
            "No Action, but turn sensor off",
            "Off To Memory Dim",
            "No Action, do not turn off",
            "Warn to Min, wait 1 min, go to off",
            "Warn to Min, wait 2 min, go to off",
            "Warn to Min, wait 5 min, go to off",
            "Warn to Min, wait 10 min, go to off",
            "Store in Scene 16, Warn to Min, wait 1 min, go to off",
            "Store in Scene 16, Warn to Min, wait 2 min, go to off",
            "Store in Scene 16, Warn to Min, wait 5 min, go to off",
            "Store in Scene 16, Warn to Min, wait 10 min, go to off"});
            this.cbSensorIdleOff.Location = new System.Drawing.Point(111, 93);
            this.cbSensorIdleOff.Name = "cbSensorIdleOff";
            this.cbSensorIdleOff.Size = new System.Drawing.Size(240, 21);
            this.cbSensorIdleOff.TabIndex = 43;
            this.cbSensorIdleOff.SelectedIndexChanged += new System.EventHandler(this.cbSensorIdleOff_SelectedIndexChanged);
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(6, 96);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(102, 13);
            this.label13.TabIndex = 42;
            this.label13.Text = "Warning Sequence:";
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Location = new System.Drawing.Point(182, 69);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(43, 13);
            this.label12.TabIndex = 41;
            this.label12.Text = "minutes";
            // 
            // numSensorIdleTime
            // 
            this.numSensorIdleTime.Location = new System.Drawing.Point(111, 67);
            this.numSensorIdleTime.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numSensorIdleTime.Name = "numSensorIdleTime";
            this.numSensorIdleTime.Size = new System.Drawing.Size(65, 20);
            this.numSensorIdleTime.TabIndex = 40;
            this.numSensorIdleTime.Value = new decimal(new int[] {
            30,
            0,
            0,
            0});
            this.numSensorIdleTime.ValueChanged += new System.EventHandler(this.numSensorIdleTime_ValueChanged);
            this.numSensorIdleTime.Click += new System.EventHandler(this.numSensorIdleTime_Click);
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(25, 69);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(83, 13);
            this.label11.TabIndex = 39;
            this.label11.Text = "Override Period:";
            // 
            // cbSensorOnMode
            // 
            this.cbSensorOnMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSensorOnMode.FormattingEnabled = true;
            this.cbSensorOnMode.Items.AddRange(new object[] {
            "Recall Max",
            "ARC level",
            "On to Memory level",
            "No Action",
            "Recall Min",
            "Scene01",
            "Scene02",
            "Scene03",
            "Scene04",
            "Scene05",
            "Scene06",
            "Scene07",
            "Scene08",
            "Scene09",
            "Scene10",
            "Scene11",
            "Scene12",
            "Scene13",
            "Scene14",
            "Scene15",
            "Scene16"});
            this.cbSensorOnMode.Location = new System.Drawing.Point(111, 40);
            this.cbSensorOnMode.Name = "cbSensorOnMode";
            this.cbSensorOnMode.Size = new System.Drawing.Size(176, 21);
            this.cbSensorOnMode.TabIndex = 38;
            this.cbSensorOnMode.SelectedIndexChanged += new System.EventHandler(this.cbSensorOnMode_SelectedIndexChanged);
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(19, 43);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(89, 13);
            this.label10.TabIndex = 37;
            this.label10.Text = "Detection Action:";
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(13, 11);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(98, 13);
            this.label9.TabIndex = 35;
            this.label9.Text = "Occupancy Sensor";
            // 
            // gbFrame
            // 
            this.gbFrame.Controls.Add(this.chkSensorPing);
            this.gbFrame.Controls.Add(this.lbWarnMode);
            this.gbFrame.Controls.Add(this.cbWarnMode);
            this.gbFrame.Controls.Add(this.label15);
            this.gbFrame.Controls.Add(this.numExternalOverride);
            this.gbFrame.Controls.Add(this.label14);
            this.gbFrame.Controls.Add(this.chkEnableMotionOn);
            this.gbFrame.Controls.Add(this.label7);
            this.gbFrame.Controls.Add(this.numAdvancedFunction);
            this.gbFrame.Controls.Add(this.label8);
            this.gbFrame.Controls.Add(this.cmdAdvanced);
            this.gbFrame.Controls.Add(this.cbDetectionMode);
            this.gbFrame.Controls.Add(this.numSensorOnLevel);
            this.gbFrame.Controls.Add(this.cbSensorIdleOff);
            this.gbFrame.Controls.Add(this.label6);
            this.gbFrame.Controls.Add(this.label13);
            this.gbFrame.Controls.Add(this.label5);
            this.gbFrame.Controls.Add(this.label12);
            this.gbFrame.Controls.Add(this.groupBox3);
            this.gbFrame.Controls.Add(this.numSensorIdleTime);
            this.gbFrame.Controls.Add(this.label11);
            this.gbFrame.Controls.Add(this.cbSensorTarget1);
            this.gbFrame.Controls.Add(this.cbSensorTargetAddr4);
            this.gbFrame.Controls.Add(this.label1);
            this.gbFrame.Controls.Add(this.cbSensorTargetAddr3);
            this.gbFrame.Controls.Add(this.cbSensorOnMode);
            this.gbFrame.Controls.Add(this.cbSensorTarget2);
            this.gbFrame.Controls.Add(this.label10);
            this.gbFrame.Controls.Add(this.cbSensorTargetAddr2);
            this.gbFrame.Controls.Add(this.label2);
            this.gbFrame.Controls.Add(this.cbSensorTargetAddr1);
            this.gbFrame.Controls.Add(this.cbSensorTarget3);
            this.gbFrame.Controls.Add(this.label3);
            this.gbFrame.Controls.Add(this.cbSensorTarget4);
            this.gbFrame.Controls.Add(this.label4);
            this.gbFrame.Location = new System.Drawing.Point(16, 22);
            this.gbFrame.Name = "gbFrame";
            this.gbFrame.Size = new System.Drawing.Size(630, 304);
            this.gbFrame.TabIndex = 58;
            this.gbFrame.TabStop = false;
            // 
            // chkSensorPing
            // 
            this.chkSensorPing.AutoSize = true;
            this.chkSensorPing.Location = new System.Drawing.Point(475, 145);
            this.chkSensorPing.Name = "chkSensorPing";
            this.chkSensorPing.Size = new System.Drawing.Size(116, 17);
            this.chkSensorPing.TabIndex = 122;
            this.chkSensorPing.Text = "Enable sensor ping";
            this.chkSensorPing.UseVisualStyleBackColor = true;
            this.chkSensorPing.Click += new System.EventHandler(this.chkSensorPing_Click);
            // 
            // lbWarnMode
            // 
            this.lbWarnMode.AutoSize = true;
            this.lbWarnMode.Location = new System.Drawing.Point(357, 96);
            this.lbWarnMode.Name = "lbWarnMode";
            this.lbWarnMode.Size = new System.Drawing.Size(152, 13);
            this.lbWarnMode.TabIndex = 121;
            this.lbWarnMode.Text = "Profile Change Warning Mode:";
            // 
            // cbWarnMode
            // 
            this.cbWarnMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbWarnMode.FormattingEnabled = true;
            this.cbWarnMode.Location = new System.Drawing.Point(512, 93);
            this.cbWarnMode.Name = "cbWarnMode";
            this.cbWarnMode.Size = new System.Drawing.Size(109, 21);
            this.cbWarnMode.TabIndex = 120;
            this.cbWarnMode.DropDownClosed += new System.EventHandler(this.cbWarnMode_DropDownClosed);
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(170, 149);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(43, 13);
            this.label15.TabIndex = 119;
            this.label15.Text = "minutes";
            // 
            // numExternalOverride
            // 
            this.numExternalOverride.Location = new System.Drawing.Point(111, 147);
            this.numExternalOverride.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numExternalOverride.Name = "numExternalOverride";
            this.numExternalOverride.Size = new System.Drawing.Size(53, 20);
            this.numExternalOverride.TabIndex = 118;
            this.numExternalOverride.Click += new System.EventHandler(this.numExternalOverride_Click);
            // 
            // label14
            // 
            this.label14.AutoSize = true;
            this.label14.Location = new System.Drawing.Point(19, 149);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(89, 13);
            this.label14.TabIndex = 117;
            this.label14.Text = "External override:";
            // 
            // chkEnableMotionOn
            // 
            this.chkEnableMotionOn.AutoSize = true;
            this.chkEnableMotionOn.Checked = true;
            this.chkEnableMotionOn.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkEnableMotionOn.Enabled = false;
            this.chkEnableMotionOn.Location = new System.Drawing.Point(475, 20);
            this.chkEnableMotionOn.Name = "chkEnableMotionOn";
            this.chkEnableMotionOn.Size = new System.Drawing.Size(134, 17);
            this.chkEnableMotionOn.TabIndex = 116;
            this.chkEnableMotionOn.Text = "Enable ON with motion";
            this.ttSensor.SetToolTip(this.chkEnableMotionOn, "Allow motion detected by the PIR to switch on the target group");
            this.chkEnableMotionOn.UseVisualStyleBackColor = true;
            this.chkEnableMotionOn.Visible = false;
            this.chkEnableMotionOn.Click += new System.EventHandler(this.chkEnableMotionOn_Click);
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(170, 122);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(183, 13);
            this.label7.TabIndex = 113;
            this.label7.Text = "in the Line Controller when activated";
            // 
            // numAdvancedFunction
            // 
            this.numAdvancedFunction.Location = new System.Drawing.Point(111, 120);
            this.numAdvancedFunction.Name = "numAdvancedFunction";
            this.numAdvancedFunction.Size = new System.Drawing.Size(53, 20);
            this.numAdvancedFunction.TabIndex = 112;
            this.numAdvancedFunction.Click += new System.EventHandler(this.numAdvancedFunction_Click);
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(29, 122);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(79, 13);
            this.label8.TabIndex = 111;
            this.label8.Text = "Use sequence:";
            // 
            // cmdAdvanced
            // 
            this.cmdAdvanced.Location = new System.Drawing.Point(380, 272);
            this.cmdAdvanced.Name = "cmdAdvanced";
            this.cmdAdvanced.Size = new System.Drawing.Size(75, 23);
            this.cmdAdvanced.TabIndex = 62;
            this.cmdAdvanced.Text = "Advanced";
            this.cmdAdvanced.UseVisualStyleBackColor = true;
            this.cmdAdvanced.Click += new System.EventHandler(this.cmdAdvanced_Click);
            // 
            // cbDetectionMode
            // 
            this.cbDetectionMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbDetectionMode.FormattingEnabled = true;
            this.cbDetectionMode.Items.AddRange(new object[] {
            "Presence (Automatic)",
            "Absence (Semi automatic)",
            "Disabled"});
            this.cbDetectionMode.Location = new System.Drawing.Point(111, 13);
            this.cbDetectionMode.Name = "cbDetectionMode";
            this.cbDetectionMode.Size = new System.Drawing.Size(176, 21);
            this.cbDetectionMode.TabIndex = 61;
            this.cbDetectionMode.SelectedIndexChanged += new System.EventHandler(this.cbDetectionMode_SelectedIndexChanged);
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(71, 16);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(37, 13);
            this.label6.TabIndex = 60;
            this.label6.Text = "Mode:";
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(20, 175);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(43, 13);
            this.label5.TabIndex = 59;
            this.label5.Text = "Targets";
            // 
            // groupBox3
            // 
            this.groupBox3.Location = new System.Drawing.Point(76, 172);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(367, 10);
            this.groupBox3.TabIndex = 58;
            this.groupBox3.TabStop = false;
            // 
            // chkEnabled
            // 
            this.chkEnabled.AutoSize = true;
            this.chkEnabled.Enabled = false;
            this.chkEnabled.Location = new System.Drawing.Point(129, 11);
            this.chkEnabled.Name = "chkEnabled";
            this.chkEnabled.Size = new System.Drawing.Size(65, 17);
            this.chkEnabled.TabIndex = 59;
            this.chkEnabled.Text = "Enabled";
            this.chkEnabled.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.chkEnabled.UseVisualStyleBackColor = true;
            this.chkEnabled.Visible = false;
            this.chkEnabled.CheckedChanged += new System.EventHandler(this.chkEnabled_CheckedChanged);
            // 
            // SensorControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.chkEnabled);
            this.Controls.Add(this.gbFrame);
            this.Controls.Add(this.label9);
            this.Name = "SensorControl";
            this.Size = new System.Drawing.Size(658, 345);
            ((System.ComponentModel.ISupportInitialize)(this.numSensorOnLevel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSensorIdleTime)).EndInit();
            this.gbFrame.ResumeLayout(false);
            this.gbFrame.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numExternalOverride)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numAdvancedFunction)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.ComboBox cbSensorTargetAddr4;
        private System.Windows.Forms.ComboBox cbSensorTargetAddr3;
        private System.Windows.Forms.ComboBox cbSensorTargetAddr2;
        private System.Windows.Forms.ComboBox cbSensorTargetAddr1;
        private System.Windows.Forms.NumericUpDown numSensorOnLevel;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.ComboBox cbSensorTarget4;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.ComboBox cbSensorTarget3;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox cbSensorTarget2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cbSensorTarget1;
        private System.Windows.Forms.ComboBox cbSensorIdleOff;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.NumericUpDown numSensorIdleTime;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.ComboBox cbSensorOnMode;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.GroupBox gbFrame;
        private System.Windows.Forms.ComboBox cbDetectionMode;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.Button cmdAdvanced;
        private System.Windows.Forms.CheckBox chkEnabled;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.NumericUpDown numAdvancedFunction;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.CheckBox chkEnableMotionOn;
        private System.Windows.Forms.ToolTip ttSensor;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.NumericUpDown numExternalOverride;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.ComboBox cbWarnMode;
        private System.Windows.Forms.Label lbWarnMode;
        private System.Windows.Forms.CheckBox chkSensorPing;
    }
}
