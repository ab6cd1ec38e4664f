''' <summary>
''' Lets the user choose an arc level byte, either with a slider (0–254 in practice) or with a mask
''' checkbox that stands for 255. The ArcLevel property is the public way in and out: reading it
''' gives 255 when the mask is checked and the slider value otherwise, and writing it updates the
''' checkbox, slider and both text boxes together. The slider, the mask checkbox and the percent
''' context menu each refresh the percent and level text boxes. The mask checkbox only appears after
''' UseMask supplies its caption.
''' </summary>
Public Class frmArcLevel

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Private Sub chkMask_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMask.CheckedChanged

        ' A checked mask means level 255, so the slider is locked while it is checked.
        sldArc.Enabled = (chkMask.Checked = False)
        If (chkMask.Checked = True) Then
            ' The percent box shows the first space-separated word of the mask caption, e.g. "100
            ' % mask" gives "100".
            Dim strs() As String = chkMask.Text.Split(" "c)
            txtArcPercent.Text = strs(0)
            txtArcLevel.Text = "255"
        Else
            txtArcPercent.Text = ArcLevelPercent(CByte(sldArc.Value), "0.000", "-")
            txtArcLevel.Text = sldArc.Value.ToString()
        End If

    End Sub
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Private Sub mnuPercentLevel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPercent1.Click, mnuPercent2.Click, mnuPercent3.Click, mnuPercent4.Click, mnuPercent5.Click, mnuPercent6.Click, mnuPercent7.Click, mnuPercent8.Click, mnuPercent9.Click, mnuPercent10.Click
        ' Each menu item's Tag holds its level. Going through ArcLevel keeps the slider, checkbox
        ' and text boxes in step.
        Dim ThisArc As Byte = CByte(DirectCast(sender, ToolStripMenuItem).Tag)
        ArcLevel = ThisArc
        sldArc.Focus()
    End Sub
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Private Sub sldArc_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sldArc.Scroll
        txtArcPercent.Text = ArcLevelPercent(CByte(sldArc.Value), "0.000", "-")
        txtArcLevel.Text = sldArc.Value.ToString()
    End Sub

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Private Sub txtArcPercent_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtArcPercent.MouseClick
        Dim NewLoc As Point
        NewLoc.X = 10
        NewLoc.Y = 10
        mnuPercent.Show(txtArcPercent, NewLoc)
    End Sub

    Public Property ArcLevel() As Byte
        Get
            If chkMask.Checked Then
                Return 255
            Else
                Return CByte(sldArc.Value)
            End If
        End Get
        Set(ByVal Value As Byte)
            ' Checking the mask raises CheckedChanged, which fills the text boxes.
            If (Value = &HFF) Then
                chkMask.Checked = True
                sldArc.Enabled = False
            Else
                chkMask.Checked = False
                sldArc.Value = Value
                ' Setting Value in code does not raise Scroll, so the text is refreshed here.
                txtArcPercent.Text = ArcLevelPercent(CByte(sldArc.Value), "0.000", "-")
                txtArcLevel.Text = sldArc.Value.ToString()
            End If
        End Set
    End Property

    Public Sub UseMask(ByVal MaskText As String)
        ' This caption also supplies the percent text shown while the mask is checked.
        chkMask.Text = MaskText
        chkMask.Visible = True
    End Sub

End Class
