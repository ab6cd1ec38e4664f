namespace Controllers
{
    partial class dlgSuspend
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
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.dtSuspend = new System.Windows.Forms.DateTimePicker();
            this.rdSuspendScheduled = new System.Windows.Forms.RadioButton();
            this.rbSuspendNow = new System.Windows.Forms.RadioButton();
            this.rbSuspendNo = new System.Windows.Forms.RadioButton();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.dtReinstate = new System.Windows.Forms.DateTimePicker();
            this.rbReinstateSchedule = new System.Windows.Forms.RadioButton();
            this.rbReinstateNow = new System.Windows.Forms.RadioButton();
            this.rbReinstateNo = new System.Windows.Forms.RadioButton();
            this.cmOK = new System.Windows.Forms.Button();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // groupBox1
            this.groupBox1.Controls.Add(this.dtSuspend);
            this.groupBox1.Controls.Add(this.rdSuspendScheduled);
            this.groupBox1.Controls.Add(this.rbSuspendNow);
            this.groupBox1.Controls.Add(this.rbSuspendNo);
            this.groupBox1.Location = new System.Drawing.Point(19, 13);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(355, 90);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Suspend";
            // dtSuspend
            this.dtSuspend.Enabled = false;
            this.dtSuspend.Location = new System.Drawing.Point(149, 62);
            this.dtSuspend.Name = "dtSuspend";
            this.dtSuspend.Size = new System.Drawing.Size(200, 20);
            this.dtSuspend.TabIndex = 3;
            // rdSuspendScheduled
            this.rdSuspendScheduled.AutoSize = true;
            this.rdSuspendScheduled.Location = new System.Drawing.Point(16, 66);
            this.rdSuspendScheduled.Name = "rdSuspendScheduled";
            this.rdSuspendScheduled.Size = new System.Drawing.Size(113, 17);
            this.rdSuspendScheduled.TabIndex = 2;
            this.rdSuspendScheduled.Text = "Schedule suspend";
            this.rdSuspendScheduled.UseVisualStyleBackColor = true;
            this.rdSuspendScheduled.CheckedChanged += new System.EventHandler(this.rbSuspendNo_CheckedChanged);
            // rbSuspendNow
            this.rbSuspendNow.AutoSize = true;
            this.rbSuspendNow.Location = new System.Drawing.Point(16, 42);
            this.rbSuspendNow.Name = "rbSuspendNow";
            this.rbSuspendNow.Size = new System.Drawing.Size(90, 17);
            this.rbSuspendNow.TabIndex = 1;
            this.rbSuspendNow.Text = "Suspend now";
            this.rbSuspendNow.UseVisualStyleBackColor = true;
            this.rbSuspendNow.CheckedChanged += new System.EventHandler(this.rbSuspendNo_CheckedChanged);
            // rbSuspendNo
            this.rbSuspendNo.AutoSize = true;
            this.rbSuspendNo.Checked = true;
            this.rbSuspendNo.Location = new System.Drawing.Point(16, 19);
            this.rbSuspendNo.Name = "rbSuspendNo";
            this.rbSuspendNo.Size = new System.Drawing.Size(84, 17);
            this.rbSuspendNo.TabIndex = 0;
            this.rbSuspendNo.TabStop = true;
            this.rbSuspendNo.Text = "Do not issue";
            this.rbSuspendNo.UseVisualStyleBackColor = true;
            this.rbSuspendNo.CheckedChanged += new System.EventHandler(this.rbSuspendNo_CheckedChanged);
            // groupBox2
            this.groupBox2.Controls.Add(this.dtReinstate);
            this.groupBox2.Controls.Add(this.rbReinstateSchedule);
            this.groupBox2.Controls.Add(this.rbReinstateNow);
            this.groupBox2.Controls.Add(this.rbReinstateNo);
            this.groupBox2.Location = new System.Drawing.Point(401, 12);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(355, 90);
            this.groupBox2.TabIndex = 1;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Reinstate";
            // dtReinstate
            this.dtReinstate.Enabled = false;
            this.dtReinstate.Location = new System.Drawing.Point(140, 63);
            this.dtReinstate.Name = "dtReinstate";
            this.dtReinstate.Size = new System.Drawing.Size(200, 20);
            this.dtReinstate.TabIndex = 3;
            this.dtReinstate.ValueChanged += new System.EventHandler(this.dateTimePicker2_ValueChanged);
            // rbReinstateSchedule
            this.rbReinstateSchedule.AutoSize = true;
            this.rbReinstateSchedule.Location = new System.Drawing.Point(16, 66);
            this.rbReinstateSchedule.Name = "rbReinstateSchedule";
            this.rbReinstateSchedule.Size = new System.Drawing.Size(118, 17);
            this.rbReinstateSchedule.TabIndex = 2;
            this.rbReinstateSchedule.Text = "Schedule Reinstate";
            this.rbReinstateSchedule.UseVisualStyleBackColor = true;
            this.rbReinstateSchedule.CheckedChanged += new System.EventHandler(this.rbReinstateNo_CheckedChanged);
            // rbReinstateNow
            this.rbReinstateNow.AutoSize = true;
            this.rbReinstateNow.Location = new System.Drawing.Point(16, 42);
            this.rbReinstateNow.Name = "rbReinstateNow";
            this.rbReinstateNow.Size = new System.Drawing.Size(93, 17);
            this.rbReinstateNow.TabIndex = 1;
            this.rbReinstateNow.Text = "Reinstate now";
            this.rbReinstateNow.UseVisualStyleBackColor = true;
            this.rbReinstateNow.CheckedChanged += new System.EventHandler(this.rbReinstateNo_CheckedChanged);
            // rbReinstateNo
            this.rbReinstateNo.AutoSize = true;
            this.rbReinstateNo.Checked = true;
            this.rbReinstateNo.Location = new System.Drawing.Point(16, 19);
            this.rbReinstateNo.Name = "rbReinstateNo";
            this.rbReinstateNo.Size = new System.Drawing.Size(84, 17);
            this.rbReinstateNo.TabIndex = 0;
            this.rbReinstateNo.TabStop = true;
            this.rbReinstateNo.Text = "Do not issue";
            this.rbReinstateNo.UseVisualStyleBackColor = true;
            this.rbReinstateNo.CheckedChanged += new System.EventHandler(this.rbReinstateNo_CheckedChanged);
            // cmOK
            this.cmOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.cmOK.Location = new System.Drawing.Point(320, 137);
            this.cmOK.Name = "cmOK";
            this.cmOK.Size = new System.Drawing.Size(75, 23);
            this.cmOK.TabIndex = 2;
            this.cmOK.Text = "OK";
            this.cmOK.UseVisualStyleBackColor = true;
            this.cmOK.Click += new System.EventHandler(this.cmOK_Click);
            // cmdCancel
            this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdCancel.Location = new System.Drawing.Point(423, 137);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new System.Drawing.Size(75, 23);
            this.cmdCancel.TabIndex = 3;
            this.cmdCancel.Text = "Cancel";
            this.cmdCancel.UseVisualStyleBackColor = true;
            this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
            // dlgSuspend
            this.AcceptButton = this.cmOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(818, 170);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmOK);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "dlgSuspend";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Suspend";
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.DateTimePicker dtSuspend;
        private System.Windows.Forms.RadioButton rdSuspendScheduled;
        private System.Windows.Forms.RadioButton rbSuspendNow;
        private System.Windows.Forms.RadioButton rbSuspendNo;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.DateTimePicker dtReinstate;
        private System.Windows.Forms.RadioButton rbReinstateSchedule;
        private System.Windows.Forms.RadioButton rbReinstateNow;
        private System.Windows.Forms.RadioButton rbReinstateNo;
        private System.Windows.Forms.Button cmOK;
        private System.Windows.Forms.Button cmdCancel;
    }
}
