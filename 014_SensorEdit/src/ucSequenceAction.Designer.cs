namespace SensorEdit
{
    partial class ucSequenceAction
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
            this.cbCmd = new System.Windows.Forms.ComboBox();
            this.numCustom = new System.Windows.Forms.NumericUpDown();
            ((System.ComponentModel.ISupportInitialize)(this.numCustom)).BeginInit();
            this.SuspendLayout();
            // 
            // cbCmd
            // 
            this.cbCmd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbCmd.FormattingEnabled = true;
            this.cbCmd.Location = new System.Drawing.Point(0, 0);
            this.cbCmd.Name = "cbCmd";
            this.cbCmd.Size = new System.Drawing.Size(126, 21);
            this.cbCmd.TabIndex = 1;
            this.cbCmd.SelectedIndexChanged += new System.EventHandler(this.cbCmd_SelectedIndexChanged);
            // 
            // numCustom
            // 
            this.numCustom.Location = new System.Drawing.Point(29, 30);
            this.numCustom.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numCustom.Name = "numCustom";
            this.numCustom.Size = new System.Drawing.Size(68, 20);
            this.numCustom.TabIndex = 2;
            this.numCustom.Click += new System.EventHandler(this.numCustom_Click);
            // 
            // ucSequenceAction
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.numCustom);
            this.Controls.Add(this.cbCmd);
            this.Name = "ucSequenceAction";
            this.Size = new System.Drawing.Size(126, 53);
            this.Load += new System.EventHandler(this.ucSequenceAction_Load);
            ((System.ComponentModel.ISupportInitialize)(this.numCustom)).EndInit();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.ComboBox cbCmd;
        private System.Windows.Forms.NumericUpDown numCustom;
    }
}
