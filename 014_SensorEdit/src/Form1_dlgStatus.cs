/*
 * Two WinForms dialogs for sensor settings. dlgStatus unpacks a status byte and an inhibit byte
 * into checkboxes for display. dlgSensorAdvanced keeps its settings in byte and bool fields. A
 * caller primes it with PrimeAll, which writes the values into the controls through the Prime*
 * helpers (most of them via UIHelper), and may set Profile and then VersionNumber to choose which
 * controls are enabled or shown. On OK, UpdateFromForm copies every control back into the fields
 * through the Extract* helpers, and ExtractAll hands the fields out. User edits raise a dirty
 * flag, while priming and extracting clear it.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Diagnostics;

namespace SensorEdit
{
    //===========================================================================================================
    ////====================================================
    /// class dlgStatus
    public class dlgStatus : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// The six status checkboxes are disabled in the designer, so they only display what Prime
        /// sets; chkInhibit stays enabled.
        /// </summary>
        private System.Windows.Forms.CheckBox chkTargetsOn;
        private System.Windows.Forms.CheckBox chkMode;
        private System.Windows.Forms.CheckBox chkOverride;
        private System.Windows.Forms.CheckBox chkComfort;
        private System.Windows.Forms.CheckBox chkEnabled;
        private System.Windows.Forms.CheckBox chkLuxDetection;
        private System.Windows.Forms.CheckBox chkInhibit;
        private Button cmdOK;
        private Button cmdCancel;

        public dlgStatus()
        {
            InitializeComponent();
        }
        //-----------------------------------------------------
        public void Prime(byte Status, byte Inhibit)
        {
            byte[] Hold = new Byte[1];
            Hold[0] = Status;
            BitArray BStatus = new BitArray((int)Status);

            // Each of the low six bits drives one checkbox, and bits 6 and 7 are not displayed.
            // Example: Status 0x15 has bits 0, 2 and 4 set, which checks chkTargetsOn, chkOverride
            // and chkEnabled and clears the other three.
            chkTargetsOn.Checked = ((Status & 0x01) > 0);
            chkMode.Checked = ((Status & 0x02) > 0);
            chkOverride.Checked = ((Status & 0x04) > 0);
            chkComfort.Checked = ((Status & 0x08) > 0);
            chkEnabled.Checked = ((Status & 0x10) > 0);
            chkLuxDetection.Checked = ((Status & 0x20) > 0);

            // Any nonzero Inhibit byte counts as set, so both 0x01 and 0x80 check chkInhibit.
            if (Inhibit > 0)
                chkInhibit.Checked = true;
            else
                chkInhibit.Checked = false;
        }
        //---------------------------------------------
        private void cmdOK_Click(object sender, EventArgs e)
        {

        }
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Owned components are released only on an explicit Dispose, not from the finalizer
            // path.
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
            this.chkTargetsOn = new System.Windows.Forms.CheckBox();
            this.chkMode = new System.Windows.Forms.CheckBox();
            this.chkOverride = new System.Windows.Forms.CheckBox();
            this.chkComfort = new System.Windows.Forms.CheckBox();
            this.chkEnabled = new System.Windows.Forms.CheckBox();
            this.chkLuxDetection = new System.Windows.Forms.CheckBox();
            this.chkInhibit = new System.Windows.Forms.CheckBox();
            this.cmdOK = new System.Windows.Forms.Button();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // chkTargetsOn
            // 
            this.chkTargetsOn.AutoSize = true;
            this.chkTargetsOn.Enabled = false;
            this.chkTargetsOn.Location = new System.Drawing.Point(42, 33);
            this.chkTargetsOn.Name = "chkTargetsOn";
            this.chkTargetsOn.Size = new System.Drawing.Size(97, 17);
            this.chkTargetsOn.TabIndex = 0;
            this.chkTargetsOn.Text = "Targets are On";
            this.chkTargetsOn.UseVisualStyleBackColor = true;
            // 
            // chkMode
            // 
            this.chkMode.AutoSize = true;
            this.chkMode.Enabled = false;
            this.chkMode.Location = new System.Drawing.Point(42, 56);
            this.chkMode.Name = "chkMode";
            this.chkMode.Size = new System.Drawing.Size(196, 17);
            this.chkMode.TabIndex = 1;
            this.chkMode.Text = "Turn Off mode or Sequence running";
            this.chkMode.UseVisualStyleBackColor = true;
            // 
            // chkOverride
            // 
            this.chkOverride.AutoSize = true;
            this.chkOverride.Enabled = false;
            this.chkOverride.Location = new System.Drawing.Point(42, 79);
            this.chkOverride.Name = "chkOverride";
            this.chkOverride.Size = new System.Drawing.Size(147, 17);
            this.chkOverride.TabIndex = 2;
            this.chkOverride.Text = "Switch override is running";
            this.chkOverride.UseVisualStyleBackColor = true;
            // 
            // chkComfort
            // 
            this.chkComfort.AutoSize = true;
            this.chkComfort.Enabled = false;
            this.chkComfort.Location = new System.Drawing.Point(42, 102);
            this.chkComfort.Name = "chkComfort";
            this.chkComfort.Size = new System.Drawing.Size(139, 17);
            this.chkComfort.TabIndex = 3;
            this.chkComfort.Text = "Comfort mode is running";
            this.chkComfort.UseVisualStyleBackColor = true;
            // 
            // chkEnabled
            // 
            this.chkEnabled.AutoSize = true;
            this.chkEnabled.Enabled = false;
            this.chkEnabled.Location = new System.Drawing.Point(42, 126);
            this.chkEnabled.Name = "chkEnabled";
            this.chkEnabled.Size = new System.Drawing.Size(95, 17);
            this.chkEnabled.TabIndex = 4;
            this.chkEnabled.Text = "PIR is enabled";
            this.chkEnabled.UseVisualStyleBackColor = true;
            // 
            // chkLuxDetection
            // 
            this.chkLuxDetection.AutoSize = true;
            this.chkLuxDetection.Enabled = false;
            this.chkLuxDetection.Location = new System.Drawing.Point(42, 149);
            this.chkLuxDetection.Name = "chkLuxDetection";
            this.chkLuxDetection.Size = new System.Drawing.Size(141, 17);
            this.chkLuxDetection.TabIndex = 5;
            this.chkLuxDetection.Text = "Lux detection is enabled";
            this.chkLuxDetection.UseVisualStyleBackColor = true;
            // 
            // chkInhibit
            // 
            this.chkInhibit.AutoSize = true;
            this.chkInhibit.Location = new System.Drawing.Point(42, 170);
            this.chkInhibit.Name = "chkInhibit";
            this.chkInhibit.Size = new System.Drawing.Size(71, 17);
            this.chkInhibit.TabIndex = 7;
            this.chkInhibit.Text = "Inhibit set";
            this.chkInhibit.UseVisualStyleBackColor = true;
            // 
            // cmdOK
            // 
            this.cmdOK.Location = new System.Drawing.Point(55, 207);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.Size = new System.Drawing.Size(75, 23);
            this.cmdOK.TabIndex = 8;
            this.cmdOK.Text = "OK";
            this.cmdOK.UseVisualStyleBackColor = true;
            this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
            // 
            // cmdCancel
            // 
            this.cmdCancel.Location = new System.Drawing.Point(136, 207);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new System.Drawing.Size(75, 23);
            this.cmdCancel.TabIndex = 9;
            this.cmdCancel.Text = "Cancel";
            this.cmdCancel.UseVisualStyleBackColor = true;
            // 
            // dlgStatus
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(267, 238);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.chkInhibit);
            this.Controls.Add(this.chkLuxDetection);
            this.Controls.Add(this.chkEnabled);
            this.Controls.Add(this.chkComfort);
            this.Controls.Add(this.chkOverride);
            this.Controls.Add(this.chkMode);
            this.Controls.Add(this.chkTargetsOn);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "dlgStatus";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Status";
            this.ResumeLayout(false);
            this.PerformLayout();

        }


        #endregion
    }
    //===========================================================================================================
    public class dlgSensorAdvanced : System.Windows.Forms.Form
    {
        /// <summary>
        /// The settings the dialog works on. PrimeAll fills them, UpdateFromForm refreshes them
        /// from the controls, and ExtractAll returns them.
        /// </summary>
        byte m_PowerOnAction;
        byte m_ReceivedOff;
        byte m_ReceivedOn;
        byte m_Sensitivity;
        /// <summary>
        /// Only the nine-argument PrimeAll and ExtractAll overloads carry these two flags.
        /// </summary>
        bool m_LastOn = false;
        bool m_ListenOn = false;
        /// <summary>
        /// Set by FlagAsDirty from the user-event handlers, and cleared by Setup, PrimeAll and
        /// ExtractAll.
        /// </summary>
        bool m_Dirty = false;
        int m_VersionNumber;
        /// <summary>
        /// PrimeAll does not write these three fields. They change only in UpdateFromForm, and
        /// m_Ping also changes when PingDelay is read.
        /// </summary>
        byte m_PermissionOnMode;
        byte m_Profile;
        byte m_Ping;
        byte m_PowerOnMode;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cbPowerOn;
        private System.Windows.Forms.ComboBox cbReceivedOff;
        private System.Windows.Forms.Label label22;
        private System.Windows.Forms.ComboBox cbReceivedOn;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Button cmOK;
        private System.Windows.Forms.Button cmdCancel;
        private System.Windows.Forms.ComboBox cbSensitivity;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.GroupBox gbVersion2;
        private System.Windows.Forms.CheckBox chkTriggeredByOthers;
        private System.Windows.Forms.CheckBox chkLastOn;
        private System.Windows.Forms.ComboBox cbPermissionOnMode;
        private System.Windows.Forms.Label lbPermissionMode;
        private System.Windows.Forms.ComboBox cbPingDelay;
        private System.Windows.Forms.Label lbPing;
        private System.Windows.Forms.ComboBox cbPowerOnMode;
        private System.Windows.Forms.Label lbPowerOn;

        public dlgSensorAdvanced()
        {
            // Setup must run after InitializeComponent because it fills and selects items in combo
            // boxes created there.
            InitializeComponent();
            Setup();
        }
        //--------------------------------------------
        public byte ReceivedOff
        {
            get
            {
                return m_ReceivedOff;
            }
            set
            {
                m_ReceivedOff = value;
            }
        }
        //--------------------------------------------
        public byte ReceivedOn
        {
            get
            {
                return m_ReceivedOn;
            }
            set
            {
                m_ReceivedOn = value;
            }
        }
        //--------------------------------------------
        public byte Profile
        {
            get
            {
                return m_Profile;
            }
            set
            {
                m_Profile = value; 
            }
        }
        //--------------------------------------------
        public bool IsDirty
        {
            get
            {
                return m_Dirty;
            }
            set
            {
                m_Dirty = value;
            }
        }
        //--------------------------------------------
        public int VersionNumber
        {
            get
            {
                return m_VersionNumber;
            }
            set
            {
                m_VersionNumber = value;
                // Versions from 0x0102 up enable the LastOn and ListenOn group; for example,
                // 0x0101 leaves it greyed out.
                if (m_VersionNumber >= 0x0102)
                {
                    gbVersion2.Enabled = true;
                }
                else
                {
                    gbVersion2.Enabled = false;
                }
                // Reads m_Profile as it stands, so Profile must be assigned before VersionNumber.
                // Example: 0x0201 with Profile 0 shows the permission and power-on mode controls,
                // but 0x0201 with Profile 1 hides them.
                if (m_VersionNumber >= 0x0200 && m_Profile == 0)
                {
                    cbPermissionOnMode.Visible = true;
                    lbPermissionMode.Visible = true;

                    // The ping label and combo are hidden in both branches.
                    lbPing.Visible = false;
                    cbPingDelay.Visible = false;
                    lbPowerOn.Visible = true;
                    cbPowerOnMode.Visible = true;
                }
                else
                {
                    cbPermissionOnMode.Visible = false;
                    lbPermissionMode.Visible = false;

                    lbPing.Visible = false;
                    cbPingDelay.Visible = false;
                    lbPowerOn.Visible = false;
                    cbPowerOnMode.Visible = false;
                }
            }
        }
        //--------------------------------------------
        public byte PingDelay
        {
            get
            {
                // Reading the property pulls the current combo selection through ExtractPing and
                // stores it in m_Ping as a side effect.
                ExtractPing(out m_Ping);
                return m_Ping;
            }
            set
            {
                // Writing moves only the combo selection; m_Ping catches up on the next read or on
                // UpdateFromForm.
                PrimePing(value);
            }
        }
        //--------------------------------------------
        public void PrimeAll(byte PowerONAction, byte ReceivedOff, byte ReceivedOn,
                byte Sensitivity, bool LastOn, bool ListenOn,
                byte PermissionOn, byte Ping, byte PowerOnMode)
        {
            m_PowerOnAction = PowerONAction;
            m_ReceivedOff = ReceivedOff;
            m_ReceivedOn = ReceivedOn;
            m_Sensitivity = Sensitivity;
            m_LastOn = LastOn;
            m_ListenOn = ListenOn;

            // Each Prime* call selects the matching entry in its control, so the form shows the
            // device values when it opens.
            PrimePowerOnAction(PowerONAction);
            PrimeReceivedOff(ReceivedOff);
            PrimeReceivedOn(ReceivedOn);
            PrimeSensitivity(Sensitivity);
            PrimeLastOn(LastOn);
            PrimeListenOn(ListenOn);

            PrimePermissionMode(PermissionOn);
            PrimePing(Ping);
            PrimePowerOnMode(PowerOnMode);

            // Priming counts as a clean state, so IsDirty reports only changes the user makes
            // afterwards.
            m_Dirty = false;
        }

        /// <summary>
        /// Leaves m_LastOn, m_ListenOn and their two checkboxes as they were.
        /// </summary>
        public void PrimeAll(byte PowerONAction, byte ReceivedOff, byte ReceivedOn,
                byte Sensitivity, byte PermissionOn, byte Ping, 
                byte PowerOnMode)
        {
            m_PowerOnAction = PowerONAction;
            m_ReceivedOff = ReceivedOff;
            m_ReceivedOn = ReceivedOn;
            m_Sensitivity = Sensitivity;

            PrimePowerOnAction(PowerONAction);
            PrimeReceivedOff(ReceivedOff);
            PrimeReceivedOn(ReceivedOn);
            PrimeSensitivity(Sensitivity);

            PrimePermissionMode(PermissionOn);
            PrimePing(Ping);
            PrimePowerOnMode(PowerOnMode);

            m_Dirty = false;
        }
        //--------------------------------------------
        public void ExtractAll(out byte PowerONAction, out byte ReceivedOff, out byte ReceivedOn,
                out byte Sensitivity,  out bool LastOn, out bool ListenOn,
                out byte PermissonOn, out byte Ping, out byte PowerOnMode)
        {
            PowerONAction = m_PowerOnAction;
            ReceivedOff = m_ReceivedOff;
            ReceivedOn = m_ReceivedOn;
            Sensitivity = m_Sensitivity;

            LastOn=m_LastOn;
            ListenOn=m_ListenOn;
            
            // These three come from the last UpdateFromForm or PingDelay read, so they reflect the
            // form only after OK has been pressed.
            PermissonOn = m_PermissionOnMode;
            Ping = m_Ping;
            PowerOnMode = m_PowerOnMode;

            // Extracting clears the dirty flag, so a caller must read IsDirty before calling
            // ExtractAll.
            m_Dirty = false;
        }
        public void ExtractAll(out byte PowerONAction, out byte ReceivedOff, out byte ReceivedOn,
                       out byte Sensitivity,  out byte PermissonOn, out byte Ping, out byte PowerOnMode)
        {
            PowerONAction = m_PowerOnAction;
            ReceivedOff = m_ReceivedOff;
            ReceivedOn = m_ReceivedOn;
            Sensitivity = m_Sensitivity;

            PermissonOn = m_PermissionOnMode;
            Ping = m_Ping;
            PowerOnMode = m_PowerOnMode;
            m_Dirty = false;
        }
        //--------------------------------------------
        //--------------------------------------------
        public void UpdateFromForm()
        {
            // Overwrites every field from the controls, including the three that PrimeAll never
            // stores.
            ExtractPowerOn(out m_PowerOnAction);
            ExtractReceivedOff(out m_ReceivedOff);
            ExtractReceivedOn(out m_ReceivedOn);
            ExtractSensitivity(out m_Sensitivity);
            ExtractLastOn(out m_LastOn);
            ExtractListenOn(out m_ListenOn);
            ExtractPermissonMode(out m_PermissionOnMode);
            ExtractPing(out m_Ping);
            ExtractPowerOnMode(out m_PowerOnMode);
        }
        //--------------------------------------------
        private void Setup()
        {
            // Fills the action and mode lists through UIHelper before any Prime call can select
            // into them.
            UIHelper uih = new UIHelper();

            uih.PrimeAction_PowerOn(cbPowerOn);
            uih.PrimeAction_ReceivedOffCommand(cbReceivedOff);
            uih.PrimeAction_ReceivedOnCommand(cbReceivedOn);
            
            uih.PrimeAction_PermissionModeSimple(cbPermissionOnMode);

            uih.PrimeAction_PowerOnMode(cbPowerOnMode, 0x0FF);

            // The defaults select "05" for sensitivity and "112 seconds" for ping delay until
            // PrimeAll replaces them.
            cbSensitivity.SelectedIndex = 4;

            cbPingDelay.SelectedIndex = 14;

            // Selecting the defaults must not leave the dialog flagged as changed.
            m_Dirty = false;
        }
        //-----------------------------------------
        public void PrimePowerOnAction(byte PowerOn)
        {
            UIHelper uih = new UIHelper();
            uih.SelectindexSetAction(cbPowerOn, PowerOn);
        }
        //-----------------------------------------
        public void PrimeReceivedOff(byte ReceivedOff)
        {
            UIHelper uih = new UIHelper();
            uih.SelectindexSetAction(cbReceivedOff, ReceivedOff);
        }
        //-----------------------------------------
        public void PrimeReceivedOn(byte ReceivedOn)
        {
            UIHelper uih = new UIHelper();
            uih.SelectindexSetAction(cbReceivedOn, ReceivedOn);
        }
        //-----------------------------------------
        public void PrimePermissionMode(byte Mode)
        {
            UIHelper uih = new UIHelper();
            uih.SelectindexSetAction(cbPermissionOnMode, Mode);
        }
        //-----------------------------------------
        public void PrimeSensitivity(byte Sensitivity)
        {
            UIHelper uih = new UIHelper();

            // The device value is 1-based and the list is 0-based. Example: 5 becomes index 4
            // ("05"). A 0 wraps to 255 in the byte and so resets to index 0, and 16 or more also
            // falls back to index 0.
            Sensitivity--;
            if (Sensitivity < 0 || Sensitivity >= cbSensitivity.Items.Count)
            {
                Sensitivity = 0;
            }

            cbSensitivity.SelectedIndex = Sensitivity;
        }
        //-----------------------------------------
        public void PrimePowerOnMode(byte PowerOn)
        {
            UIHelper uih = new UIHelper();
            uih.SelectindexSetAction(cbPowerOnMode, PowerOn);
        }
        //-----------------------------------------
        //-----------------------------------------
        //-----------------------------------------
        //-----------------------------------------
        public void PrimeLastOn(bool LastOn)
        {
            UIHelper uih = new UIHelper();
            // The checkbox shows the inverse of the flag, so LastOn true leaves it unchecked;
            // ExtractLastOn inverts it back.
            chkLastOn.Checked = !LastOn;
        }
        //-----------------------------------------
        public void PrimeListenOn(bool ListenOn)
        {
            UIHelper uih = new UIHelper();
            // Inverted in the same way as LastOn, and ExtractListenOn undoes it.
            chkTriggeredByOthers.Checked = !ListenOn;
        }
        //-----------------------------------------
        public void PrimePing(byte PingValue)
        {
            // Only the low four bits select the entry, giving indexes 0 to 15. Example: 0x23
            // selects index 3, "024 seconds".
            int tmp = PingValue & 0x0F;
            cbPingDelay.SelectedIndex = tmp;
        }
        //-----------------------------------------
        public void ExtractPowerOn(out byte PowerOn)
        {
            UIHelper uih = new UIHelper();
            PowerOn = uih.SelectindexGetAction(cbPowerOn);
        }
        //-----------------------------------------
        public void ExtractReceivedOff(out byte ReceivedOff)
        {
            UIHelper uih = new UIHelper();
            ReceivedOff = uih.SelectindexGetAction(cbReceivedOff);
        }
        //-----------------------------------------
        public void ExtractReceivedOn(out byte ReceivedOn)
        {
            UIHelper uih = new UIHelper();
            ReceivedOn = uih.SelectindexGetAction(cbReceivedOn);
        }
        //-----------------------------------------
        public void ExtractSensitivity(out byte Sensitivity)
        {
            UIHelper uih = new UIHelper();
            // Converts back to the 1-based value used by PrimeSensitivity, so index 14 gives 15.
            Sensitivity = (byte)(cbSensitivity.SelectedIndex + 1);
        }
        //-----------------------------------------
        public void ExtractPowerOnMode(out byte PowerOn)
        {
            UIHelper uih = new UIHelper();
            PowerOn = uih.SelectindexGetAction(cbPowerOnMode);
        }
        //-----------------------------------------
        //-----------------------------------------
        //-----------------------------------------
        public void ExtractLastOn(out bool LastOn)
        {
            UIHelper uih = new UIHelper();
            LastOn = !chkLastOn.Checked;
        }
        //-----------------------------------------
        public void ExtractListenOn(out bool ListenOn)
        {
            UIHelper uih = new UIHelper();
            ListenOn = !chkTriggeredByOthers.Checked;
        }
        //-----------------------------------------
        public void ExtractPermissonMode(out byte PermissonMode)
        {
            UIHelper uih = new UIHelper();
            PermissonMode = uih.SelectindexGetAction(cbPermissionOnMode);
        }
        //-----------------------------------------
        public void ExtractPing(out byte Ping)
        {
            UIHelper uih = new UIHelper();
            // Returns the raw list index, except that index 0 is reported as 0x0F. Example: index
            // 3 gives 3, index 0 gives 15, and index 16 gives 16.
            Ping = (byte)cbPingDelay.SelectedIndex;
            if (Ping == 0)
            {
                Ping = 0x0F;
            }
        }
        //-----------------------------------------
        private void cmdCancel_Click(object sender, EventArgs e)
        {
            // Cancel does not call UpdateFromForm, so the fields keep their primed values.
            this.Hide();
            this.Close();
        }
        //-----------------------------------------
        private void cmOK_Click(object sender, EventArgs e)
        {
            // Copies the controls into the fields before hiding. cmOK also carries
            // DialogResult.OK, which ends a modal ShowDialog.
            UpdateFromForm();
            this.Hide();
        }
        //-----------------------------------------
        private void cbPowerOn_SelectedIndexChanged(object sender, EventArgs e)
        {
            // InitializeComponent attaches this handler to DropDownClosed, so it runs whenever the
            // user closes the list, even when the choice is unchanged.
            FlagAsDirty();
        }
        //-----------------------------------------
        private void cbReceivedOff_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
        }
        //-----------------------------------------
        private void cbReceivedOn_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
        }
        //-----------------------------------------
        private void cbSensitivity_SelectedIndexChanged(object sender, EventArgs e)
        {
            FlagAsDirty();
        }
        //-----------------------------------------
        private void chkLastOn_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }
        //-----------------------------------------
        private void chkTriggeredByOthers_Click(object sender, EventArgs e)
        {
            FlagAsDirty();
        }
        //-----------------------------------------
        private void chkLastOn_Click_1(object sender, EventArgs e)
        {
            // Click fires when the user toggles the box, not when PrimeLastOn sets Checked, so
            // priming does not mark the dialog dirty.
            FlagAsDirty();
        }
        //-----------------------------------------
        private void chkTriggeredByOthers_Click_1(object sender, EventArgs e)
        {
            FlagAsDirty();
        }
        //-----------------------------------------
        public void FlagAsDirty()
        {
            // Any user interaction sets the flag; it stays set until the next PrimeAll or
            // ExtractAll.
            m_Dirty = true;
        }
        //-----------------------------------------
        private void cbPermissionOnMode_DropDownClosed(object sender, EventArgs e)
        {
            // Like the other combos, this one counts a closed drop-down as an edit.
            FlagAsDirty();
        }
        //-----------------------------------------
        private void dlgSensorAdvanced_Load(object sender, EventArgs e)
        {

        }
        //-----------------------------------------
        private void cbPingDelay_DropDownClosed(object sender, EventArgs e)
        {
            FlagAsDirty();
        }
        //-----------------------------------------
        private void cbPowerOnMode_DropDownClosed(object sender, EventArgs e)
        {
            FlagAsDirty();
        }
        //-----------------------------------------
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Same disposal pattern as dlgStatus: owned components are released only on an
            // explicit Dispose.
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
            this.label1 = new System.Windows.Forms.Label();
            this.cbPowerOn = new System.Windows.Forms.ComboBox();
            this.cbReceivedOff = new System.Windows.Forms.ComboBox();
            this.label22 = new System.Windows.Forms.Label();
            this.cbReceivedOn = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.cmOK = new System.Windows.Forms.Button();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.cbSensitivity = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.gbVersion2 = new System.Windows.Forms.GroupBox();
            this.chkTriggeredByOthers = new System.Windows.Forms.CheckBox();
            this.chkLastOn = new System.Windows.Forms.CheckBox();
            this.cbPermissionOnMode = new System.Windows.Forms.ComboBox();
            this.lbPermissionMode = new System.Windows.Forms.Label();
            this.cbPingDelay = new System.Windows.Forms.ComboBox();
            this.lbPing = new System.Windows.Forms.Label();
            this.cbPowerOnMode = new System.Windows.Forms.ComboBox();
            this.lbPowerOn = new System.Windows.Forms.Label();
            this.gbVersion2.SuspendLayout();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(71, 14);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(113, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "DALI power on action:";
            // 
            // cbPowerOn
            // 
            this.cbPowerOn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPowerOn.FormattingEnabled = true;
            this.cbPowerOn.Location = new System.Drawing.Point(190, 11);
            this.cbPowerOn.Name = "cbPowerOn";
            this.cbPowerOn.Size = new System.Drawing.Size(169, 21);
            this.cbPowerOn.TabIndex = 1;
            this.cbPowerOn.DropDownClosed += new System.EventHandler(this.cbPowerOn_SelectedIndexChanged);
            // 
            // cbReceivedOff
            // 
            this.cbReceivedOff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbReceivedOff.FormattingEnabled = true;
            this.cbReceivedOff.Location = new System.Drawing.Point(190, 38);
            this.cbReceivedOff.Name = "cbReceivedOff";
            this.cbReceivedOff.Size = new System.Drawing.Size(241, 21);
            this.cbReceivedOff.TabIndex = 3;
            this.cbReceivedOff.DropDownClosed += new System.EventHandler(this.cbReceivedOff_SelectedIndexChanged);
            // 
            // label22
            // 
            this.label22.AutoSize = true;
            this.label22.Location = new System.Drawing.Point(62, 41);
            this.label22.Name = "label22";
            this.label22.Size = new System.Drawing.Size(122, 13);
            this.label22.TabIndex = 2;
            this.label22.Text = "Received Off command:";
            // 
            // cbReceivedOn
            // 
            this.cbReceivedOn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbReceivedOn.FormattingEnabled = true;
            this.cbReceivedOn.Location = new System.Drawing.Point(190, 65);
            this.cbReceivedOn.Name = "cbReceivedOn";
            this.cbReceivedOn.Size = new System.Drawing.Size(241, 21);
            this.cbReceivedOn.TabIndex = 5;
            this.cbReceivedOn.DropDownClosed += new System.EventHandler(this.cbReceivedOn_SelectedIndexChanged);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(62, 68);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(122, 13);
            this.label3.TabIndex = 4;
            this.label3.Text = "Received On command:";
            // 
            // cmOK
            // 
            this.cmOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.cmOK.Location = new System.Drawing.Point(143, 262);
            this.cmOK.Name = "cmOK";
            this.cmOK.Size = new System.Drawing.Size(75, 23);
            this.cmOK.TabIndex = 9;
            this.cmOK.Text = "OK";
            this.cmOK.UseVisualStyleBackColor = true;
            this.cmOK.Click += new System.EventHandler(this.cmOK_Click);
            // 
            // cmdCancel
            // 
            this.cmdCancel.Location = new System.Drawing.Point(234, 262);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new System.Drawing.Size(75, 23);
            this.cmdCancel.TabIndex = 10;
            this.cmdCancel.Text = "Cancel";
            this.cmdCancel.UseVisualStyleBackColor = true;
            this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
            // 
            // cbSensitivity
            // 
            this.cbSensitivity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbSensitivity.FormattingEnabled = true;
            this.cbSensitivity.Items.AddRange(new object[] {
            "01 Highest sensitivity",
            "02",
            "03",
            "04",
            "05",
            "06",
            "07",
            "08",
            "09",
            "10",
            "11",
            "12",
            "13",
            "14",
            "15 Least sensitivity"});
            this.cbSensitivity.Location = new System.Drawing.Point(190, 92);
            this.cbSensitivity.Name = "cbSensitivity";
            this.cbSensitivity.Size = new System.Drawing.Size(169, 21);
            this.cbSensitivity.TabIndex = 12;
            this.cbSensitivity.DropDownClosed += new System.EventHandler(this.cbSensitivity_SelectedIndexChanged);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(106, 95);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(78, 13);
            this.label2.TabIndex = 11;
            this.label2.Text = "PIR Sensitivity:";
            // 
            // gbVersion2
            // 
            this.gbVersion2.Controls.Add(this.chkTriggeredByOthers);
            this.gbVersion2.Controls.Add(this.chkLastOn);
            this.gbVersion2.Location = new System.Drawing.Point(3, 197);
            this.gbVersion2.Name = "gbVersion2";
            this.gbVersion2.Size = new System.Drawing.Size(206, 62);
            this.gbVersion2.TabIndex = 17;
            this.gbVersion2.TabStop = false;
            // 
            // chkTriggeredByOthers
            // 
            this.chkTriggeredByOthers.AutoSize = true;
            this.chkTriggeredByOthers.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.chkTriggeredByOthers.Location = new System.Drawing.Point(20, 35);
            this.chkTriggeredByOthers.Name = "chkTriggeredByOthers";
            this.chkTriggeredByOthers.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkTriggeredByOthers.Size = new System.Drawing.Size(180, 17);
            this.chkTriggeredByOthers.TabIndex = 20;
            this.chkTriggeredByOthers.Text = "Sensor triggered by another PIR:";
            this.chkTriggeredByOthers.UseVisualStyleBackColor = true;
            this.chkTriggeredByOthers.Click += new System.EventHandler(this.chkTriggeredByOthers_Click_1);
            // 
            // chkLastOn
            // 
            this.chkLastOn.AutoSize = true;
            this.chkLastOn.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.chkLastOn.Location = new System.Drawing.Point(91, 12);
            this.chkLastOn.Name = "chkLastOn";
            this.chkLastOn.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkLastOn.Size = new System.Drawing.Size(109, 17);
            this.chkLastOn.TabIndex = 18;
            this.chkLastOn.Text = "Last ON (Master):";
            this.chkLastOn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.chkLastOn.UseVisualStyleBackColor = true;
            this.chkLastOn.Click += new System.EventHandler(this.chkLastOn_Click_1);
            // 
            // cbPermissionOnMode
            // 
            this.cbPermissionOnMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPermissionOnMode.FormattingEnabled = true;
            this.cbPermissionOnMode.Items.AddRange(new object[] {
            "Always",
            "Always ask, always turn on",
            "Tracking plus permissions",
            "Single mode (no Tracking)",
            "Single mode (with tracking)",
            "Tracking"});
            this.cbPermissionOnMode.Location = new System.Drawing.Point(190, 146);
            this.cbPermissionOnMode.Name = "cbPermissionOnMode";
            this.cbPermissionOnMode.Size = new System.Drawing.Size(169, 21);
            this.cbPermissionOnMode.TabIndex = 19;
            this.cbPermissionOnMode.DropDownClosed += new System.EventHandler(this.cbPermissionOnMode_DropDownClosed);
            // 
            // lbPermissionMode
            // 
            this.lbPermissionMode.AutoSize = true;
            this.lbPermissionMode.Location = new System.Drawing.Point(90, 149);
            this.lbPermissionMode.Name = "lbPermissionMode";
            this.lbPermissionMode.Size = new System.Drawing.Size(89, 13);
            this.lbPermissionMode.TabIndex = 18;
            this.lbPermissionMode.Text = "Permission mode:";
            // 
            // cbPingDelay
            // 
            this.cbPingDelay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPingDelay.FormattingEnabled = true;
            this.cbPingDelay.Items.AddRange(new object[] {
            "Disabled",
            "008 seconds",
            "016 seconds",
            "024 seconds",
            "032 seconds",
            "040 seconds",
            "048 seconds",
            "056 seconds",
            "064 seconds",
            "072 seconds",
            "080 seconds",
            "088 seconds",
            "096 seconds",
            "104 seconds",
            "112 seconds",
            "120 seconds",
            "Disabled"});
            this.cbPingDelay.Location = new System.Drawing.Point(190, 173);
            this.cbPingDelay.Name = "cbPingDelay";
            this.cbPingDelay.Size = new System.Drawing.Size(169, 21);
            this.cbPingDelay.TabIndex = 21;
            this.cbPingDelay.DropDownClosed += new System.EventHandler(this.cbPingDelay_DropDownClosed);
            // 
            // lbPing
            // 
            this.lbPing.AutoSize = true;
            this.lbPing.Location = new System.Drawing.Point(120, 176);
            this.lbPing.Name = "lbPing";
            this.lbPing.Size = new System.Drawing.Size(59, 13);
            this.lbPing.TabIndex = 20;
            this.lbPing.Text = "Ping delay:";
            this.lbPing.Visible = false;
            // 
            // cbPowerOnMode
            // 
            this.cbPowerOnMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPowerOnMode.FormattingEnabled = true;
            this.cbPowerOnMode.Items.AddRange(new object[] {
            "Disabled",
            "008 seconds",
            "016 seconds",
            "024 seconds",
            "032 seconds",
            "040 seconds",
            "048 seconds",
            "056 seconds",
            "064 seconds",
            "072 seconds",
            "080 seconds",
            "088 seconds",
            "096 seconds",
            "104 seconds",
            "112 seconds",
            "120 seconds",
            "Disabled"});
            this.cbPowerOnMode.Location = new System.Drawing.Point(190, 119);
            this.cbPowerOnMode.Name = "cbPowerOnMode";
            this.cbPowerOnMode.Size = new System.Drawing.Size(169, 21);
            this.cbPowerOnMode.TabIndex = 23;
            this.cbPowerOnMode.DropDownClosed += new System.EventHandler(this.cbPowerOnMode_DropDownClosed);
            // 
            // lbPowerOn
            // 
            this.lbPowerOn.AutoSize = true;
            this.lbPowerOn.Location = new System.Drawing.Point(101, 122);
            this.lbPowerOn.Name = "lbPowerOn";
            this.lbPowerOn.Size = new System.Drawing.Size(84, 13);
            this.lbPowerOn.TabIndex = 22;
            this.lbPowerOn.Text = "Power on mode:";
            // 
            // dlgSensorAdvanced
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(450, 297);
            this.Controls.Add(this.cbPowerOnMode);
            this.Controls.Add(this.lbPowerOn);
            this.Controls.Add(this.cbPingDelay);
            this.Controls.Add(this.lbPing);
            this.Controls.Add(this.cbPermissionOnMode);
            this.Controls.Add(this.lbPermissionMode);
            this.Controls.Add(this.gbVersion2);
            this.Controls.Add(this.cbSensitivity);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmOK);
            this.Controls.Add(this.cbReceivedOn);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.cbReceivedOff);
            this.Controls.Add(this.label22);
            this.Controls.Add(this.cbPowerOn);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "dlgSensorAdvanced";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Sensor Advanced";
            this.Load += new System.EventHandler(this.dlgSensorAdvanced_Load);
            this.gbVersion2.ResumeLayout(false);
            this.gbVersion2.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
