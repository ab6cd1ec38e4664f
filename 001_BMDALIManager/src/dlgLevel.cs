/*
 * A fixed dialog with one numeric field from 0 to 235; pressing OK both closes it and stores the
 * chosen value in m_Level.
 */
using System;
using System.Windows.Forms;

namespace BMDALI_Manager
{
	/// <summary>
	/// Asks for the building level to search on (mnuSearchLevel_Click), as the list shows it.
	/// OK leaves it in m_Level as the search sends it: the level plus 20 (UpdateDetails).
	/// </summary>
	public class dlgLevel : System.Windows.Forms.Form
	{
		/// <summary>
		/// Stays 0 when the dialog is cancelled, since only the OK click writes it.
		/// </summary>
		public int m_Level = 0;
		private System.Windows.Forms.Label lblLevel;
		private System.Windows.Forms.NumericUpDown nudLevel;
		private System.Windows.Forms.Button cmdOK;
		private System.Windows.Forms.Button cmdCancel;

		public dlgLevel()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.lblLevel = new System.Windows.Forms.Label();
			this.nudLevel = new System.Windows.Forms.NumericUpDown();
			this.cmdOK = new System.Windows.Forms.Button();
			this.cmdCancel = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.nudLevel)).BeginInit();
			this.SuspendLayout();
			this.lblLevel.Location = new System.Drawing.Point(12, 16);
			this.lblLevel.Size = new System.Drawing.Size(60, 16);
			this.lblLevel.Text = "Level:";
			this.nudLevel.Location = new System.Drawing.Point(80, 14);
			this.nudLevel.Maximum = 235;
			this.nudLevel.Name = "nudLevel";
			this.nudLevel.Size = new System.Drawing.Size(64, 20);
			this.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.cmdOK.Location = new System.Drawing.Point(12, 48);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Text = "OK";
			this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.Location = new System.Drawing.Point(96, 48);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Text = "Cancel";
			this.AcceptButton = this.cmdOK;
			this.CancelButton = this.cmdCancel;
			this.ClientSize = new System.Drawing.Size(184, 84);
			this.Controls.Add(this.lblLevel);
			this.Controls.Add(this.nudLevel);
			this.Controls.Add(this.cmdOK);
			this.Controls.Add(this.cmdCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "dlgLevel";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Search on level";
			((System.ComponentModel.ISupportInitialize)(this.nudLevel)).EndInit();
			this.ResumeLayout(false);
		}

		private void cmdOK_Click(object sender, System.EventArgs e)
		{
			// Example: 5 in the field gives 25; the maximum, 235, gives 255.
			m_Level = (int)nudLevel.Value + 20;
		}
	}
}
