<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSwitch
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
        Me.lblProfile = New System.Windows.Forms.Label
        Me.cboProfile = New System.Windows.Forms.ComboBox
        Me.lblGroup = New System.Windows.Forms.Label
        Me.cboTarget = New System.Windows.Forms.ComboBox
        Me.lblType = New System.Windows.Forms.Label
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.lblLED = New System.Windows.Forms.Label
        Me.cboLED = New System.Windows.Forms.ComboBox
        Me.butOK = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.tabSettings = New System.Windows.Forms.TabControl
        Me.tabTargets = New System.Windows.Forms.TabPage
        Me.cboTarget4 = New System.Windows.Forms.ComboBox
        Me.lblTarget4 = New System.Windows.Forms.Label
        Me.cboTarget3 = New System.Windows.Forms.ComboBox
        Me.lblTarget3 = New System.Windows.Forms.Label
        Me.cboTarget2 = New System.Windows.Forms.ComboBox
        Me.lblTarget2 = New System.Windows.Forms.Label
        Me.tabActions = New System.Windows.Forms.TabPage
        Me.tabSettings.SuspendLayout()
        Me.tabTargets.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblProfile
        '
        Me.lblProfile.AutoSize = True
        Me.lblProfile.Location = New System.Drawing.Point(30, 27)
        Me.lblProfile.Name = "lblProfile"
        Me.lblProfile.Size = New System.Drawing.Size(39, 13)
        Me.lblProfile.TabIndex = 0
        Me.lblProfile.Text = "Profile:"
        '
        'cboProfile
        '
        Me.cboProfile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProfile.FormattingEnabled = True
        Me.cboProfile.Items.AddRange(New Object() {"Profile 1", "Profile 2", "Profile 3", "Profile 4"})
        Me.cboProfile.Location = New System.Drawing.Point(97, 24)
        Me.cboProfile.Name = "cboProfile"
        Me.cboProfile.Size = New System.Drawing.Size(157, 21)
        Me.cboProfile.TabIndex = 1
        '
        'lblGroup
        '
        Me.lblGroup.AutoSize = True
        Me.lblGroup.Location = New System.Drawing.Point(30, 68)
        Me.lblGroup.Name = "lblGroup"
        Me.lblGroup.Size = New System.Drawing.Size(39, 13)
        Me.lblGroup.TabIndex = 2
        Me.lblGroup.Text = "Group:"
        '
        'cboTarget
        '
        Me.cboTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTarget.FormattingEnabled = True
        Me.cboTarget.Items.AddRange(New Object() {"Broadcast", "Group 1", "Group 2", "Group 3", "Group 4", "Group 5", "Group 6", "Group 7", "Group 8", "Group 9", "Group 10", "Group 11", "Group 12", "Group 13", "Group 14", "Group 15", "Group 16"})
        Me.cboTarget.Location = New System.Drawing.Point(97, 65)
        Me.cboTarget.Name = "cboTarget"
        Me.cboTarget.Size = New System.Drawing.Size(157, 21)
        Me.cboTarget.TabIndex = 3
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(30, 108)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(34, 13)
        Me.lblType.TabIndex = 4
        Me.lblType.Text = "Type:"
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.FormattingEnabled = True
        Me.cboType.Items.AddRange(New Object() {"Action", "Toggle", "Dimmer", "Memory Dimmer"})
        Me.cboType.Location = New System.Drawing.Point(97, 105)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(157, 21)
        Me.cboType.TabIndex = 5
        '
        'lblLED
        '
        Me.lblLED.AutoSize = True
        Me.lblLED.Location = New System.Drawing.Point(30, 148)
        Me.lblLED.Name = "lblLED"
        Me.lblLED.Size = New System.Drawing.Size(31, 13)
        Me.lblLED.TabIndex = 6
        Me.lblLED.Text = "LED:"
        '
        'cboLED
        '
        Me.cboLED.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLED.FormattingEnabled = True
        Me.cboLED.Items.AddRange(New Object() {"Communications", "Status", "Nightlight"})
        Me.cboLED.Location = New System.Drawing.Point(97, 145)
        Me.cboLED.Name = "cboLED"
        Me.cboLED.Size = New System.Drawing.Size(157, 21)
        Me.cboLED.TabIndex = 7
        '
        'butOK
        '
        Me.butOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butOK.Location = New System.Drawing.Point(72, 200)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(88, 27)
        Me.butOK.TabIndex = 8
        Me.butOK.Text = "OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(166, 200)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(88, 27)
        Me.butCancel.TabIndex = 9
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'tabSettings
        '
        Me.tabSettings.Controls.Add(Me.tabTargets)
        Me.tabSettings.Controls.Add(Me.tabActions)
        Me.tabSettings.Location = New System.Drawing.Point(293, 16)
        Me.tabSettings.Name = "tabSettings"
        Me.tabSettings.SelectedIndex = 0
        Me.tabSettings.Size = New System.Drawing.Size(316, 210)
        Me.tabSettings.TabIndex = 10
        '
        'tabTargets
        '
        Me.tabTargets.Controls.Add(Me.cboTarget4)
        Me.tabTargets.Controls.Add(Me.lblTarget4)
        Me.tabTargets.Controls.Add(Me.cboTarget3)
        Me.tabTargets.Controls.Add(Me.lblTarget3)
        Me.tabTargets.Controls.Add(Me.cboTarget2)
        Me.tabTargets.Controls.Add(Me.lblTarget2)
        Me.tabTargets.Location = New System.Drawing.Point(4, 22)
        Me.tabTargets.Name = "tabTargets"
        Me.tabTargets.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTargets.Size = New System.Drawing.Size(308, 184)
        Me.tabTargets.TabIndex = 0
        Me.tabTargets.Text = "Groups"
        Me.tabTargets.UseVisualStyleBackColor = True
        '
        'cboTarget4
        '
        Me.cboTarget4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTarget4.FormattingEnabled = True
        Me.cboTarget4.Items.AddRange(New Object() {"(none)", "Broadcast", "Group 1", "Group 2", "Group 3", "Group 4", "Group 5", "Group 6", "Group 7", "Group 8", "Group 9", "Group 10", "Group 11", "Group 12", "Group 13", "Group 14", "Group 15", "Group 16"})
        Me.cboTarget4.Location = New System.Drawing.Point(107, 107)
        Me.cboTarget4.Name = "cboTarget4"
        Me.cboTarget4.Size = New System.Drawing.Size(157, 21)
        Me.cboTarget4.TabIndex = 9
        '
        'lblTarget4
        '
        Me.lblTarget4.AutoSize = True
        Me.lblTarget4.Location = New System.Drawing.Point(40, 110)
        Me.lblTarget4.Name = "lblTarget4"
        Me.lblTarget4.Size = New System.Drawing.Size(39, 13)
        Me.lblTarget4.TabIndex = 8
        Me.lblTarget4.Text = "Group:"
        '
        'cboTarget3
        '
        Me.cboTarget3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTarget3.FormattingEnabled = True
        Me.cboTarget3.Items.AddRange(New Object() {"(none)", "Broadcast", "Group 1", "Group 2", "Group 3", "Group 4", "Group 5", "Group 6", "Group 7", "Group 8", "Group 9", "Group 10", "Group 11", "Group 12", "Group 13", "Group 14", "Group 15", "Group 16"})
        Me.cboTarget3.Location = New System.Drawing.Point(107, 67)
        Me.cboTarget3.Name = "cboTarget3"
        Me.cboTarget3.Size = New System.Drawing.Size(157, 21)
        Me.cboTarget3.TabIndex = 7
        '
        'lblTarget3
        '
        Me.lblTarget3.AutoSize = True
        Me.lblTarget3.Location = New System.Drawing.Point(40, 70)
        Me.lblTarget3.Name = "lblTarget3"
        Me.lblTarget3.Size = New System.Drawing.Size(39, 13)
        Me.lblTarget3.TabIndex = 6
        Me.lblTarget3.Text = "Group:"
        '
        'cboTarget2
        '
        Me.cboTarget2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTarget2.FormattingEnabled = True
        Me.cboTarget2.Items.AddRange(New Object() {"(none)", "Broadcast", "Group 1", "Group 2", "Group 3", "Group 4", "Group 5", "Group 6", "Group 7", "Group 8", "Group 9", "Group 10", "Group 11", "Group 12", "Group 13", "Group 14", "Group 15", "Group 16"})
        Me.cboTarget2.Location = New System.Drawing.Point(107, 27)
        Me.cboTarget2.Name = "cboTarget2"
        Me.cboTarget2.Size = New System.Drawing.Size(157, 21)
        Me.cboTarget2.TabIndex = 5
        '
        'lblTarget2
        '
        Me.lblTarget2.AutoSize = True
        Me.lblTarget2.Location = New System.Drawing.Point(40, 30)
        Me.lblTarget2.Name = "lblTarget2"
        Me.lblTarget2.Size = New System.Drawing.Size(39, 13)
        Me.lblTarget2.TabIndex = 4
        Me.lblTarget2.Text = "Group:"
        '
        'tabActions
        '
        Me.tabActions.Location = New System.Drawing.Point(4, 22)
        Me.tabActions.Name = "tabActions"
        Me.tabActions.Padding = New System.Windows.Forms.Padding(3)
        Me.tabActions.Size = New System.Drawing.Size(308, 184)
        Me.tabActions.TabIndex = 1
        Me.tabActions.Text = "Actions"
        Me.tabActions.UseVisualStyleBackColor = True
        '
        'frmSwitch
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(277, 252)
        Me.ControlBox = False
        Me.Controls.Add(Me.tabSettings)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.cboLED)
        Me.Controls.Add(Me.lblLED)
        Me.Controls.Add(Me.cboType)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.cboTarget)
        Me.Controls.Add(Me.lblGroup)
        Me.Controls.Add(Me.cboProfile)
        Me.Controls.Add(Me.lblProfile)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSwitch"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DALI Switch"
        Me.tabSettings.ResumeLayout(False)
        Me.tabTargets.ResumeLayout(False)
        Me.tabTargets.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    Friend WithEvents cboProfile As System.Windows.Forms.ComboBox
    Friend WithEvents lblGroup As System.Windows.Forms.Label
    Friend WithEvents cboTarget As System.Windows.Forms.ComboBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents lblLED As System.Windows.Forms.Label
    Friend WithEvents cboLED As System.Windows.Forms.ComboBox
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents tabSettings As System.Windows.Forms.TabControl
    Friend WithEvents tabTargets As System.Windows.Forms.TabPage
    Friend WithEvents tabActions As System.Windows.Forms.TabPage
    Friend WithEvents cboTarget4 As System.Windows.Forms.ComboBox
    Friend WithEvents lblTarget4 As System.Windows.Forms.Label
    Friend WithEvents cboTarget3 As System.Windows.Forms.ComboBox
    Friend WithEvents lblTarget3 As System.Windows.Forms.Label
    Friend WithEvents cboTarget2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblTarget2 As System.Windows.Forms.Label
End Class
