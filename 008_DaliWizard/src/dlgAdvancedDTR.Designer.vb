<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgAdvancedDTR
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdRead = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.txtCurrentValue = New System.Windows.Forms.TextBox
        Me.cmdReset = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdClose = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cmdInhibit = New System.Windows.Forms.Button
        Me.cmdResetInhibit = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.txtAdvanceValue = New System.Windows.Forms.TextBox
        Me.cmdReadAdvancedValue = New System.Windows.Forms.Button
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.chkLegacy = New System.Windows.Forms.CheckBox
        Me.cmdWriteLegacy = New System.Windows.Forms.Button
        Me.cmdReadlegacy = New System.Windows.Forms.Button
        Me.gbCurrentLux = New System.Windows.Forms.GroupBox
        Me.txtLux = New System.Windows.Forms.TextBox
        Me.cmdCurrentLux = New System.Windows.Forms.Button
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.cmdUpgrade = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.gbCurrentLux.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdRead)
        Me.GroupBox1.Controls.Add(Me.cmdClear)
        Me.GroupBox1.Controls.Add(Me.txtCurrentValue)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(263, 78)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Current DTR value"
        '
        'cmdRead
        '
        Me.cmdRead.Location = New System.Drawing.Point(163, 19)
        Me.cmdRead.Name = "cmdRead"
        Me.cmdRead.Size = New System.Drawing.Size(75, 23)
        Me.cmdRead.TabIndex = 1
        Me.cmdRead.Text = "Read"
        Me.cmdRead.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(163, 48)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(75, 23)
        Me.cmdClear.TabIndex = 1
        Me.cmdClear.Text = "Clear"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'txtCurrentValue
        '
        Me.txtCurrentValue.Location = New System.Drawing.Point(16, 19)
        Me.txtCurrentValue.Name = "txtCurrentValue"
        Me.txtCurrentValue.Size = New System.Drawing.Size(52, 20)
        Me.txtCurrentValue.TabIndex = 0
        '
        'cmdReset
        '
        Me.cmdReset.Location = New System.Drawing.Point(163, 19)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(75, 23)
        Me.cmdReset.TabIndex = 2
        Me.cmdReset.Text = "Reset"
        Me.cmdReset.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdReset)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 164)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(263, 60)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Reset enhanced device"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(99, 495)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdInhibit)
        Me.GroupBox3.Controls.Add(Me.cmdResetInhibit)
        Me.GroupBox3.Location = New System.Drawing.Point(14, 230)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(263, 60)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Inhibit"
        '
        'cmdInhibit
        '
        Me.cmdInhibit.Location = New System.Drawing.Point(18, 19)
        Me.cmdInhibit.Name = "cmdInhibit"
        Me.cmdInhibit.Size = New System.Drawing.Size(75, 23)
        Me.cmdInhibit.TabIndex = 3
        Me.cmdInhibit.Text = "Inhibit"
        Me.cmdInhibit.UseVisualStyleBackColor = True
        '
        'cmdResetInhibit
        '
        Me.cmdResetInhibit.Location = New System.Drawing.Point(163, 19)
        Me.cmdResetInhibit.Name = "cmdResetInhibit"
        Me.cmdResetInhibit.Size = New System.Drawing.Size(75, 23)
        Me.cmdResetInhibit.TabIndex = 2
        Me.cmdResetInhibit.Text = "Reset inhibit"
        Me.cmdResetInhibit.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtAdvanceValue)
        Me.GroupBox4.Controls.Add(Me.cmdReadAdvancedValue)
        Me.GroupBox4.Location = New System.Drawing.Point(14, 98)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(263, 60)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Read advanced value"
        '
        'txtAdvanceValue
        '
        Me.txtAdvanceValue.Location = New System.Drawing.Point(16, 21)
        Me.txtAdvanceValue.Name = "txtAdvanceValue"
        Me.txtAdvanceValue.Size = New System.Drawing.Size(52, 20)
        Me.txtAdvanceValue.TabIndex = 3
        '
        'cmdReadAdvancedValue
        '
        Me.cmdReadAdvancedValue.Location = New System.Drawing.Point(163, 19)
        Me.cmdReadAdvancedValue.Name = "cmdReadAdvancedValue"
        Me.cmdReadAdvancedValue.Size = New System.Drawing.Size(75, 23)
        Me.cmdReadAdvancedValue.TabIndex = 2
        Me.cmdReadAdvancedValue.Text = "Read"
        Me.cmdReadAdvancedValue.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkLegacy)
        Me.GroupBox5.Controls.Add(Me.cmdWriteLegacy)
        Me.GroupBox5.Controls.Add(Me.cmdReadlegacy)
        Me.GroupBox5.Location = New System.Drawing.Point(14, 296)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(263, 60)
        Me.GroupBox5.TabIndex = 7
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Legacy Mode"
        '
        'chkLegacy
        '
        Me.chkLegacy.AutoSize = True
        Me.chkLegacy.Location = New System.Drawing.Point(99, 23)
        Me.chkLegacy.Name = "chkLegacy"
        Me.chkLegacy.Size = New System.Drawing.Size(61, 17)
        Me.chkLegacy.TabIndex = 4
        Me.chkLegacy.Text = "Legacy"
        Me.chkLegacy.UseVisualStyleBackColor = True
        '
        'cmdWriteLegacy
        '
        Me.cmdWriteLegacy.Location = New System.Drawing.Point(18, 19)
        Me.cmdWriteLegacy.Name = "cmdWriteLegacy"
        Me.cmdWriteLegacy.Size = New System.Drawing.Size(75, 23)
        Me.cmdWriteLegacy.TabIndex = 3
        Me.cmdWriteLegacy.Text = "Write"
        Me.cmdWriteLegacy.UseVisualStyleBackColor = True
        '
        'cmdReadlegacy
        '
        Me.cmdReadlegacy.Location = New System.Drawing.Point(163, 19)
        Me.cmdReadlegacy.Name = "cmdReadlegacy"
        Me.cmdReadlegacy.Size = New System.Drawing.Size(75, 23)
        Me.cmdReadlegacy.TabIndex = 2
        Me.cmdReadlegacy.Text = "Read"
        Me.cmdReadlegacy.UseVisualStyleBackColor = True
        '
        'gbCurrentLux
        '
        Me.gbCurrentLux.Controls.Add(Me.txtLux)
        Me.gbCurrentLux.Controls.Add(Me.cmdCurrentLux)
        Me.gbCurrentLux.Location = New System.Drawing.Point(14, 362)
        Me.gbCurrentLux.Name = "gbCurrentLux"
        Me.gbCurrentLux.Size = New System.Drawing.Size(263, 60)
        Me.gbCurrentLux.TabIndex = 8
        Me.gbCurrentLux.TabStop = False
        Me.gbCurrentLux.Text = "Current lux value"
        '
        'txtLux
        '
        Me.txtLux.Location = New System.Drawing.Point(16, 21)
        Me.txtLux.Name = "txtLux"
        Me.txtLux.Size = New System.Drawing.Size(52, 20)
        Me.txtLux.TabIndex = 3
        '
        'cmdCurrentLux
        '
        Me.cmdCurrentLux.Location = New System.Drawing.Point(163, 19)
        Me.cmdCurrentLux.Name = "cmdCurrentLux"
        Me.cmdCurrentLux.Size = New System.Drawing.Size(75, 23)
        Me.cmdCurrentLux.TabIndex = 2
        Me.cmdCurrentLux.Text = "Read"
        Me.cmdCurrentLux.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.cmdUpgrade)
        Me.GroupBox6.Location = New System.Drawing.Point(14, 428)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(263, 60)
        Me.GroupBox6.TabIndex = 9
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Reset upgraded devices"
        '
        'cmdUpgrade
        '
        Me.cmdUpgrade.Location = New System.Drawing.Point(163, 19)
        Me.cmdUpgrade.Name = "cmdUpgrade"
        Me.cmdUpgrade.Size = New System.Drawing.Size(75, 23)
        Me.cmdUpgrade.TabIndex = 2
        Me.cmdUpgrade.Text = "Update"
        Me.cmdUpgrade.UseVisualStyleBackColor = True
        '
        'dlgAdvancedDTR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 530)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.gbCurrentLux)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgAdvancedDTR"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Enhanced DTR"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.gbCurrentLux.ResumeLayout(False)
        Me.gbCurrentLux.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdRead As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents txtCurrentValue As System.Windows.Forms.TextBox
    Friend WithEvents cmdReset As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdResetInhibit As System.Windows.Forms.Button
    Friend WithEvents cmdInhibit As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtAdvanceValue As System.Windows.Forms.TextBox
    Friend WithEvents cmdReadAdvancedValue As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents chkLegacy As System.Windows.Forms.CheckBox
    Friend WithEvents cmdWriteLegacy As System.Windows.Forms.Button
    Friend WithEvents cmdReadlegacy As System.Windows.Forms.Button
    Friend WithEvents gbCurrentLux As System.Windows.Forms.GroupBox
    Friend WithEvents txtLux As System.Windows.Forms.TextBox
    Friend WithEvents cmdCurrentLux As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdUpgrade As System.Windows.Forms.Button

End Class
