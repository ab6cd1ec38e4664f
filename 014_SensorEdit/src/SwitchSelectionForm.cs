/*
 * A three-button confirmation dialog in which each button records a SelectionResult, sets
 * DialogResult and hides the form. The caller sets Question before showing the form and reads
 * Selection after it closes. Because the form is hidden rather than closed by the buttons, the
 * caller can still read its state afterwards.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;


namespace SensorEdit
{
    public class SwitchSelectionForm : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;

        #region Selection Result
        public enum SelectionResult
        {
            Current,
            All,
            Cancel
        }

        /// <summary>
        /// Starts as Cancel, so a form closed from its title bar before any button is pressed
        /// reports Cancel. Only the three click handlers write this field.
        /// </summary>
        private SelectionResult _SelectionResult = SelectionResult.Cancel;
        public SelectionResult Selection
        {
            get { return _SelectionResult; }
        }
        #endregion Selection Result


        #region Properties
        System.Windows.Forms.Button btnCurrentSwitch;
        System.Windows.Forms.Button btnAllSwitch;
        System.Windows.Forms.Button btnCancel;
        System.Windows.Forms.Label lblQuestion;

        
        /// <summary>
        /// Reads and writes the label directly. The constructor builds the label through
        /// InitializeComponent, so Question can be set at any point after construction.
        /// </summary>
        public string Question
        {
            get
            {
                return lblQuestion.Text;
            }
            set
            {
                lblQuestion.Text = value;            
            }


        }
        #endregion


        public SwitchSelectionForm()
        {
            InitializeComponent();
        }


        #region Event Handlers
        private void btnCurrentSwitch_Click(object sender, EventArgs e)
        {
            _SelectionResult = SelectionResult.Current;
            // Setting DialogResult ends a ShowDialog loop with OK. Hide also takes the form off
            // screen when it was opened with Show.
            DialogResult     = DialogResult.OK;
                Hide();
        }
        private void btnAllSwitch_Click(object sender, EventArgs e)
        {
            _SelectionResult = SelectionResult.All;
            DialogResult     = DialogResult.OK;
                Hide();
        }
        private void btnCancel_Click(object sender, EventArgs e)
        {
            _SelectionResult = SelectionResult.Cancel;
            // Cancel is written explicitly so that a form opened again after an earlier choice
            // does not keep reporting that choice.
            DialogResult     = DialogResult.Cancel;
                Hide();
        }
        #endregion Event Handlers


        #region Designer generated code
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.btnCurrentSwitch = new System.Windows.Forms.Button();
            this.btnAllSwitch = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblQuestion = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // btnCurrentSwitch
            // 
            this.btnCurrentSwitch.Location = new System.Drawing.Point(12, 52);
            this.btnCurrentSwitch.Name = "btnCurrentSwitch";
            this.btnCurrentSwitch.Size = new System.Drawing.Size(125, 23);
            this.btnCurrentSwitch.TabIndex = 0;
            this.btnCurrentSwitch.Text = "Current Switch";
            this.btnCurrentSwitch.UseVisualStyleBackColor = true;
            this.btnCurrentSwitch.Click += new System.EventHandler(this.btnCurrentSwitch_Click);
            // 
            // btnAllSwitch
            // 
            this.btnAllSwitch.Location = new System.Drawing.Point(143, 52);
            this.btnAllSwitch.Name = "btnAllSwitch";
            this.btnAllSwitch.Size = new System.Drawing.Size(125, 23);
            this.btnAllSwitch.TabIndex = 1;
            this.btnAllSwitch.Text = "All Switches";
            this.btnAllSwitch.UseVisualStyleBackColor = true;
            this.btnAllSwitch.Click += new System.EventHandler(this.btnAllSwitch_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(274, 52);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(125, 23);
            this.btnCancel.TabIndex = 2;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // lblQuestion
            // 
            this.lblQuestion.Location = new System.Drawing.Point(9, 14);
            this.lblQuestion.Name = "lblQuestion";
            this.lblQuestion.Size = new System.Drawing.Size(390, 23);
            this.lblQuestion.TabIndex = 3;
            this.lblQuestion.Text = "Which switch?";
            // 
            // SwitchSelectionForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(411, 85);
            this.Controls.Add(this.lblQuestion);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnAllSwitch);
            this.Controls.Add(this.btnCurrentSwitch);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SwitchSelectionForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Please confirm";
            this.ResumeLayout(false);

        }
        #endregion Designer generated code




    }
}
