<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScan
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butOK = New System.Windows.Forms.Button()
        Me.grbDisplay = New System.Windows.Forms.GroupBox()
        Me.optGroup = New System.Windows.Forms.RadioButton()
        Me.optDeviceType = New System.Windows.Forms.RadioButton()
        Me.optNone = New System.Windows.Forms.RadioButton()
        Me.gpbScanRange = New System.Windows.Forms.GroupBox()
        Me.chkExtendedVersion = New System.Windows.Forms.CheckBox()
        Me.chkShowGroups = New System.Windows.Forms.CheckBox()
        Me.chkClearView = New System.Windows.Forms.CheckBox()
        Me.chkSerialNum = New System.Windows.Forms.CheckBox()
        Me.chkFastscan = New System.Windows.Forms.CheckBox()
        Me.optScanRange = New System.Windows.Forms.RadioButton()
        Me.optScanAll = New System.Windows.Forms.RadioButton()
        Me.lblEndAddress = New System.Windows.Forms.Label()
        Me.nudEndAddress = New System.Windows.Forms.NumericUpDown()
        Me.lblStartAddress = New System.Windows.Forms.Label()
        Me.nudStartAddress = New System.Windows.Forms.NumericUpDown()
        Me.grbDisplay.SuspendLayout()
        Me.gpbScanRange.SuspendLayout()
        CType(Me.nudEndAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStartAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butCancel.Location = New System.Drawing.Point(195, 377)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(80, 24)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "Cancel"
        '
        'butOK
        '
        Me.butOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butOK.Location = New System.Drawing.Point(107, 377)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(80, 24)
        Me.butOK.TabIndex = 0
        Me.butOK.Text = "Start"
        '
        'grbDisplay
        '
        Me.grbDisplay.Controls.Add(Me.optGroup)
        Me.grbDisplay.Controls.Add(Me.optDeviceType)
        Me.grbDisplay.Controls.Add(Me.optNone)
        Me.grbDisplay.Location = New System.Drawing.Point(12, 265)
        Me.grbDisplay.Name = "grbDisplay"
        Me.grbDisplay.Size = New System.Drawing.Size(263, 94)
        Me.grbDisplay.TabIndex = 3
        Me.grbDisplay.TabStop = False
        Me.grbDisplay.Text = "Display by"
        '
        'optGroup
        '
        Me.optGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.optGroup.Location = New System.Drawing.Point(44, 65)
        Me.optGroup.Name = "optGroup"
        Me.optGroup.Size = New System.Drawing.Size(184, 17)
        Me.optGroup.TabIndex = 2
        Me.optGroup.Text = "Group"
        '
        'optDeviceType
        '
        Me.optDeviceType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.optDeviceType.Location = New System.Drawing.Point(44, 42)
        Me.optDeviceType.Name = "optDeviceType"
        Me.optDeviceType.Size = New System.Drawing.Size(184, 17)
        Me.optDeviceType.TabIndex = 1
        Me.optDeviceType.Text = "Device Type"
        '
        'optNone
        '
        Me.optNone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.optNone.Location = New System.Drawing.Point(44, 19)
        Me.optNone.Name = "optNone"
        Me.optNone.Size = New System.Drawing.Size(184, 17)
        Me.optNone.TabIndex = 0
        Me.optNone.Text = "None"
        '
        'gpbScanRange
        '
        Me.gpbScanRange.Controls.Add(Me.chkExtendedVersion)
        Me.gpbScanRange.Controls.Add(Me.chkShowGroups)
        Me.gpbScanRange.Controls.Add(Me.chkClearView)
        Me.gpbScanRange.Controls.Add(Me.chkSerialNum)
        Me.gpbScanRange.Controls.Add(Me.chkFastscan)
        Me.gpbScanRange.Controls.Add(Me.optScanRange)
        Me.gpbScanRange.Controls.Add(Me.optScanAll)
        Me.gpbScanRange.Controls.Add(Me.lblEndAddress)
        Me.gpbScanRange.Controls.Add(Me.nudEndAddress)
        Me.gpbScanRange.Controls.Add(Me.lblStartAddress)
        Me.gpbScanRange.Controls.Add(Me.nudStartAddress)
        Me.gpbScanRange.Location = New System.Drawing.Point(12, 12)
        Me.gpbScanRange.Name = "gpbScanRange"
        Me.gpbScanRange.Size = New System.Drawing.Size(263, 226)
        Me.gpbScanRange.TabIndex = 2
        Me.gpbScanRange.TabStop = False
        Me.gpbScanRange.Text = "Scan Options"
        '
        'chkExtendedVersion
        '
        Me.chkExtendedVersion.AutoSize = True
        Me.chkExtendedVersion.Location = New System.Drawing.Point(13, 203)
        Me.chkExtendedVersion.Name = "chkExtendedVersion"
        Me.chkExtendedVersion.Size = New System.Drawing.Size(162, 17)
        Me.chkExtendedVersion.TabIndex = 10
        Me.chkExtendedVersion.Text = "Extended version information"
        Me.chkExtendedVersion.UseVisualStyleBackColor = True
        '
        'chkShowGroups
        '
        Me.chkShowGroups.AutoSize = True
        Me.chkShowGroups.Location = New System.Drawing.Point(13, 181)
        Me.chkShowGroups.Name = "chkShowGroups"
        Me.chkShowGroups.Size = New System.Drawing.Size(90, 17)
        Me.chkShowGroups.TabIndex = 9
        Me.chkShowGroups.Text = "Show Groups"
        Me.chkShowGroups.UseVisualStyleBackColor = True
        '
        'chkClearView
        '
        Me.chkClearView.AutoSize = True
        Me.chkClearView.Checked = True
        Me.chkClearView.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClearView.Location = New System.Drawing.Point(13, 160)
        Me.chkClearView.Name = "chkClearView"
        Me.chkClearView.Size = New System.Drawing.Size(76, 17)
        Me.chkClearView.TabIndex = 8
        Me.chkClearView.Text = "Clear View"
        Me.chkClearView.UseVisualStyleBackColor = True
        '
        'chkSerialNum
        '
        Me.chkSerialNum.AutoSize = True
        Me.chkSerialNum.Location = New System.Drawing.Point(13, 138)
        Me.chkSerialNum.Name = "chkSerialNum"
        Me.chkSerialNum.Size = New System.Drawing.Size(125, 17)
        Me.chkSerialNum.TabIndex = 7
        Me.chkSerialNum.Text = "Scan Serial Numbers"
        Me.chkSerialNum.UseVisualStyleBackColor = True
        '
        'chkFastscan
        '
        Me.chkFastscan.AutoSize = True
        Me.chkFastscan.Location = New System.Drawing.Point(13, 115)
        Me.chkFastscan.Name = "chkFastscan"
        Me.chkFastscan.Size = New System.Drawing.Size(96, 17)
        Me.chkFastscan.TabIndex = 6
        Me.chkFastscan.Text = "Use Fast Scan"
        Me.chkFastscan.UseVisualStyleBackColor = True
        '
        'optScanRange
        '
        Me.optScanRange.AutoSize = True
        Me.optScanRange.Location = New System.Drawing.Point(13, 41)
        Me.optScanRange.Name = "optScanRange"
        Me.optScanRange.Size = New System.Drawing.Size(120, 17)
        Me.optScanRange.TabIndex = 1
        Me.optScanRange.Text = "Scan address range"
        Me.optScanRange.UseVisualStyleBackColor = True
        '
        'optScanAll
        '
        Me.optScanAll.AutoSize = True
        Me.optScanAll.Location = New System.Drawing.Point(13, 18)
        Me.optScanAll.Name = "optScanAll"
        Me.optScanAll.Size = New System.Drawing.Size(114, 17)
        Me.optScanAll.TabIndex = 0
        Me.optScanAll.Text = "Scan all addresses"
        Me.optScanAll.UseVisualStyleBackColor = True
        '
        'lblEndAddress
        '
        Me.lblEndAddress.Location = New System.Drawing.Point(41, 85)
        Me.lblEndAddress.Name = "lblEndAddress"
        Me.lblEndAddress.Size = New System.Drawing.Size(155, 20)
        Me.lblEndAddress.TabIndex = 4
        Me.lblEndAddress.Text = "End scan at address number:"
        Me.lblEndAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudEndAddress
        '
        Me.nudEndAddress.Enabled = False
        Me.nudEndAddress.Location = New System.Drawing.Point(202, 87)
        Me.nudEndAddress.Maximum = New Decimal(New Integer() {63, 0, 0, 0})
        Me.nudEndAddress.Name = "nudEndAddress"
        Me.nudEndAddress.Size = New System.Drawing.Size(48, 20)
        Me.nudEndAddress.TabIndex = 5
        Me.nudEndAddress.Value = New Decimal(New Integer() {63, 0, 0, 0})
        '
        'lblStartAddress
        '
        Me.lblStartAddress.Location = New System.Drawing.Point(41, 61)
        Me.lblStartAddress.Name = "lblStartAddress"
        Me.lblStartAddress.Size = New System.Drawing.Size(155, 20)
        Me.lblStartAddress.TabIndex = 2
        Me.lblStartAddress.Text = "Start scan at address number:"
        Me.lblStartAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudStartAddress
        '
        Me.nudStartAddress.Enabled = False
        Me.nudStartAddress.Location = New System.Drawing.Point(202, 63)
        Me.nudStartAddress.Maximum = New Decimal(New Integer() {63, 0, 0, 0})
        Me.nudStartAddress.Name = "nudStartAddress"
        Me.nudStartAddress.Size = New System.Drawing.Size(48, 20)
        Me.nudStartAddress.TabIndex = 3
        '
        'frmScan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(287, 405)
        Me.ControlBox = False
        Me.Controls.Add(Me.gpbScanRange)
        Me.Controls.Add(Me.grbDisplay)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmScan"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Analyze"
        Me.grbDisplay.ResumeLayout(False)
        Me.gpbScanRange.ResumeLayout(False)
        Me.gpbScanRange.PerformLayout()
        CType(Me.nudEndAddress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStartAddress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents grbDisplay As System.Windows.Forms.GroupBox
    Friend WithEvents optGroup As System.Windows.Forms.RadioButton
    Friend WithEvents optDeviceType As System.Windows.Forms.RadioButton
    Friend WithEvents optNone As System.Windows.Forms.RadioButton
    Friend WithEvents gpbScanRange As System.Windows.Forms.GroupBox
    Friend WithEvents chkFastscan As System.Windows.Forms.CheckBox
    Friend WithEvents optScanRange As System.Windows.Forms.RadioButton
    Friend WithEvents optScanAll As System.Windows.Forms.RadioButton
    Friend WithEvents lblEndAddress As System.Windows.Forms.Label
    Friend WithEvents nudEndAddress As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblStartAddress As System.Windows.Forms.Label
    Friend WithEvents nudStartAddress As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkSerialNum As System.Windows.Forms.CheckBox
    Friend WithEvents chkClearView As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowGroups As System.Windows.Forms.CheckBox
    Friend WithEvents chkExtendedVersion As System.Windows.Forms.CheckBox
End Class
