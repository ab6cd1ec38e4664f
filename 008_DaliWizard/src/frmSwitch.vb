''' <summary>
''' Picks starting entries in four drop-down lists on load, then keeps the type list's position
''' matching the profile list's whenever the profile changes.
''' </summary>
Public Class frmSwitch


    Private Sub frmSwitch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        cboProfile.SelectedIndex = 0
        cboTarget.SelectedIndex = 0
        cboType.SelectedIndex = 0
        cboLED.SelectedIndex = 2
    End Sub

    Private Sub cboProfile_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboProfile.SelectedIndexChanged
        ' Copies the position, not the text, so this pairing holds only while both lists keep
        ' their entries in matching order.
        cboType.SelectedIndex = cboProfile.SelectedIndex
    End Sub
End Class
