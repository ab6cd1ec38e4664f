namespace SensorEdit
{
    partial class PEControl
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
            this.gbFrame.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numLux)).BeginInit();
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
            // PEControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.cmdAdvanced);
            this.Controls.Add(this.gbFrame);
            this.Controls.Add(this.label9);
            this.Name = "PEControl";
            this.Size = new System.Drawing.Size(390, 207);
            this.Load += new System.EventHandler(this.PEControl_Load);
            this.gbFrame.ResumeLayout(false);
            this.gbFrame.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numLux)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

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
    }
}
