namespace SensorEdit {
	partial class SwitchControl {
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose ( bool disposing ) {
			if ( disposing && ( components != null ) ) {
				components.Dispose ();
			}
			base.Dispose ( disposing );
		}

		#region Component Designer generated code

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent () {
			this.components = new System.ComponentModel.Container();
			this.groupBox4 = new System.Windows.Forms.GroupBox();
			this.cbLEDColor = new System.Windows.Forms.ComboBox();
			this.lbLEDColor = new System.Windows.Forms.Label();
			this.cbNormallyOpen = new System.Windows.Forms.ComboBox();
			this.lbSensorType = new System.Windows.Forms.Label();
			this.cboSeqFlags = new System.Windows.Forms.ComboBox();
			this.chkDisableToggleOn = new System.Windows.Forms.CheckBox();
			this.cmdProfileSequence = new System.Windows.Forms.Button();
			this.lbOverrideSequence = new System.Windows.Forms.Label();
			this.cboOverrideSequence = new System.Windows.Forms.ComboBox();
			this.chkOnAndUp = new System.Windows.Forms.CheckBox();
			this.lbProfileSequence = new System.Windows.Forms.Label();
			this.cboSequenceTrigger = new System.Windows.Forms.ComboBox();
			this.lbOverrideMode = new System.Windows.Forms.Label();
			this.cboOverrideMode = new System.Windows.Forms.ComboBox();
			this.label7 = new System.Windows.Forms.Label();
			this.cmdSequence = new System.Windows.Forms.Button();
			this.numLEDBrightness = new System.Windows.Forms.NumericUpDown();
			this.numAdvancedFunction = new System.Windows.Forms.NumericUpDown();
			this.label11 = new System.Windows.Forms.Label();
			this.numActionValue4 = new System.Windows.Forms.NumericUpDown();
			this.cmdAdvanced = new System.Windows.Forms.Button();
			this.cbAction4 = new System.Windows.Forms.ComboBox();
			this.numActionValue3 = new System.Windows.Forms.NumericUpDown();
			this.numActionValue2 = new System.Windows.Forms.NumericUpDown();
			this.cbAction3 = new System.Windows.Forms.ComboBox();
			this.numActionValue1 = new System.Windows.Forms.NumericUpDown();
			this.cbLEDMode = new System.Windows.Forms.ComboBox();
			this.cbAction2 = new System.Windows.Forms.ComboBox();
			this.lbLEDMode = new System.Windows.Forms.Label();
			this.lbLEDBrightness = new System.Windows.Forms.Label();
			this.cbAction1 = new System.Windows.Forms.ComboBox();
			this.label6 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.cbSwitchType = new System.Windows.Forms.ComboBox();
			this.cbSwitchTargetAddr4 = new System.Windows.Forms.ComboBox();
			this.cbSwitchTargetAddr3 = new System.Windows.Forms.ComboBox();
			this.cbSwitchTargetAddr2 = new System.Windows.Forms.ComboBox();
			this.cbSwitchTargetAddr1 = new System.Windows.Forms.ComboBox();
			this.label4 = new System.Windows.Forms.Label();
			this.cbSwitchTarget4 = new System.Windows.Forms.ComboBox();
			this.label3 = new System.Windows.Forms.Label();
			this.cbSwitchTarget3 = new System.Windows.Forms.ComboBox();
			this.label2 = new System.Windows.Forms.Label();
			this.cbSwitchTarget2 = new System.Windows.Forms.ComboBox();
			this.label1 = new System.Windows.Forms.Label();
			this.cbSwitchTarget1 = new System.Windows.Forms.ComboBox();
			this.label10 = new System.Windows.Forms.Label();
			this.ttAdvancedFunction = new System.Windows.Forms.ToolTip(this.components);
			this.groupBox4.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numLEDBrightness)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numAdvancedFunction)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numActionValue4)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numActionValue3)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numActionValue2)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numActionValue1)).BeginInit();
			this.SuspendLayout();
			// 
			// groupBox4
			// 
			this.groupBox4.Controls.Add(this.cbLEDColor);
			this.groupBox4.Controls.Add(this.lbLEDColor);
			this.groupBox4.Controls.Add(this.cbNormallyOpen);
			this.groupBox4.Controls.Add(this.lbSensorType);
			this.groupBox4.Controls.Add(this.cboSeqFlags);
			this.groupBox4.Controls.Add(this.chkDisableToggleOn);
			this.groupBox4.Controls.Add(this.cmdProfileSequence);
			this.groupBox4.Controls.Add(this.lbOverrideSequence);
			this.groupBox4.Controls.Add(this.cboOverrideSequence);
			this.groupBox4.Controls.Add(this.chkOnAndUp);
			this.groupBox4.Controls.Add(this.lbProfileSequence);
			this.groupBox4.Controls.Add(this.cboSequenceTrigger);
			this.groupBox4.Controls.Add(this.lbOverrideMode);
			this.groupBox4.Controls.Add(this.cboOverrideMode);
			this.groupBox4.Controls.Add(this.label7);
			this.groupBox4.Controls.Add(this.cmdSequence);
			this.groupBox4.Controls.Add(this.numLEDBrightness);
			this.groupBox4.Controls.Add(this.numAdvancedFunction);
			this.groupBox4.Controls.Add(this.label11);
			this.groupBox4.Controls.Add(this.numActionValue4);
			this.groupBox4.Controls.Add(this.cmdAdvanced);
			this.groupBox4.Controls.Add(this.cbAction4);
			this.groupBox4.Controls.Add(this.numActionValue3);
			this.groupBox4.Controls.Add(this.numActionValue2);
			this.groupBox4.Controls.Add(this.cbAction3);
			this.groupBox4.Controls.Add(this.numActionValue1);
			this.groupBox4.Controls.Add(this.cbLEDMode);
			this.groupBox4.Controls.Add(this.cbAction2);
			this.groupBox4.Controls.Add(this.lbLEDMode);
			this.groupBox4.Controls.Add(this.lbLEDBrightness);
			this.groupBox4.Controls.Add(this.cbAction1);
			this.groupBox4.Controls.Add(this.label6);
			this.groupBox4.Controls.Add(this.label5);
			this.groupBox4.Controls.Add(this.cbSwitchType);
			this.groupBox4.Controls.Add(this.cbSwitchTargetAddr4);
			this.groupBox4.Controls.Add(this.cbSwitchTargetAddr3);
			this.groupBox4.Controls.Add(this.cbSwitchTargetAddr2);
			this.groupBox4.Controls.Add(this.cbSwitchTargetAddr1);
			this.groupBox4.Controls.Add(this.label4);
			this.groupBox4.Controls.Add(this.cbSwitchTarget4);
			this.groupBox4.Controls.Add(this.label3);
			this.groupBox4.Controls.Add(this.cbSwitchTarget3);
			this.groupBox4.Controls.Add(this.label2);
			this.groupBox4.Controls.Add(this.cbSwitchTarget2);
			this.groupBox4.Controls.Add(this.label1);
			this.groupBox4.Controls.Add(this.cbSwitchTarget1);
			this.groupBox4.Location = new System.Drawing.Point(17, 23);
			this.groupBox4.Name = "groupBox4";
			this.groupBox4.Size = new System.Drawing.Size(665, 286);
			this.groupBox4.TabIndex = 82;
			this.groupBox4.TabStop = false;
			// 
			// cbLEDColor
			// 
			this.cbLEDColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbLEDColor.FormattingEnabled = true;
			this.cbLEDColor.Items.AddRange(new object[] {
            "Red",
            "Green",
            "Orange",
            "Disabled"});
			this.cbLEDColor.Location = new System.Drawing.Point(131, 119);
			this.cbLEDColor.Name = "cbLEDColor";
			this.cbLEDColor.Size = new System.Drawing.Size(143, 21);
			this.cbLEDColor.TabIndex = 124;
			this.cbLEDColor.DropDownClosed += new System.EventHandler(this.cbLEDColor_DropDownClosed);
			// 
			// lbLEDColor
			// 
			this.lbLEDColor.AutoSize = true;
			this.lbLEDColor.Location = new System.Drawing.Point(58, 122);
			this.lbLEDColor.Name = "lbLEDColor";
			this.lbLEDColor.Size = new System.Drawing.Size(58, 13);
			this.lbLEDColor.TabIndex = 123;
			this.lbLEDColor.Text = "LED Color:";
			// 
			// cbNormallyOpen
			// 
			this.cbNormallyOpen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbNormallyOpen.FormattingEnabled = true;
			this.cbNormallyOpen.Items.AddRange(new object[] {
            "Normally open",
            "Normally closed"});
			this.cbNormallyOpen.Location = new System.Drawing.Point(130, 146);
			this.cbNormallyOpen.Name = "cbNormallyOpen";
			this.cbNormallyOpen.Size = new System.Drawing.Size(121, 21);
			this.cbNormallyOpen.TabIndex = 121;
			this.cbNormallyOpen.SelectedIndexChanged += new System.EventHandler(this.cbNormallyOpen_SelectedIndexChanged);
			// 
			// lbSensorType
			// 
			this.lbSensorType.AutoSize = true;
			this.lbSensorType.Location = new System.Drawing.Point(29, 149);
			this.lbSensorType.Name = "lbSensorType";
			this.lbSensorType.Size = new System.Drawing.Size(87, 13);
			this.lbSensorType.TabIndex = 122;
			this.lbSensorType.Text = "Connection type:";
			// 
			// cboSeqFlags
			// 
			this.cboSeqFlags.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboSeqFlags.FormattingEnabled = true;
			this.cboSeqFlags.Items.AddRange(new object[] {
            "Always",
            "Only if ON",
            "Send OFF if off",
            "Use index"});
			this.cboSeqFlags.Location = new System.Drawing.Point(293, 40);
			this.cboSeqFlags.Name = "cboSeqFlags";
			this.cboSeqFlags.Size = new System.Drawing.Size(116, 21);
			this.cboSeqFlags.TabIndex = 120;
			this.cboSeqFlags.DropDownClosed += new System.EventHandler(this.cboSeqFlags_DropDownClosed);
			// 
			// chkDisableToggleOn
			// 
			this.chkDisableToggleOn.AutoSize = true;
			this.chkDisableToggleOn.Location = new System.Drawing.Point(420, 142);
			this.chkDisableToggleOn.Name = "chkDisableToggleOn";
			this.chkDisableToggleOn.Size = new System.Drawing.Size(89, 17);
			this.chkDisableToggleOn.TabIndex = 119;
			this.chkDisableToggleOn.Text = "Smart Toggle";
			this.chkDisableToggleOn.UseVisualStyleBackColor = true;
			this.chkDisableToggleOn.Click += new System.EventHandler(this.chkDisableToggleOn_Click);
			// 
			// cmdProfileSequence
			// 
			this.cmdProfileSequence.Location = new System.Drawing.Point(584, 200);
			this.cmdProfileSequence.Name = "cmdProfileSequence";
			this.cmdProfileSequence.Size = new System.Drawing.Size(75, 23);
			this.cmdProfileSequence.TabIndex = 110;
			this.cmdProfileSequence.Text = "Profile Seq";
			this.cmdProfileSequence.UseVisualStyleBackColor = true;
			this.cmdProfileSequence.Click += new System.EventHandler(this.cmdProfileSequence_Click);
			// 
			// lbOverrideSequence
			// 
			this.lbOverrideSequence.AutoSize = true;
			this.lbOverrideSequence.Location = new System.Drawing.Point(264, 231);
			this.lbOverrideSequence.Name = "lbOverrideSequence";
			this.lbOverrideSequence.Size = new System.Drawing.Size(102, 13);
			this.lbOverrideSequence.TabIndex = 118;
			this.lbOverrideSequence.Text = "Override Sequence:";
			// 
			// cboOverrideSequence
			// 
			this.cboOverrideSequence.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboOverrideSequence.FormattingEnabled = true;
			this.cboOverrideSequence.Items.AddRange(new object[] {
            "Disabled",
            "Sequence One",
            "Sequence Two"});
			this.cboOverrideSequence.Location = new System.Drawing.Point(367, 228);
			this.cboOverrideSequence.Name = "cboOverrideSequence";
			this.cboOverrideSequence.Size = new System.Drawing.Size(134, 21);
			this.cboOverrideSequence.TabIndex = 117;
			this.cboOverrideSequence.SelectedIndexChanged += new System.EventHandler(this.cboOverrideSequence_SelectedIndexChanged);
			// 
			// chkOnAndUp
			// 
			this.chkOnAndUp.AutoSize = true;
			this.chkOnAndUp.Location = new System.Drawing.Point(420, 119);
			this.chkOnAndUp.Name = "chkOnAndUp";
			this.chkOnAndUp.Size = new System.Drawing.Size(107, 17);
			this.chkOnAndUp.TabIndex = 116;
			this.chkOnAndUp.Text = "Dim Up From Off ";
			this.chkOnAndUp.UseVisualStyleBackColor = true;
			this.chkOnAndUp.Click += new System.EventHandler(this.chkOnAndUp_Click);
			// 
			// lbProfileSequence
			// 
			this.lbProfileSequence.AutoSize = true;
			this.lbProfileSequence.Location = new System.Drawing.Point(252, 204);
			this.lbProfileSequence.Name = "lbProfileSequence";
			this.lbProfileSequence.Size = new System.Drawing.Size(114, 13);
			this.lbProfileSequence.TabIndex = 114;
			this.lbProfileSequence.Text = "Run Profile Sequence:";
			// 
			// cboSequenceTrigger
			// 
			this.cboSequenceTrigger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboSequenceTrigger.FormattingEnabled = true;
			this.cboSequenceTrigger.Items.AddRange(new object[] {
            "Only if OFF",
            "Only if ON",
            "Always",
            "Never"});
			this.cboSequenceTrigger.Location = new System.Drawing.Point(367, 201);
			this.cboSequenceTrigger.Name = "cboSequenceTrigger";
			this.cboSequenceTrigger.Size = new System.Drawing.Size(134, 21);
			this.cboSequenceTrigger.TabIndex = 113;
			this.cboSequenceTrigger.SelectedIndexChanged += new System.EventHandler(this.cboSequenceTrigger_SelectedIndexChanged);
			// 
			// lbOverrideMode
			// 
			this.lbOverrideMode.AutoSize = true;
			this.lbOverrideMode.Location = new System.Drawing.Point(286, 258);
			this.lbOverrideMode.Name = "lbOverrideMode";
			this.lbOverrideMode.Size = new System.Drawing.Size(80, 13);
			this.lbOverrideMode.TabIndex = 112;
			this.lbOverrideMode.Text = "Override Mode:";
			// 
			// cboOverrideMode
			// 
			this.cboOverrideMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboOverrideMode.FormattingEnabled = true;
			this.cboOverrideMode.Items.AddRange(new object[] {
            "Commands cancel sequence",
            "Commands cancel sequence (Ignore Dim commands)",
            "Do not cancel sequence"});
			this.cboOverrideMode.Location = new System.Drawing.Point(367, 255);
			this.cboOverrideMode.Name = "cboOverrideMode";
			this.cboOverrideMode.Size = new System.Drawing.Size(292, 21);
			this.cboOverrideMode.TabIndex = 111;
			this.cboOverrideMode.SelectedIndexChanged += new System.EventHandler(this.cboOverrideMode_SelectedIndexChanged);
			// 
			// label7
			// 
			this.label7.AutoSize = true;
			this.label7.Location = new System.Drawing.Point(184, 43);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(103, 13);
			this.label7.TabIndex = 110;
			this.label7.Text = "in the Line Controller";
			// 
			// cmdSequence
			// 
			this.cmdSequence.Location = new System.Drawing.Point(584, 226);
			this.cmdSequence.Name = "cmdSequence";
			this.cmdSequence.Size = new System.Drawing.Size(75, 23);
			this.cmdSequence.TabIndex = 109;
			this.cmdSequence.Text = "Sequences";
			this.cmdSequence.UseVisualStyleBackColor = true;
			this.cmdSequence.Click += new System.EventHandler(this.cmdSequence_Click);
			// 
			// numLEDBrightness
			// 
			this.numLEDBrightness.Location = new System.Drawing.Point(131, 93);
			this.numLEDBrightness.Maximum = new decimal(new int[] {
            20,
            0,
            0,
            0});
			this.numLEDBrightness.Name = "numLEDBrightness";
			this.numLEDBrightness.Size = new System.Drawing.Size(53, 20);
			this.numLEDBrightness.TabIndex = 108;
			this.numLEDBrightness.Click += new System.EventHandler(this.numAdvancedFunction_Click);
			// 
			// numAdvancedFunction
			// 
			this.numAdvancedFunction.Location = new System.Drawing.Point(131, 40);
			this.numAdvancedFunction.Name = "numAdvancedFunction";
			this.numAdvancedFunction.Size = new System.Drawing.Size(53, 20);
			this.numAdvancedFunction.TabIndex = 107;
			this.ttAdvancedFunction.SetToolTip(this.numAdvancedFunction, "Sequences 1 to 32.  A value of 255 cancels the running sequence in the Line Contr" +
        "oller.");
			this.numAdvancedFunction.Click += new System.EventHandler(this.numAdvancedFunction_Click);
			// 
			// label11
			// 
			this.label11.AutoSize = true;
			this.label11.Location = new System.Drawing.Point(364, 16);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(45, 13);
			this.label11.TabIndex = 106;
			this.label11.Text = "Actions:";
			// 
			// numActionValue4
			// 
			this.numActionValue4.Location = new System.Drawing.Point(616, 93);
			this.numActionValue4.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
			this.numActionValue4.Name = "numActionValue4";
			this.numActionValue4.Size = new System.Drawing.Size(43, 20);
			this.numActionValue4.TabIndex = 72;
			this.numActionValue4.Click += new System.EventHandler(this.numAdvancedFunction_Click);
			// 
			// cmdAdvanced
			// 
			this.cmdAdvanced.Location = new System.Drawing.Point(584, 174);
			this.cmdAdvanced.Name = "cmdAdvanced";
			this.cmdAdvanced.Size = new System.Drawing.Size(75, 23);
			this.cmdAdvanced.TabIndex = 82;
			this.cmdAdvanced.Text = "Advanced";
			this.cmdAdvanced.UseVisualStyleBackColor = true;
			this.cmdAdvanced.Click += new System.EventHandler(this.cmdAdvanced_Click);
			// 
			// cbAction4
			// 
			this.cbAction4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbAction4.FormattingEnabled = true;
			this.cbAction4.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Empty"});
			this.cbAction4.Location = new System.Drawing.Point(420, 92);
			this.cbAction4.Name = "cbAction4";
			this.cbAction4.Size = new System.Drawing.Size(191, 21);
			this.cbAction4.TabIndex = 68;
			this.cbAction4.SelectedIndexChanged += new System.EventHandler(this.cbAction4_SelectedIndexChanged);
			// 
			// numActionValue3
			// 
			this.numActionValue3.Location = new System.Drawing.Point(617, 66);
			this.numActionValue3.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
			this.numActionValue3.Name = "numActionValue3";
			this.numActionValue3.Size = new System.Drawing.Size(42, 20);
			this.numActionValue3.TabIndex = 71;
			this.numActionValue3.Click += new System.EventHandler(this.numAdvancedFunction_Click);
			// 
			// numActionValue2
			// 
			this.numActionValue2.Location = new System.Drawing.Point(616, 40);
			this.numActionValue2.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
			this.numActionValue2.Name = "numActionValue2";
			this.numActionValue2.Size = new System.Drawing.Size(43, 20);
			this.numActionValue2.TabIndex = 70;
			this.numActionValue2.Click += new System.EventHandler(this.numAdvancedFunction_Click);
			// 
			// cbAction3
			// 
			this.cbAction3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbAction3.FormattingEnabled = true;
			this.cbAction3.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Empty"});
			this.cbAction3.Location = new System.Drawing.Point(420, 65);
			this.cbAction3.Name = "cbAction3";
			this.cbAction3.Size = new System.Drawing.Size(191, 21);
			this.cbAction3.TabIndex = 67;
			this.cbAction3.SelectedIndexChanged += new System.EventHandler(this.cbAction3_SelectedIndexChanged);
			// 
			// numActionValue1
			// 
			this.numActionValue1.Location = new System.Drawing.Point(616, 13);
			this.numActionValue1.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
			this.numActionValue1.Name = "numActionValue1";
			this.numActionValue1.Size = new System.Drawing.Size(43, 20);
			this.numActionValue1.TabIndex = 69;
			this.numActionValue1.Click += new System.EventHandler(this.numAdvancedFunction_Click);
			// 
			// cbLEDMode
			// 
			this.cbLEDMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbLEDMode.FormattingEnabled = true;
			this.cbLEDMode.Items.AddRange(new object[] {
            "Communication Status",
            "Group Status",
            "Scene Status",
            "Night Light",
            "Disabled",
            "Toggle",
            "Motion",
            "Eco"});
			this.cbLEDMode.Location = new System.Drawing.Point(131, 66);
			this.cbLEDMode.Name = "cbLEDMode";
			this.cbLEDMode.Size = new System.Drawing.Size(143, 21);
			this.cbLEDMode.TabIndex = 103;
			this.cbLEDMode.SelectedIndexChanged += new System.EventHandler(this.cbLEDMode_SelectedIndexChanged);
			// 
			// cbAction2
			// 
			this.cbAction2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbAction2.FormattingEnabled = true;
			this.cbAction2.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Empty"});
			this.cbAction2.Location = new System.Drawing.Point(420, 39);
			this.cbAction2.Name = "cbAction2";
			this.cbAction2.Size = new System.Drawing.Size(191, 21);
			this.cbAction2.TabIndex = 66;
			this.cbAction2.SelectedIndexChanged += new System.EventHandler(this.cbAction2_SelectedIndexChanged);
			// 
			// lbLEDMode
			// 
			this.lbLEDMode.AutoSize = true;
			this.lbLEDMode.Location = new System.Drawing.Point(55, 69);
			this.lbLEDMode.Name = "lbLEDMode";
			this.lbLEDMode.Size = new System.Drawing.Size(61, 13);
			this.lbLEDMode.TabIndex = 102;
			this.lbLEDMode.Text = "LED Mode:";
			// 
			// lbLEDBrightness
			// 
			this.lbLEDBrightness.AutoSize = true;
			this.lbLEDBrightness.Location = new System.Drawing.Point(33, 94);
			this.lbLEDBrightness.Name = "lbLEDBrightness";
			this.lbLEDBrightness.Size = new System.Drawing.Size(83, 13);
			this.lbLEDBrightness.TabIndex = 100;
			this.lbLEDBrightness.Text = "LED Brightness:";
			// 
			// cbAction1
			// 
			this.cbAction1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbAction1.FormattingEnabled = true;
			this.cbAction1.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Empty"});
			this.cbAction1.Location = new System.Drawing.Point(420, 13);
			this.cbAction1.Name = "cbAction1";
			this.cbAction1.Size = new System.Drawing.Size(191, 21);
			this.cbAction1.TabIndex = 65;
			this.cbAction1.SelectedIndexChanged += new System.EventHandler(this.cbAction1_SelectedIndexChanged);
			// 
			// label6
			// 
			this.label6.AutoSize = true;
			this.label6.Location = new System.Drawing.Point(35, 43);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(81, 13);
			this.label6.TabIndex = 98;
			this.label6.Text = "Use Sequence:";
			// 
			// label5
			// 
			this.label5.AutoSize = true;
			this.label5.Location = new System.Drawing.Point(47, 16);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(69, 13);
			this.label5.TabIndex = 96;
			this.label5.Text = "Switch Type:";
			// 
			// cbSwitchType
			// 
			this.cbSwitchType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbSwitchType.FormattingEnabled = true;
			this.cbSwitchType.Location = new System.Drawing.Point(131, 13);
			this.cbSwitchType.Name = "cbSwitchType";
			this.cbSwitchType.Size = new System.Drawing.Size(121, 21);
			this.cbSwitchType.TabIndex = 95;
			this.cbSwitchType.SelectedIndexChanged += new System.EventHandler(this.cbSwitchType_SelectedIndexChanged);
			this.cbSwitchType.DropDownClosed += new System.EventHandler(this.cbSwitchType_DropDownClosed);
			// 
			// cbSwitchTargetAddr4
			// 
			this.cbSwitchTargetAddr4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbSwitchTargetAddr4.FormattingEnabled = true;
			this.cbSwitchTargetAddr4.Location = new System.Drawing.Point(195, 252);
			this.cbSwitchTargetAddr4.Name = "cbSwitchTargetAddr4";
			this.cbSwitchTargetAddr4.Size = new System.Drawing.Size(56, 21);
			this.cbSwitchTargetAddr4.TabIndex = 94;
			this.cbSwitchTargetAddr4.DropDownClosed += new System.EventHandler(this.cbSwitchTargetAddr1_DropDownClosed);
			// 
			// cbSwitchTargetAddr3
			// 
			this.cbSwitchTargetAddr3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbSwitchTargetAddr3.FormattingEnabled = true;
			this.cbSwitchTargetAddr3.Location = new System.Drawing.Point(195, 225);
			this.cbSwitchTargetAddr3.Name = "cbSwitchTargetAddr3";
			this.cbSwitchTargetAddr3.Size = new System.Drawing.Size(56, 21);
			this.cbSwitchTargetAddr3.TabIndex = 93;
			this.cbSwitchTargetAddr3.DropDownClosed += new System.EventHandler(this.cbSwitchTargetAddr1_DropDownClosed);
			// 
			// cbSwitchTargetAddr2
			// 
			this.cbSwitchTargetAddr2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbSwitchTargetAddr2.FormattingEnabled = true;
			this.cbSwitchTargetAddr2.Location = new System.Drawing.Point(195, 198);
			this.cbSwitchTargetAddr2.Name = "cbSwitchTargetAddr2";
			this.cbSwitchTargetAddr2.Size = new System.Drawing.Size(56, 21);
			this.cbSwitchTargetAddr2.TabIndex = 92;
			this.cbSwitchTargetAddr2.DropDownClosed += new System.EventHandler(this.cbSwitchTargetAddr1_DropDownClosed);
			// 
			// cbSwitchTargetAddr1
			// 
			this.cbSwitchTargetAddr1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbSwitchTargetAddr1.FormattingEnabled = true;
			this.cbSwitchTargetAddr1.Location = new System.Drawing.Point(195, 171);
			this.cbSwitchTargetAddr1.Name = "cbSwitchTargetAddr1";
			this.cbSwitchTargetAddr1.Size = new System.Drawing.Size(56, 21);
			this.cbSwitchTargetAddr1.TabIndex = 91;
			this.cbSwitchTargetAddr1.DropDownClosed += new System.EventHandler(this.cbSwitchTargetAddr1_DropDownClosed);
			// 
			// label4
			// 
			this.label4.AutoSize = true;
			this.label4.Location = new System.Drawing.Point(10, 255);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(47, 13);
			this.label4.TabIndex = 90;
			this.label4.Text = "Target 4";
			// 
			// cbSwitchTarget4
			// 
			this.cbSwitchTarget4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbSwitchTarget4.FormattingEnabled = true;
			this.cbSwitchTarget4.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Disabled"});
			this.cbSwitchTarget4.Location = new System.Drawing.Point(68, 252);
			this.cbSwitchTarget4.Name = "cbSwitchTarget4";
			this.cbSwitchTarget4.Size = new System.Drawing.Size(121, 21);
			this.cbSwitchTarget4.TabIndex = 89;
			this.cbSwitchTarget4.SelectedIndexChanged += new System.EventHandler(this.cbSwitchTarget4_SelectedIndexChanged);
			// 
			// label3
			// 
			this.label3.AutoSize = true;
			this.label3.Location = new System.Drawing.Point(10, 228);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(47, 13);
			this.label3.TabIndex = 88;
			this.label3.Text = "Target 3";
			// 
			// cbSwitchTarget3
			// 
			this.cbSwitchTarget3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbSwitchTarget3.FormattingEnabled = true;
			this.cbSwitchTarget3.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Disabled"});
			this.cbSwitchTarget3.Location = new System.Drawing.Point(68, 225);
			this.cbSwitchTarget3.Name = "cbSwitchTarget3";
			this.cbSwitchTarget3.Size = new System.Drawing.Size(121, 21);
			this.cbSwitchTarget3.TabIndex = 87;
			this.cbSwitchTarget3.SelectedIndexChanged += new System.EventHandler(this.cbSwitchTarget3_SelectedIndexChanged);
			// 
			// label2
			// 
			this.label2.AutoSize = true;
			this.label2.Location = new System.Drawing.Point(10, 201);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(47, 13);
			this.label2.TabIndex = 86;
			this.label2.Text = "Target 2";
			// 
			// cbSwitchTarget2
			// 
			this.cbSwitchTarget2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbSwitchTarget2.FormattingEnabled = true;
			this.cbSwitchTarget2.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Disabled"});
			this.cbSwitchTarget2.Location = new System.Drawing.Point(68, 198);
			this.cbSwitchTarget2.Name = "cbSwitchTarget2";
			this.cbSwitchTarget2.Size = new System.Drawing.Size(121, 21);
			this.cbSwitchTarget2.TabIndex = 85;
			this.cbSwitchTarget2.SelectedIndexChanged += new System.EventHandler(this.cbSwitchTarget2_SelectedIndexChanged);
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(10, 174);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(47, 13);
			this.label1.TabIndex = 84;
			this.label1.Text = "Target 1";
			// 
			// cbSwitchTarget1
			// 
			this.cbSwitchTarget1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbSwitchTarget1.FormattingEnabled = true;
			this.cbSwitchTarget1.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Disabled"});
			this.cbSwitchTarget1.Location = new System.Drawing.Point(68, 171);
			this.cbSwitchTarget1.Name = "cbSwitchTarget1";
			this.cbSwitchTarget1.Size = new System.Drawing.Size(121, 21);
			this.cbSwitchTarget1.TabIndex = 83;
			this.cbSwitchTarget1.SelectedIndexChanged += new System.EventHandler(this.cbSwitchTarget1_SelectedIndexChanged);
			// 
			// label10
			// 
			this.label10.AutoSize = true;
			this.label10.Location = new System.Drawing.Point(13, 7);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(39, 13);
			this.label10.TabIndex = 83;
			this.label10.Text = "Switch";
			// 
			// ttAdvancedFunction
			// 
			this.ttAdvancedFunction.ShowAlways = true;
			this.ttAdvancedFunction.ToolTipTitle = "Advanced Function";
			// 
			// SwitchControl
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.label10);
			this.Controls.Add(this.groupBox4);
			this.Name = "SwitchControl";
			this.Size = new System.Drawing.Size(707, 323);
			this.groupBox4.ResumeLayout(false);
			this.groupBox4.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numLEDBrightness)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numAdvancedFunction)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numActionValue4)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numActionValue3)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numActionValue2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numActionValue1)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		private System.Windows.Forms.GroupBox groupBox4;
		private System.Windows.Forms.Button cmdAdvanced;
		private System.Windows.Forms.ComboBox cbLEDMode;
		private System.Windows.Forms.Label lbLEDMode;
		private System.Windows.Forms.Label lbLEDBrightness;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.NumericUpDown numActionValue4;
		private System.Windows.Forms.NumericUpDown numActionValue3;
		private System.Windows.Forms.NumericUpDown numActionValue2;
		private System.Windows.Forms.NumericUpDown numActionValue1;
		private System.Windows.Forms.ComboBox cbAction4;
		private System.Windows.Forms.ComboBox cbAction3;
		private System.Windows.Forms.ComboBox cbAction2;
		private System.Windows.Forms.ComboBox cbAction1;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.ComboBox cbSwitchType;
		private System.Windows.Forms.ComboBox cbSwitchTargetAddr4;
		private System.Windows.Forms.ComboBox cbSwitchTargetAddr3;
		private System.Windows.Forms.ComboBox cbSwitchTargetAddr2;
		private System.Windows.Forms.ComboBox cbSwitchTargetAddr1;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.ComboBox cbSwitchTarget4;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.ComboBox cbSwitchTarget3;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.ComboBox cbSwitchTarget2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.ComboBox cbSwitchTarget1;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.NumericUpDown numLEDBrightness;
		private System.Windows.Forms.NumericUpDown numAdvancedFunction;
		private System.Windows.Forms.Button cmdSequence;
		private System.Windows.Forms.ToolTip ttAdvancedFunction;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.Label lbOverrideMode;
		private System.Windows.Forms.ComboBox cboOverrideMode;
		private System.Windows.Forms.Button cmdProfileSequence;
		private System.Windows.Forms.Label lbProfileSequence;
		private System.Windows.Forms.ComboBox cboSequenceTrigger;
		private System.Windows.Forms.CheckBox chkOnAndUp;
		private System.Windows.Forms.Label lbOverrideSequence;
		private System.Windows.Forms.ComboBox cboOverrideSequence;
		private System.Windows.Forms.ComboBox cboSeqFlags;
		private System.Windows.Forms.CheckBox chkDisableToggleOn;
		private System.Windows.Forms.Label lbSensorType;
		private System.Windows.Forms.ComboBox cbNormallyOpen;
		private System.Windows.Forms.ComboBox cbLEDColor;
		private System.Windows.Forms.Label lbLEDColor;
	}
}
