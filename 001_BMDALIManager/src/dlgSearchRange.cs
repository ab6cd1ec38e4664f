/*
 * A fixed dialog whose Base, Start and End properties read and write its fields directly. A caller
 * can set defaults before showing it and read the choice after OK. The text box caps Base at 11
 * characters, and Start and End each run from 0 to 255.
 */
using System;
using System.Windows.Forms;

namespace BMDALI_Manager
{
	/// <summary>
	/// Asks for the address range of a targeted search (mnuSearchAddress_Click): the first three
	/// octets in Base and the last octet from Start to End.
	/// </summary>
	public class dlgSearchRange : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label lblBase;
		private System.Windows.Forms.TextBox txtBase;
		private System.Windows.Forms.Label lblStart;
		private System.Windows.Forms.NumericUpDown nudStart;
		private System.Windows.Forms.Label lblEnd;
		private System.Windows.Forms.NumericUpDown nudEnd;
		private System.Windows.Forms.Button cmdOK;
		private System.Windows.Forms.Button cmdCancel;

		public dlgSearchRange()
		{
			InitializeComponent();
		}

		public string Base
		{
			// Returned trimmed, so spaces typed around the address are dropped.
			get { return txtBase.Text.Trim(); }
			set { txtBase.Text = value; }
		}

		public byte Start
		{
			// The cast cannot overflow, since the field's range is 0 to 255.
			get { return (byte)nudStart.Value; }
			set { nudStart.Value = value; }
		}

		public byte End
		{
			get { return (byte)nudEnd.Value; }
			set { nudEnd.Value = value; }
		}

		private void InitializeComponent()
		{
			this.lblBase = new System.Windows.Forms.Label();
			this.txtBase = new System.Windows.Forms.TextBox();
			this.lblStart = new System.Windows.Forms.Label();
			this.nudStart = new System.Windows.Forms.NumericUpDown();
			this.lblEnd = new System.Windows.Forms.Label();
			this.nudEnd = new System.Windows.Forms.NumericUpDown();
			this.cmdOK = new System.Windows.Forms.Button();
			this.cmdCancel = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.nudStart)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.nudEnd)).BeginInit();
			this.SuspendLayout();
			this.lblBase.Location = new System.Drawing.Point(12, 16);
			this.lblBase.Size = new System.Drawing.Size(80, 16);
			this.lblBase.Text = "Base address:";
			this.txtBase.Location = new System.Drawing.Point(100, 14);
			this.txtBase.MaxLength = 11;
			this.txtBase.Name = "txtBase";
			this.txtBase.Size = new System.Drawing.Size(100, 20);
			this.lblStart.Location = new System.Drawing.Point(12, 44);
			this.lblStart.Size = new System.Drawing.Size(80, 16);
			this.lblStart.Text = "From:";
			this.nudStart.Location = new System.Drawing.Point(100, 42);
			this.nudStart.Maximum = 255;
			this.nudStart.Name = "nudStart";
			this.nudStart.Size = new System.Drawing.Size(64, 20);
			this.lblEnd.Location = new System.Drawing.Point(12, 72);
			this.lblEnd.Size = new System.Drawing.Size(80, 16);
			this.lblEnd.Text = "To:";
			this.nudEnd.Location = new System.Drawing.Point(100, 70);
			this.nudEnd.Maximum = 255;
			this.nudEnd.Name = "nudEnd";
			this.nudEnd.Size = new System.Drawing.Size(64, 20);
			this.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.cmdOK.Location = new System.Drawing.Point(12, 104);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Text = "OK";
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.Location = new System.Drawing.Point(100, 104);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Text = "Cancel";
			this.AcceptButton = this.cmdOK;
			this.CancelButton = this.cmdCancel;
			this.ClientSize = new System.Drawing.Size(216, 140);
			this.Controls.Add(this.lblBase);
			this.Controls.Add(this.txtBase);
			this.Controls.Add(this.lblStart);
			this.Controls.Add(this.nudStart);
			this.Controls.Add(this.lblEnd);
			this.Controls.Add(this.nudEnd);
			this.Controls.Add(this.cmdOK);
			this.Controls.Add(this.cmdCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "dlgSearchRange";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Search target address";
			((System.ComponentModel.ISupportInitialize)(this.nudStart)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.nudEnd)).EndInit();
			this.ResumeLayout(false);
		}
	}
}
