<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMemory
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
        Dim lvwGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Advanced Data", System.Windows.Forms.HorizontalAlignment.Left)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMemory))
        Me.lvwMemory = New System.Windows.Forms.ListView()
        Me.colDescription = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colValue = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'lvwMemory
        '
        Me.lvwMemory.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwMemory.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDescription, Me.colValue})
        Me.lvwMemory.FullRowSelect = True
        Me.lvwMemory.GridLines = True
        lvwGroup1.Header = "Advanced Data"
        lvwGroup1.Name = "lvwGroup1"
        Me.lvwMemory.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {lvwGroup1})
        Me.lvwMemory.Location = New System.Drawing.Point(12, 12)
        Me.lvwMemory.Name = "lvwMemory"
        Me.lvwMemory.Size = New System.Drawing.Size(326, 374)
        Me.lvwMemory.TabIndex = 0
        Me.lvwMemory.UseCompatibleStateImageBehavior = False
        Me.lvwMemory.View = System.Windows.Forms.View.Details
        '
        'colDescription
        '
        Me.colDescription.Text = "Description"
        Me.colDescription.Width = 160
        '
        'colValue
        '
        Me.colValue.Text = "Value"
        Me.colValue.Width = 160
        '
        'frmMemory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(350, 399)
        Me.Controls.Add(Me.lvwMemory)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMemory"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Properties"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvwMemory As System.Windows.Forms.ListView
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents colValue As System.Windows.Forms.ColumnHeader
End Class
