Partial Class frmArcLevel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtArcLevel As System.Windows.Forms.TextBox
    Friend WithEvents sldArc As System.Windows.Forms.TrackBar
    Friend WithEvents lblControlArc As System.Windows.Forms.Label
    Friend WithEvents txtArcPercent As System.Windows.Forms.TextBox
    Friend WithEvents lblOff As System.Windows.Forms.Label
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents lblFull As System.Windows.Forms.Label
    Friend WithEvents mnuPercent As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPercent1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkMask As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtArcLevel = New System.Windows.Forms.TextBox()
        Me.sldArc = New System.Windows.Forms.TrackBar()
        Me.lblControlArc = New System.Windows.Forms.Label()
        Me.txtArcPercent = New System.Windows.Forms.TextBox()
        Me.mnuPercent = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPercent1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblOff = New System.Windows.Forms.Label()
        Me.lblFull = New System.Windows.Forms.Label()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.chkMask = New System.Windows.Forms.CheckBox()
        CType(Me.sldArc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuPercent.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtArcLevel
        '
        Me.txtArcLevel.BackColor = System.Drawing.SystemColors.Window
        Me.txtArcLevel.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtArcLevel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtArcLevel.Location = New System.Drawing.Point(272, 40)
        Me.txtArcLevel.MaxLength = 3
        Me.txtArcLevel.Name = "txtArcLevel"
        Me.txtArcLevel.ReadOnly = True
        Me.txtArcLevel.ShortcutsEnabled = False
        Me.txtArcLevel.Size = New System.Drawing.Size(40, 20)
        Me.txtArcLevel.TabIndex = 4
        Me.txtArcLevel.TabStop = False
        Me.txtArcLevel.Tag = ""
        Me.txtArcLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'sldArc
        '
        Me.sldArc.LargeChange = 10
        Me.sldArc.Location = New System.Drawing.Point(8, 28)
        Me.sldArc.Maximum = 254
        Me.sldArc.Name = "sldArc"
        Me.sldArc.Size = New System.Drawing.Size(200, 45)
        Me.sldArc.TabIndex = 2
        Me.sldArc.TickFrequency = 32
        Me.sldArc.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'lblControlArc
        '
        Me.lblControlArc.AutoSize = True
        Me.lblControlArc.Location = New System.Drawing.Point(8, 8)
        Me.lblControlArc.Name = "lblControlArc"
        Me.lblControlArc.Size = New System.Drawing.Size(88, 13)
        Me.lblControlArc.TabIndex = 0
        Me.lblControlArc.Text = "Arc Power Level:"
        '
        'txtArcPercent
        '
        Me.txtArcPercent.BackColor = System.Drawing.SystemColors.Window
        Me.txtArcPercent.ContextMenuStrip = Me.mnuPercent
        Me.txtArcPercent.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtArcPercent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtArcPercent.Location = New System.Drawing.Point(208, 40)
        Me.txtArcPercent.MaxLength = 3
        Me.txtArcPercent.Name = "txtArcPercent"
        Me.txtArcPercent.ReadOnly = True
        Me.txtArcPercent.Size = New System.Drawing.Size(56, 20)
        Me.txtArcPercent.TabIndex = 5
        Me.txtArcPercent.TabStop = False
        Me.txtArcPercent.Tag = ""
        Me.txtArcPercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'mnuPercent
        '
        Me.mnuPercent.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPercent1, Me.mnuPercent2, Me.mnuPercent3, Me.mnuPercent4, Me.mnuPercent5, Me.mnuPercent6, Me.mnuPercent7, Me.mnuPercent8, Me.mnuPercent9, Me.mnuPercent10})
        Me.mnuPercent.Name = "mnuPercent"
        Me.mnuPercent.Size = New System.Drawing.Size(115, 224)
        '
        'mnuPercent1
        '
        Me.mnuPercent1.Name = "mnuPercent1"
        Me.mnuPercent1.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent1.Tag = "254"
        Me.mnuPercent1.Text = "100%"
        '
        'mnuPercent2
        '
        Me.mnuPercent2.Name = "mnuPercent2"
        Me.mnuPercent2.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent2.Tag = "244"
        Me.mnuPercent2.Text = "75%"
        '
        'mnuPercent3
        '
        Me.mnuPercent3.Name = "mnuPercent3"
        Me.mnuPercent3.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent3.Tag = "229"
        Me.mnuPercent3.Text = "50%"
        '
        'mnuPercent4
        '
        Me.mnuPercent4.Name = "mnuPercent4"
        Me.mnuPercent4.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent4.Tag = "210"
        Me.mnuPercent4.Text = "30%"
        '
        'mnuPercent5
        '
        Me.mnuPercent5.Name = "mnuPercent5"
        Me.mnuPercent5.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent5.Tag = "195"
        Me.mnuPercent5.Text = "20%"
        '
        'mnuPercent6
        '
        Me.mnuPercent6.Name = "mnuPercent6"
        Me.mnuPercent6.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent6.Tag = "170"
        Me.mnuPercent6.Text = "10%"
        '
        'mnuPercent7
        '
        Me.mnuPercent7.Name = "mnuPercent7"
        Me.mnuPercent7.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent7.Tag = "145"
        Me.mnuPercent7.Text = "5%"
        '
        'mnuPercent8
        '
        Me.mnuPercent8.Name = "mnuPercent8"
        Me.mnuPercent8.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent8.Tag = "111"
        Me.mnuPercent8.Text = "2%"
        '
        'mnuPercent9
        '
        Me.mnuPercent9.Name = "mnuPercent9"
        Me.mnuPercent9.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent9.Tag = "85"
        Me.mnuPercent9.Text = "1%"
        '
        'mnuPercent10
        '
        Me.mnuPercent10.Name = "mnuPercent10"
        Me.mnuPercent10.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent10.Tag = "1"
        Me.mnuPercent10.Text = "0.1%"
        '
        'lblOff
        '
        Me.lblOff.AutoSize = True
        Me.lblOff.Location = New System.Drawing.Point(8, 72)
        Me.lblOff.Name = "lblOff"
        Me.lblOff.Size = New System.Drawing.Size(27, 13)
        Me.lblOff.TabIndex = 1
        Me.lblOff.Text = "OFF"
        '
        'lblFull
        '
        Me.lblFull.AutoSize = True
        Me.lblFull.Location = New System.Drawing.Point(176, 72)
        Me.lblFull.Name = "lblFull"
        Me.lblFull.Size = New System.Drawing.Size(33, 13)
        Me.lblFull.TabIndex = 3
        Me.lblFull.Text = "FULL"
        '
        'butOK
        '
        Me.butOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butOK.Location = New System.Drawing.Point(144, 100)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(80, 24)
        Me.butOK.TabIndex = 7
        Me.butOK.Text = "OK"
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(232, 100)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(80, 24)
        Me.butCancel.TabIndex = 8
        Me.butCancel.Text = "Cancel"
        '
        'chkMask
        '
        Me.chkMask.Location = New System.Drawing.Point(11, 100)
        Me.chkMask.Name = "chkMask"
        Me.chkMask.Size = New System.Drawing.Size(122, 16)
        Me.chkMask.TabIndex = 6
        Me.chkMask.Text = "Mask"
        Me.chkMask.Visible = False
        '
        'frmArcLevel
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(322, 136)
        Me.Controls.Add(Me.chkMask)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.lblFull)
        Me.Controls.Add(Me.lblOff)
        Me.Controls.Add(Me.txtArcPercent)
        Me.Controls.Add(Me.txtArcLevel)
        Me.Controls.Add(Me.sldArc)
        Me.Controls.Add(Me.lblControlArc)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmArcLevel"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Level"
        CType(Me.sldArc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuPercent.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
