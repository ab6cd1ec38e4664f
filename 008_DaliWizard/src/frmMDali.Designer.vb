<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMDali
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
        Me.lblDTR = New System.Windows.Forms.Label
        Me.txtDTR = New System.Windows.Forms.TextBox
        Me.txtDTR1 = New System.Windows.Forms.TextBox
        Me.lblDTR1 = New System.Windows.Forms.Label
        Me.txtDTR2 = New System.Windows.Forms.TextBox
        Me.lblDTR2 = New System.Windows.Forms.Label
        Me.butOK = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblDTR
        '
        Me.lblDTR.AutoSize = True
        Me.lblDTR.Location = New System.Drawing.Point(33, 31)
        Me.lblDTR.Name = "lblDTR"
        Me.lblDTR.Size = New System.Drawing.Size(33, 13)
        Me.lblDTR.TabIndex = 0
        Me.lblDTR.Text = "DTR:"
        '
        'txtDTR
        '
        Me.txtDTR.Location = New System.Drawing.Point(104, 28)
        Me.txtDTR.MaxLength = 3
        Me.txtDTR.Name = "txtDTR"
        Me.txtDTR.Size = New System.Drawing.Size(72, 20)
        Me.txtDTR.TabIndex = 1
        '
        'txtDTR1
        '
        Me.txtDTR1.Location = New System.Drawing.Point(104, 63)
        Me.txtDTR1.MaxLength = 3
        Me.txtDTR1.Name = "txtDTR1"
        Me.txtDTR1.Size = New System.Drawing.Size(72, 20)
        Me.txtDTR1.TabIndex = 3
        '
        'lblDTR1
        '
        Me.lblDTR1.AutoSize = True
        Me.lblDTR1.Location = New System.Drawing.Point(33, 66)
        Me.lblDTR1.Name = "lblDTR1"
        Me.lblDTR1.Size = New System.Drawing.Size(39, 13)
        Me.lblDTR1.TabIndex = 2
        Me.lblDTR1.Text = "DTR1:"
        '
        'txtDTR2
        '
        Me.txtDTR2.Location = New System.Drawing.Point(104, 98)
        Me.txtDTR2.MaxLength = 3
        Me.txtDTR2.Name = "txtDTR2"
        Me.txtDTR2.Size = New System.Drawing.Size(72, 20)
        Me.txtDTR2.TabIndex = 5
        '
        'lblDTR2
        '
        Me.lblDTR2.AutoSize = True
        Me.lblDTR2.Location = New System.Drawing.Point(33, 101)
        Me.lblDTR2.Name = "lblDTR2"
        Me.lblDTR2.Size = New System.Drawing.Size(39, 13)
        Me.lblDTR2.TabIndex = 4
        Me.lblDTR2.Text = "DTR2:"
        '
        'butOK
        '
        Me.butOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butOK.Location = New System.Drawing.Point(27, 145)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(77, 30)
        Me.butOK.TabIndex = 6
        Me.butOK.Text = "OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(126, 145)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(77, 30)
        Me.butCancel.TabIndex = 7
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'frmMDali
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(225, 191)
        Me.ControlBox = False
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.txtDTR2)
        Me.Controls.Add(Me.lblDTR2)
        Me.Controls.Add(Me.txtDTR1)
        Me.Controls.Add(Me.lblDTR1)
        Me.Controls.Add(Me.txtDTR)
        Me.Controls.Add(Me.lblDTR)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmMDali"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DALI"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDTR As System.Windows.Forms.Label
    Friend WithEvents txtDTR As System.Windows.Forms.TextBox
    Friend WithEvents txtDTR1 As System.Windows.Forms.TextBox
    Friend WithEvents lblDTR1 As System.Windows.Forms.Label
    Friend WithEvents txtDTR2 As System.Windows.Forms.TextBox
    Friend WithEvents lblDTR2 As System.Windows.Forms.Label
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
End Class
