<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFindNew
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents nudAddress As System.Windows.Forms.NumericUpDown
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.nudAddress = New System.Windows.Forms.NumericUpDown()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butOK = New System.Windows.Forms.Button()
        Me.grbIdentify = New System.Windows.Forms.GroupBox()
        Me.optMinMax = New System.Windows.Forms.RadioButton()
        Me.optMaxMin = New System.Windows.Forms.RadioButton()
        Me.optMaxOff = New System.Windows.Forms.RadioButton()
        Me.optNone = New System.Windows.Forms.RadioButton()
        Me.lblIdentify = New System.Windows.Forms.Label()
        CType(Me.nudAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbIdentify.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblAddress
        '
        Me.lblAddress.Location = New System.Drawing.Point(16, 17)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(185, 20)
        Me.lblAddress.TabIndex = 0
        Me.lblAddress.Text = "Start DALI Addressing from number:"
        Me.lblAddress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudAddress
        '
        Me.nudAddress.Location = New System.Drawing.Point(208, 20)
        Me.nudAddress.Maximum = New Decimal(New Integer() {63, 0, 0, 0})
        Me.nudAddress.Name = "nudAddress"
        Me.nudAddress.Size = New System.Drawing.Size(48, 20)
        Me.nudAddress.TabIndex = 1
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butCancel.Location = New System.Drawing.Point(184, 225)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(80, 24)
        Me.butCancel.TabIndex = 4
        Me.butCancel.Text = "Cancel"
        '
        'butOK
        '
        Me.butOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butOK.Location = New System.Drawing.Point(96, 225)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(80, 24)
        Me.butOK.TabIndex = 3
        Me.butOK.Text = "Start"
        '
        'grbIdentify
        '
        Me.grbIdentify.Controls.Add(Me.optMinMax)
        Me.grbIdentify.Controls.Add(Me.optMaxMin)
        Me.grbIdentify.Controls.Add(Me.optMaxOff)
        Me.grbIdentify.Controls.Add(Me.optNone)
        Me.grbIdentify.Controls.Add(Me.lblIdentify)
        Me.grbIdentify.Location = New System.Drawing.Point(8, 56)
        Me.grbIdentify.Name = "grbIdentify"
        Me.grbIdentify.Size = New System.Drawing.Size(256, 158)
        Me.grbIdentify.TabIndex = 2
        Me.grbIdentify.TabStop = False
        Me.grbIdentify.Text = "Identify"
        '
        'optMinMax
        '
        Me.optMinMax.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.optMinMax.Location = New System.Drawing.Point(40, 126)
        Me.optMinMax.Name = "optMinMax"
        Me.optMinMax.Size = New System.Drawing.Size(184, 16)
        Me.optMinMax.TabIndex = 4
        Me.optMinMax.Text = "Minimum / [Maximum]"
        '
        'optMaxMin
        '
        Me.optMaxMin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.optMaxMin.Location = New System.Drawing.Point(40, 104)
        Me.optMaxMin.Name = "optMaxMin"
        Me.optMaxMin.Size = New System.Drawing.Size(184, 16)
        Me.optMaxMin.TabIndex = 3
        Me.optMaxMin.Text = "Maximum / [Minimum]"
        '
        'optMaxOff
        '
        Me.optMaxOff.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.optMaxOff.Location = New System.Drawing.Point(40, 82)
        Me.optMaxOff.Name = "optMaxOff"
        Me.optMaxOff.Size = New System.Drawing.Size(184, 16)
        Me.optMaxOff.TabIndex = 2
        Me.optMaxOff.Text = "Maximum / [Off]"
        '
        'optNone
        '
        Me.optNone.Checked = True
        Me.optNone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.optNone.Location = New System.Drawing.Point(40, 60)
        Me.optNone.Name = "optNone"
        Me.optNone.Size = New System.Drawing.Size(184, 16)
        Me.optNone.TabIndex = 1
        Me.optNone.TabStop = True
        Me.optNone.Text = "None"
        '
        'lblIdentify
        '
        Me.lblIdentify.Location = New System.Drawing.Point(16, 20)
        Me.lblIdentify.Name = "lblIdentify"
        Me.lblIdentify.Size = New System.Drawing.Size(232, 36)
        Me.lblIdentify.TabIndex = 0
        Me.lblIdentify.Text = "Select the visual feedback for when a device is addressed or selected."
        '
        'frmFindNew
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(274, 261)
        Me.ControlBox = False
        Me.Controls.Add(Me.grbIdentify)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.lblAddress)
        Me.Controls.Add(Me.nudAddress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmFindNew"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find New"
        CType(Me.nudAddress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbIdentify.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grbIdentify As System.Windows.Forms.GroupBox
    Friend WithEvents lblIdentify As System.Windows.Forms.Label
    Friend WithEvents optNone As System.Windows.Forms.RadioButton
    Friend WithEvents optMaxOff As System.Windows.Forms.RadioButton
    Friend WithEvents optMinMax As System.Windows.Forms.RadioButton
    Friend WithEvents optMaxMin As System.Windows.Forms.RadioButton
End Class
