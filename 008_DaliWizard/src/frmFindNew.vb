''' <summary>
''' Enhanced is stored inversely as the enabled state of grbIdentify, so setting it true disables
''' that group.
''' </summary>
Public Class frmFindNew

    Property Enhanced() As Boolean
        Get
            Return Not grbIdentify.Enabled
        End Get
        Set(ByVal Value As Boolean)
            grbIdentify.Enabled = Not Value
        End Set
    End Property

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        'no need to do anything
    End Sub
End Class
