/*
 * A dialog that edits photo-sensor settings: four ratio targets, step rate, lux tolerance, action
 * time, twilight on and off levels, and a choice between PE only and PE and PIR. Prime stores raw
 * byte values in private copies and shows them in the controls converted to display units.
 * UpdateAll converts the control values back into those copies, and Extract returns the copies.
 * The expected order is Prime, show the dialog, then Extract. OK runs UpdateAll while Cancel only
 * hides, so after Cancel Extract returns the primed values. IsDirty tracks any click or typed
 * character in the editors.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace SensorEdit
{
    public class dlgPEAdvanced : System.Windows.Forms.Form
    {
        #region Private Variables
        private byte m_RatioTarget1;
        private byte m_RatioTarget2;
        private byte m_RatioTarget3;
        private byte m_RatioTarget4;
        private byte m_PE_Step;
        private byte m_PE_Tolerance;
        private byte m_PE_ActionTime;
        private int  m_TwilightOn;
        private int  m_TwilightOff;
        private bool m_TwilightPeOnly;
        /// <summary>
        /// Set by the Click and KeyPress handlers. Prime and Extract clear it; UpdateAll leaves it
        /// as it is.
        /// </summary>
        private bool m_Dirty;
        #endregion

        #region Windows Form Designer generated code

        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if (components != null) 
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }
        
        private void InitializeComponent()
        {
            this.cmdOK = new System.Windows.Forms.Button();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.numTargetRatio1 = new System.Windows.Forms.NumericUpDown();
            this.numTargetRatio2 = new System.Windows.Forms.NumericUpDown();
            this.numTargetRatio3 = new System.Windows.Forms.NumericUpDown();
            this.numTargetRatio4 = new System.Windows.Forms.NumericUpDown();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.label8 = new System.Windows.Forms.Label();
            this.numLuxTolerance = new System.Windows.Forms.NumericUpDown();
            this.label10 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.numActionTime = new System.Windows.Forms.NumericUpDown();
            this.label7 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.numStepRate = new System.Windows.Forms.NumericUpDown();
            this.label4 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.gbTwilightControl = new System.Windows.Forms.GroupBox();
            this.rbPEandPIR = new System.Windows.Forms.RadioButton();
            this.rbPEonly = new System.Windows.Forms.RadioButton();
            this.label12 = new System.Windows.Forms.Label();
            this.numTwilightOff = new System.Windows.Forms.NumericUpDown();
            this.label11 = new System.Windows.Forms.Label();
            this.numTwilightOn = new System.Windows.Forms.NumericUpDown();
            ((System.ComponentModel.ISupportInitialize)(this.numTargetRatio1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numTargetRatio2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numTargetRatio3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numTargetRatio4)).BeginInit();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numLuxTolerance)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numActionTime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numStepRate)).BeginInit();
            this.groupBox2.SuspendLayout();
            this.gbTwilightControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numTwilightOff)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numTwilightOn)).BeginInit();
            this.SuspendLayout();
            // 
            // cmdOK
            // 
            this.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.cmdOK.Location = new System.Drawing.Point(251, 262);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.Size = new System.Drawing.Size(75, 23);
            this.cmdOK.TabIndex = 0;
            this.cmdOK.Text = "OK";
            this.cmdOK.UseVisualStyleBackColor = true;
            this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
            // 
            // cmdCancel
            // 
            this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdCancel.Location = new System.Drawing.Point(332, 262);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new System.Drawing.Size(75, 23);
            this.cmdCancel.TabIndex = 1;
            this.cmdCancel.Text = "Cancel";
            this.cmdCancel.UseVisualStyleBackColor = true;
            this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
            // 
            // numTargetRatio1
            // 
            this.numTargetRatio1.Location = new System.Drawing.Point(17, 19);
            this.numTargetRatio1.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numTargetRatio1.Name = "numTargetRatio1";
            this.numTargetRatio1.Size = new System.Drawing.Size(55, 20);
            this.numTargetRatio1.TabIndex = 2;
            this.numTargetRatio1.Click += new System.EventHandler(this.numStepRate_Click);
            this.numTargetRatio1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numTargetRatio1_KeyPress);
            // 
            // numTargetRatio2
            // 
            this.numTargetRatio2.Location = new System.Drawing.Point(17, 45);
            this.numTargetRatio2.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numTargetRatio2.Name = "numTargetRatio2";
            this.numTargetRatio2.Size = new System.Drawing.Size(55, 20);
            this.numTargetRatio2.TabIndex = 3;
            this.numTargetRatio2.Click += new System.EventHandler(this.numStepRate_Click);
            this.numTargetRatio2.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numTargetRatio1_KeyPress);
            // 
            // numTargetRatio3
            // 
            this.numTargetRatio3.Location = new System.Drawing.Point(17, 71);
            this.numTargetRatio3.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numTargetRatio3.Name = "numTargetRatio3";
            this.numTargetRatio3.Size = new System.Drawing.Size(55, 20);
            this.numTargetRatio3.TabIndex = 4;
            this.numTargetRatio3.Click += new System.EventHandler(this.numStepRate_Click);
            this.numTargetRatio3.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numTargetRatio1_KeyPress);
            // 
            // numTargetRatio4
            // 
            this.numTargetRatio4.Location = new System.Drawing.Point(17, 97);
            this.numTargetRatio4.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numTargetRatio4.Name = "numTargetRatio4";
            this.numTargetRatio4.Size = new System.Drawing.Size(55, 20);
            this.numTargetRatio4.TabIndex = 5;
            this.numTargetRatio4.Click += new System.EventHandler(this.numStepRate_Click);
            this.numTargetRatio4.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numTargetRatio1_KeyPress);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.label9);
            this.groupBox1.Controls.Add(this.label6);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.numTargetRatio1);
            this.groupBox1.Controls.Add(this.numTargetRatio4);
            this.groupBox1.Controls.Add(this.numTargetRatio2);
            this.groupBox1.Controls.Add(this.numTargetRatio3);
            this.groupBox1.Location = new System.Drawing.Point(12, 12);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(151, 132);
            this.groupBox1.TabIndex = 6;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Ratio";
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(356, 85);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(24, 13);
            this.label8.TabIndex = 81;
            this.label8.Text = "Lux";
            // 
            // numLuxTolerance
            // 
            this.numLuxTolerance.DecimalPlaces = 2;
            this.numLuxTolerance.Increment = new decimal(new int[] {
            25,
            0,
            0,
            131072});
            this.numLuxTolerance.Location = new System.Drawing.Point(280, 83);
            this.numLuxTolerance.Maximum = new decimal(new int[] {
            635,
            0,
            0,
            65536});
            this.numLuxTolerance.Name = "numLuxTolerance";
            this.numLuxTolerance.Size = new System.Drawing.Size(70, 20);
            this.numLuxTolerance.TabIndex = 80;
            this.numLuxTolerance.Value = new decimal(new int[] {
            2,
            0,
            0,
            0});
            this.numLuxTolerance.Click += new System.EventHandler(this.numStepRate_Click);
            this.numLuxTolerance.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numTargetRatio1_KeyPress);
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(178, 85);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(78, 13);
            this.label10.TabIndex = 79;
            this.label10.Text = "Lux Tolerance:";
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(356, 59);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(49, 13);
            this.label5.TabIndex = 78;
            this.label5.Text = "Seconds";
            // 
            // numActionTime
            // 
            this.numActionTime.Location = new System.Drawing.Point(280, 57);
            this.numActionTime.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numActionTime.Minimum = new decimal(new int[] {
            5,
            0,
            0,
            0});
            this.numActionTime.Name = "numActionTime";
            this.numActionTime.Size = new System.Drawing.Size(70, 20);
            this.numActionTime.TabIndex = 77;
            this.numActionTime.Value = new decimal(new int[] {
            5,
            0,
            0,
            0});
            this.numActionTime.Click += new System.EventHandler(this.numStepRate_Click);
            this.numActionTime.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numTargetRatio1_KeyPress);
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(178, 59);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(66, 13);
            this.label7.TabIndex = 76;
            this.label7.Text = "Action Time:";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(356, 33);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(49, 13);
            this.label3.TabIndex = 75;
            this.label3.Text = "Seconds";
            // 
            // numStepRate
            // 
            this.numStepRate.Increment = new decimal(new int[] {
            2,
            0,
            0,
            0});
            this.numStepRate.Location = new System.Drawing.Point(280, 31);
            this.numStepRate.Maximum = new decimal(new int[] {
            508,
            0,
            0,
            0});
            this.numStepRate.Minimum = new decimal(new int[] {
            4,
            0,
            0,
            0});
            this.numStepRate.Name = "numStepRate";
            this.numStepRate.Size = new System.Drawing.Size(70, 20);
            this.numStepRate.TabIndex = 74;
            this.numStepRate.Value = new decimal(new int[] {
            4,
            0,
            0,
            0});
            this.numStepRate.Click += new System.EventHandler(this.numStepRate_Click);
            this.numStepRate.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numTargetRatio1_KeyPress);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(178, 33);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(53, 13);
            this.label4.TabIndex = 73;
            this.label4.Text = "Step rate:";
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(88, 99);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(50, 13);
            this.label9.TabIndex = 77;
            this.label9.Text = "Target 4:";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(88, 73);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(50, 13);
            this.label6.TabIndex = 76;
            this.label6.Text = "Target 3:";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(88, 47);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(50, 13);
            this.label2.TabIndex = 75;
            this.label2.Text = "Target 2:";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(88, 21);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(50, 13);
            this.label1.TabIndex = 74;
            this.label1.Text = "Target 1:";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.gbTwilightControl);
            this.groupBox2.Controls.Add(this.label12);
            this.groupBox2.Controls.Add(this.numTwilightOff);
            this.groupBox2.Controls.Add(this.label11);
            this.groupBox2.Controls.Add(this.numTwilightOn);
            this.groupBox2.Location = new System.Drawing.Point(11, 150);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(152, 141);
            this.groupBox2.TabIndex = 82;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Twilight";
            // 
            // gbTwilightControl
            // 
            this.gbTwilightControl.Controls.Add(this.rbPEandPIR);
            this.gbTwilightControl.Controls.Add(this.rbPEonly);
            this.gbTwilightControl.Location = new System.Drawing.Point(16, 73);
            this.gbTwilightControl.Name = "gbTwilightControl";
            this.gbTwilightControl.Size = new System.Drawing.Size(115, 62);
            this.gbTwilightControl.TabIndex = 81;
            this.gbTwilightControl.TabStop = false;
            // 
            // rbPEandPIR
            // 
            this.rbPEandPIR.AutoSize = true;
            this.rbPEandPIR.Location = new System.Drawing.Point(17, 34);
            this.rbPEandPIR.Name = "rbPEandPIR";
            this.rbPEandPIR.Size = new System.Drawing.Size(81, 17);
            this.rbPEandPIR.TabIndex = 82;
            this.rbPEandPIR.Text = "PE and PIR";
            this.rbPEandPIR.UseVisualStyleBackColor = true;
            this.rbPEandPIR.Click += new System.EventHandler(this.rbPEandPIR_Click);
            // 
            // rbPEonly
            // 
            this.rbPEonly.AutoSize = true;
            this.rbPEonly.Checked = true;
            this.rbPEonly.Location = new System.Drawing.Point(17, 11);
            this.rbPEonly.Name = "rbPEonly";
            this.rbPEonly.Size = new System.Drawing.Size(61, 17);
            this.rbPEonly.TabIndex = 81;
            this.rbPEonly.TabStop = true;
            this.rbPEonly.Text = "PE only";
            this.rbPEonly.UseVisualStyleBackColor = true;
            this.rbPEonly.Click += new System.EventHandler(this.rbPEonly_Click);
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Location = new System.Drawing.Point(87, 50);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(40, 13);
            this.label12.TabIndex = 78;
            this.label12.Text = "Off lux:";
            // 
            // numTwilightOff
            // 
            this.numTwilightOff.Location = new System.Drawing.Point(16, 48);
            this.numTwilightOff.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.numTwilightOff.Name = "numTwilightOff";
            this.numTwilightOff.Size = new System.Drawing.Size(55, 20);
            this.numTwilightOff.TabIndex = 77;
            this.numTwilightOff.Click += new System.EventHandler(this.numStepRate_Click);
            this.numTwilightOff.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numTargetRatio1_KeyPress);
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(87, 24);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(40, 13);
            this.label11.TabIndex = 76;
            this.label11.Text = "On lux:";
            // 
            // numTwilightOn
            // 
            this.numTwilightOn.Location = new System.Drawing.Point(16, 22);
            this.numTwilightOn.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.numTwilightOn.Name = "numTwilightOn";
            this.numTwilightOn.Size = new System.Drawing.Size(55, 20);
            this.numTwilightOn.TabIndex = 75;
            this.numTwilightOn.Click += new System.EventHandler(this.numStepRate_Click);
            this.numTwilightOn.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numTargetRatio1_KeyPress);
            // 
            // dlgPEAdvanced
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(419, 294);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.numLuxTolerance);
            this.Controls.Add(this.label10);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.numActionTime);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.numStepRate);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdOK);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "dlgPEAdvanced";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "PE advanced";
            ((System.ComponentModel.ISupportInitialize)(this.numTargetRatio1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numTargetRatio2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numTargetRatio3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numTargetRatio4)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numLuxTolerance)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numActionTime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numStepRate)).EndInit();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.gbTwilightControl.ResumeLayout(false);
            this.gbTwilightControl.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numTwilightOff)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numTwilightOn)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private IContainer components;
        private Button cmdOK;
        private Button cmdCancel;
        private NumericUpDown numTargetRatio1;
        private NumericUpDown numTargetRatio2;
        private NumericUpDown numTargetRatio3;
        private NumericUpDown numTargetRatio4;
        private GroupBox groupBox1;
        private Label label8;
        private NumericUpDown numLuxTolerance;
        private Label label10;
        private Label label5;
        private NumericUpDown numActionTime;
        private Label label7;
        private Label label3;
        private NumericUpDown numStepRate;
        private Label label4;
        private Label label9;
        private Label label6;
        private Label label2;
        private Label label1;
        private GroupBox groupBox2;
        private Label label12;
        private NumericUpDown numTwilightOff;
        private Label label11;
        private NumericUpDown numTwilightOn;
        private GroupBox gbTwilightControl;
        private RadioButton rbPEandPIR;
        private RadioButton rbPEonly;

        public dlgPEAdvanced()
        {
            InitializeComponent();
        }


        #region Properties
        public bool IsDirty
        {
            get { return m_Dirty; }
            set { m_Dirty = value; }
        }


        /// <summary>
        /// When false, the radio buttons are disabled and their group is hidden. Prime still sets
        /// their state and UpdateAll still reads it.
        /// </summary>
        public bool ShowExtendedControls
        {
            set
            {
                rbPEandPIR.Enabled = value;
                rbPEonly.Enabled = value;

                gbTwilightControl.Visible = value;
            }
        }
        #endregion


        /// <summary>
        /// Clamps the value into the control's Minimum to Maximum range before assigning, because
        /// NumericUpDown.Value throws when given a value outside that range. Any other exception is
        /// swallowed and the control keeps its old value.
        /// </summary>
        private void SetNumValue(NumericUpDown num, decimal dValue)
        {
            try
            {
                if (dValue < num.Minimum)       { dValue = num.Minimum; }
                else if (dValue > num.Maximum)  { dValue = num.Maximum; }

                num.Value = dValue;
            }
            catch
            {
            }
        }


        public void Prime(byte Target1, byte Target2, byte Target3, byte Target4, byte btStep, byte btTolerance, byte btActionTime, int TwilightOff, int TwilightOn, bool peUsePirandPE)
        {
            m_RatioTarget1 = Target1;
            m_RatioTarget2 = Target2;
            m_RatioTarget3 = Target3;
            m_RatioTarget4 = Target4;
            m_PE_Step = btStep;
            m_PE_Tolerance = btTolerance;
            m_PE_ActionTime = btActionTime;


            // These are assigned directly because a byte never exceeds the 0 to 255 range these
            // controls allow.
            numTargetRatio1.Value = Target1;
            numTargetRatio2.Value = Target2;
            numTargetRatio3.Value = Target3;
            numTargetRatio4.Value = Target4;

            // Converts raw to display as step*2+2. Raw 10 shows 22; raw 0 gives 2 and is raised to
            // 4; raw 255 gives 512 and is lowered to 508.
            int tmpValue = btStep * 2;
            tmpValue += 2;
            if (tmpValue < 4) { tmpValue = 4; }
            else if (tmpValue > 508) { tmpValue = 508; }

            // Each raw unit is 0.25 lux, so raw 9 shows 2.25. Raw 255 would give 63.75, which is
            // above the control maximum of 63.5, so SetNumValue clamps it.
            float tmpTol = (btTolerance * 0.25F);
            SetNumValue(numStepRate,   tmpValue);
            SetNumValue(numLuxTolerance, (decimal)tmpTol);
            // The control minimum is 5, so any raw action time below 5 is shown as 5.
            SetNumValue(numActionTime, btActionTime);


            m_TwilightOff = TwilightOff;
            m_TwilightOn = TwilightOn;
            SetNumValue(numTwilightOff, TwilightOff);
            SetNumValue(numTwilightOn,   TwilightOn);

            // Stores the inverse of the PIR flag, and Extract inverts it back.
            m_TwilightPeOnly = !peUsePirandPE;
            rbPEandPIR.Checked = peUsePirandPE;

            // Cleared last because setting control values in code raises neither Click nor
            // KeyPress, so a freshly primed dialog starts clean.
            m_Dirty = false;
        }


        /// <summary>
        /// Returns the stored copies rather than the live control values. Twilight levels and the
        /// PIR choice are stored by Prime and UpdateAll.
        /// </summary>
        public void Extract(out byte Target1, out byte Target2, out byte Target3, out byte Target4, out byte btStep, out byte btTolerance, out byte btActionTime, out int TwilightOff, out int TwilightOn, out bool peUsePirandPE)
        {
            Target1       = m_RatioTarget1; 
            Target2       = m_RatioTarget2; 
            Target3       = m_RatioTarget3; 
            Target4       = m_RatioTarget4; 
            btStep        = m_PE_Step; 
            btTolerance   = m_PE_Tolerance; 
            btActionTime  = m_PE_ActionTime;
            TwilightOff   = m_TwilightOff;
            TwilightOn    = m_TwilightOn;
            peUsePirandPE = !m_TwilightPeOnly;

            m_Dirty = false;
        }


        /// <summary>
        /// Reverses Prime's conversions using the current control values. The casts truncate toward
        /// zero.
        /// </summary>
        public void UpdateAll()
        {
            m_RatioTarget1 = (byte)numTargetRatio1.Value;
            m_RatioTarget2 = (byte)numTargetRatio2.Value; 
            m_RatioTarget3 = (byte)numTargetRatio3.Value; 
            m_RatioTarget4 = (byte)numTargetRatio4.Value;

            // Converts display to raw as (value-2)/2 with integer division: 22 gives 10, and 23
            // also gives 10. A value of 4 gives 1, so a primed raw 0 comes back as 1.
            int Value = (int)numStepRate.Value;
            Value -= 2;
            m_PE_Step = (byte)(Value / 2);
            if (m_PE_Step < 1)        { m_PE_Step = 1; }
            else if (m_PE_Step > 254) { m_PE_Step = 254; }

            float fValue = (float)numLuxTolerance.Value;
            // For example, 2.25 / 0.25 gives 9, and the control maximum of 63.5 gives 254.
            fValue /= 0.25F;
            m_PE_Tolerance = (byte)fValue;
            m_PE_ActionTime = (byte)numActionTime.Value;

            m_TwilightOff = (int)numTwilightOff.Value;
            m_TwilightOn = (int)numTwilightOn.Value;
            m_TwilightPeOnly = !rbPEandPIR.Checked;
        }


        
        #region Events
        /// <summary>
        /// Commits the control values into the stored copies before hiding. The button's
        /// designer-set DialogResult of OK also ends a ShowDialog loop.
        /// </summary>
        private void cmdOK_Click(object sender, EventArgs e)
        {
            UpdateAll();
            Hide();
        }


        /// <summary>
        /// Hides without calling UpdateAll, so the stored copies keep the values from Prime or from
        /// the last OK.
        /// </summary>
        private void cmdCancel_Click(object sender, EventArgs e)
        {
            Hide();
        }


        /// <summary>
        /// Shared Click handler for every NumericUpDown here. A click marks the dialog dirty even
        /// when the value does not change.
        /// </summary>
        private void numStepRate_Click(object sender, EventArgs e)
        {
            m_Dirty = true;
        }


        private void rbPEonly_Click(object sender, EventArgs e)
        {
            m_Dirty = true;
        }


        private void rbPEandPIR_Click(object sender, EventArgs e)
        {
            m_Dirty = true;
        }



        /// <summary>
        /// Shared KeyPress handler for every NumericUpDown here. Any typed character marks the
        /// dialog dirty.
        /// </summary>
        private void numTargetRatio1_KeyPress(object sender, KeyPressEventArgs e)
        {
            m_Dirty = true;
        }
        #endregion
    }
}
