namespace SensorEdit
{
    partial class PeControl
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
            this.label9 = new System.Windows.Forms.Label();
            this.gbFrame = new System.Windows.Forms.GroupBox();
            this.chkEnableTwilight = new System.Windows.Forms.CheckBox();
            this.chkLuxFollowing = new System.Windows.Forms.CheckBox();
            this.chkDisableLuxScenes = new System.Windows.Forms.CheckBox();
            this.cbPEMode = new System.Windows.Forms.ComboBox();
            this.label6 = new System.Windows.Forms.Label();
            this.cmdUseCurrent = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.numLux = new System.Windows.Forms.NumericUpDown();
            this.label1 = new System.Windows.Forms.Label();
            this.cmdAdvanced = new System.Windows.Forms.Button();
            this.gbTargets = new System.Windows.Forms.GroupBox();
            this.cbPETarget1 = new System.Windows.Forms.ComboBox();
            this.cbPETargetAddr4 = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.cbPETargetAddr3 = new System.Windows.Forms.ComboBox();
            this.cbPETarget2 = new System.Windows.Forms.ComboBox();
            this.cbPETargetAddr2 = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.cbPETargetAddr1 = new System.Windows.Forms.ComboBox();
            this.cbPETarget3 = new System.Windows.Forms.ComboBox();
            this.label7 = new System.Windows.Forms.Label();
            this.cbPETarget4 = new System.Windows.Forms.ComboBox();
            this.label8 = new System.Windows.Forms.Label();
            this.gbFrame.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numLux)).BeginInit();
            this.gbTargets.SuspendLayout();
            this.SuspendLayout();
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(13, 11);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(95, 13);
            this.label9.TabIndex = 60;
            this.label9.Text = "Light Level Sensor";
            // 
            // gbFrame
            // 
            this.gbFrame.Controls.Add(this.chkEnableTwilight);
            this.gbFrame.Controls.Add(this.chkLuxFollowing);
            this.gbFrame.Controls.Add(this.chkDisableLuxScenes);
            this.gbFrame.Controls.Add(this.cbPEMode);
            this.gbFrame.Controls.Add(this.label6);
            this.gbFrame.Controls.Add(this.cmdUseCurrent);
            this.gbFrame.Controls.Add(this.label2);
            this.gbFrame.Controls.Add(this.numLux);
            this.gbFrame.Controls.Add(this.label1);
            this.gbFrame.Location = new System.Drawing.Point(16, 34);
            this.gbFrame.Name = "gbFrame";
            this.gbFrame.Size = new System.Drawing.Size(360, 130);
            this.gbFrame.TabIndex = 62;
            this.gbFrame.TabStop = false;
            // 
            // chkEnableTwilight
            // 
            this.chkEnableTwilight.AutoSize = true;
            this.chkEnableTwilight.Location = new System.Drawing.Point(124, 106);
            this.chkEnableTwilight.Name = "chkEnableTwilight";
            this.chkEnableTwilight.Size = new System.Drawing.Size(131, 17);
            this.chkEnableTwilight.TabIndex = 124;
            this.chkEnableTwilight.Text = "Enable Twilight switch";
            this.chkEnableTwilight.UseVisualStyleBackColor = true;
            this.chkEnableTwilight.Click += new System.EventHandler(this.chkEnableTwilight_Click);
            // 
            // chkLuxFollowing
            // 
            this.chkLuxFollowing.AutoSize = true;
            this.chkLuxFollowing.Location = new System.Drawing.Point(124, 87);
            this.chkLuxFollowing.Name = "chkLuxFollowing";
            this.chkLuxFollowing.Size = new System.Drawing.Size(142, 17);
            this.chkLuxFollowing.TabIndex = 123;
            this.chkLuxFollowing.Text = "Adjust target dynamically";
            this.chkLuxFollowing.UseVisualStyleBackColor = true;
            this.chkLuxFollowing.Click += new System.EventHandler(this.chkLuxFollowing_Click);
            // 
            // chkDisableLuxScenes
            // 
            this.chkDisableLuxScenes.AutoSize = true;
            this.chkDisableLuxScenes.Location = new System.Drawing.Point(124, 68);
            this.chkDisableLuxScenes.Name = "chkDisableLuxScenes";
            this.chkDisableLuxScenes.Size = new System.Drawing.Size(148, 17);
            this.chkDisableLuxScenes.TabIndex = 122;
            this.chkDisableLuxScenes.Text = "Disable PE for scenes 1-8";
            this.chkDisableLuxScenes.UseVisualStyleBackColor = true;
            this.chkDisableLuxScenes.Click += new System.EventHandler(this.chkDisableLuxScenes_Click);
            // 
            // cbPEMode
            // 
            this.cbPEMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPEMode.FormattingEnabled = true;
            this.cbPEMode.Items.AddRange(new object[] {
            "PE Enabled",
            "PE Disabled"});
            this.cbPEMode.Location = new System.Drawing.Point(124, 16);
            this.cbPEMode.Name = "cbPEMode";
            this.cbPEMode.Size = new System.Drawing.Size(96, 21);
            this.cbPEMode.TabIndex = 63;
            this.cbPEMode.SelectedIndexChanged += new System.EventHandler(this.cbPEMode_SelectedIndexChanged);
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(23, 24);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(37, 13);
            this.label6.TabIndex = 62;
            this.label6.Text = "Mode:";
            // 
            // cmdUseCurrent
            // 
            this.cmdUseCurrent.Location = new System.Drawing.Point(230, 39);
            this.cmdUseCurrent.Name = "cmdUseCurrent";
            this.cmdUseCurrent.Size = new System.Drawing.Size(91, 23);
            this.cmdUseCurrent.TabIndex = 4;
            this.cmdUseCurrent.Text = "Read Lux level";
            this.cmdUseCurrent.UseVisualStyleBackColor = true;
            this.cmdUseCurrent.Click += new System.EventHandler(this.cmdUseCurrent_Click);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(200, 44);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(24, 13);
            this.label2.TabIndex = 3;
            this.label2.Text = "Lux";
            // 
            // numLux
            // 
            this.numLux.DecimalPlaces = 2;
            this.numLux.Location = new System.Drawing.Point(124, 42);
            this.numLux.Maximum = new decimal(new int[] {
            32000,
            0,
            0,
            0});
            this.numLux.Name = "numLux";
            this.numLux.Size = new System.Drawing.Size(70, 20);
            this.numLux.TabIndex = 2;
            this.numLux.Click += new System.EventHandler(this.numLux_Click);
            this.numLux.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numLux_KeyPress);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(22, 44);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(96, 13);
            this.label1.TabIndex = 1;
            this.label1.Text = "Target Light Level:";
            // 
            // cmdAdvanced
            // 
            this.cmdAdvanced.Location = new System.Drawing.Point(16, 170);
            this.cmdAdvanced.Name = "cmdAdvanced";
            this.cmdAdvanced.Size = new System.Drawing.Size(75, 23);
            this.cmdAdvanced.TabIndex = 63;
            this.cmdAdvanced.Text = "Advanced";
            this.cmdAdvanced.UseVisualStyleBackColor = true;
            this.cmdAdvanced.Click += new System.EventHandler(this.cmdAdvanced_Click);
            // 
            // gbTargets
            // 
            this.gbTargets.Controls.Add(this.cbPETarget1);
            this.gbTargets.Controls.Add(this.cbPETargetAddr4);
            this.gbTargets.Controls.Add(this.label3);
            this.gbTargets.Controls.Add(this.cbPETargetAddr3);
            this.gbTargets.Controls.Add(this.cbPETarget2);
            this.gbTargets.Controls.Add(this.cbPETargetAddr2);
            this.gbTargets.Controls.Add(this.label4);
            this.gbTargets.Controls.Add(this.cbPETargetAddr1);
            this.gbTargets.Controls.Add(this.cbPETarget3);
            this.gbTargets.Controls.Add(this.label7);
            this.gbTargets.Controls.Add(this.cbPETarget4);
            this.gbTargets.Controls.Add(this.label8);
            this.gbTargets.Location = new System.Drawing.Point(16, 202);
            this.gbTargets.Name = "gbTargets";
            this.gbTargets.Size = new System.Drawing.Size(360, 134);
            this.gbTargets.TabIndex = 64;
            this.gbTargets.TabStop = false;
            this.gbTargets.Text = "Targets";
            this.gbTargets.Visible = false;
            // 
            // cbPETarget1
            // 
            this.cbPETarget1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPETarget1.FormattingEnabled = true;
            this.cbPETarget1.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Disabled"});
            this.cbPETarget1.Location = new System.Drawing.Point(124, 19);
            this.cbPETarget1.Name = "cbPETarget1";
            this.cbPETarget1.Size = new System.Drawing.Size(121, 21);
            this.cbPETarget1.TabIndex = 76;
            this.cbPETarget1.SelectedIndexChanged += new System.EventHandler(this.cbPETarget1_SelectedIndexChanged);
            // 
            // cbPETargetAddr4
            // 
            this.cbPETargetAddr4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPETargetAddr4.FormattingEnabled = true;
            this.cbPETargetAddr4.Location = new System.Drawing.Point(251, 100);
            this.cbPETargetAddr4.Name = "cbPETargetAddr4";
            this.cbPETargetAddr4.Size = new System.Drawing.Size(56, 21);
            this.cbPETargetAddr4.TabIndex = 87;
            this.cbPETargetAddr4.DropDownClosed += new System.EventHandler(this.cbPETargetAddr1_DropDownClosed);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(66, 22);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(47, 13);
            this.label3.TabIndex = 77;
            this.label3.Text = "Target 1";
            // 
            // cbPETargetAddr3
            // 
            this.cbPETargetAddr3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPETargetAddr3.FormattingEnabled = true;
            this.cbPETargetAddr3.Location = new System.Drawing.Point(251, 72);
            this.cbPETargetAddr3.Name = "cbPETargetAddr3";
            this.cbPETargetAddr3.Size = new System.Drawing.Size(56, 21);
            this.cbPETargetAddr3.TabIndex = 86;
            this.cbPETargetAddr3.DropDownClosed += new System.EventHandler(this.cbPETargetAddr1_DropDownClosed);
            // 
            // cbPETarget2
            // 
            this.cbPETarget2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPETarget2.FormattingEnabled = true;
            this.cbPETarget2.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Disabled"});
            this.cbPETarget2.Location = new System.Drawing.Point(124, 46);
            this.cbPETarget2.Name = "cbPETarget2";
            this.cbPETarget2.Size = new System.Drawing.Size(121, 21);
            this.cbPETarget2.TabIndex = 78;
            this.cbPETarget2.SelectedIndexChanged += new System.EventHandler(this.cbPETarget2_SelectedIndexChanged);
            // 
            // cbPETargetAddr2
            // 
            this.cbPETargetAddr2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPETargetAddr2.FormattingEnabled = true;
            this.cbPETargetAddr2.Location = new System.Drawing.Point(251, 46);
            this.cbPETargetAddr2.Name = "cbPETargetAddr2";
            this.cbPETargetAddr2.Size = new System.Drawing.Size(56, 21);
            this.cbPETargetAddr2.TabIndex = 85;
            this.cbPETargetAddr2.DropDownClosed += new System.EventHandler(this.cbPETargetAddr1_DropDownClosed);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(66, 49);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(47, 13);
            this.label4.TabIndex = 79;
            this.label4.Text = "Target 2";
            // 
            // cbPETargetAddr1
            // 
            this.cbPETargetAddr1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPETargetAddr1.FormattingEnabled = true;
            this.cbPETargetAddr1.Location = new System.Drawing.Point(251, 19);
            this.cbPETargetAddr1.Name = "cbPETargetAddr1";
            this.cbPETargetAddr1.Size = new System.Drawing.Size(56, 21);
            this.cbPETargetAddr1.TabIndex = 84;
            this.cbPETargetAddr1.DropDownClosed += new System.EventHandler(this.cbPETargetAddr1_DropDownClosed);
            // 
            // cbPETarget3
            // 
            this.cbPETarget3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPETarget3.FormattingEnabled = true;
            this.cbPETarget3.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Disabled"});
            this.cbPETarget3.Location = new System.Drawing.Point(124, 73);
            this.cbPETarget3.Name = "cbPETarget3";
            this.cbPETarget3.Size = new System.Drawing.Size(121, 21);
            this.cbPETarget3.TabIndex = 80;
            this.cbPETarget3.SelectedIndexChanged += new System.EventHandler(this.cbPETarget3_SelectedIndexChanged);
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(66, 76);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(47, 13);
            this.label7.TabIndex = 81;
            this.label7.Text = "Target 3";
            // 
            // cbPETarget4
            // 
            this.cbPETarget4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPETarget4.FormattingEnabled = true;
            this.cbPETarget4.Items.AddRange(new object[] {
            "Broadcast",
            "Group",
            "Address",
            "Disabled"});
            this.cbPETarget4.Location = new System.Drawing.Point(124, 100);
            this.cbPETarget4.Name = "cbPETarget4";
            this.cbPETarget4.Size = new System.Drawing.Size(121, 21);
            this.cbPETarget4.TabIndex = 82;
            this.cbPETarget4.SelectedIndexChanged += new System.EventHandler(this.cbPETarget4_SelectedIndexChanged);
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(66, 103);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(47, 13);
            this.label8.TabIndex = 83;
            this.label8.Text = "Target 4";
            // 
            // PeControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gbTargets);
            this.Controls.Add(this.cmdAdvanced);
            this.Controls.Add(this.gbFrame);
            this.Controls.Add(this.label9);
            this.Name = "PeControl";
            this.Size = new System.Drawing.Size(390, 344);
            this.Load += new System.EventHandler(this.PEControl_Load);
            this.gbFrame.ResumeLayout(false);
            this.gbFrame.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numLux)).EndInit();
            this.gbTargets.ResumeLayout(false);
            this.gbTargets.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.GroupBox gbFrame;
        private System.Windows.Forms.Button cmdUseCurrent;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.NumericUpDown numLux;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cbPEMode;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Button cmdAdvanced;
        private System.Windows.Forms.CheckBox chkLuxFollowing;
        private System.Windows.Forms.CheckBox chkDisableLuxScenes;
        private System.Windows.Forms.CheckBox chkEnableTwilight;
        private System.Windows.Forms.GroupBox gbTargets;
        private System.Windows.Forms.ComboBox cbPETarget1;
        private System.Windows.Forms.ComboBox cbPETargetAddr4;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.ComboBox cbPETargetAddr3;
        private System.Windows.Forms.ComboBox cbPETarget2;
        private System.Windows.Forms.ComboBox cbPETargetAddr2;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.ComboBox cbPETargetAddr1;
        private System.Windows.Forms.ComboBox cbPETarget3;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.ComboBox cbPETarget4;
        private System.Windows.Forms.Label label8;
    }
}
