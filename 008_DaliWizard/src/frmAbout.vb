''' <summary>
''' The program's name, version and copyright.
''' </summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Dim Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo = My.Application.Info
        Dim lblAbout As New Label With {.Location = New Point(12, 12), .Size = New Size(296, 72)}
        lblAbout.Text = "DALI Configuration Wizard" & vbCrLf & "Version " & Info.Version.ToString & vbCrLf & Info.Copyright
        ' The OK DialogResult closes the dialog when the button is clicked. AcceptButton makes
        ' Enter press it too.
        Dim butOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(228, 92), .Size = New Size(80, 24)}
        Controls.AddRange(New Control() {lblAbout, butOK})
        AcceptButton = butOK
        ' A client area of 320 by 126 fits the label and button, which both end at x 308; the
        ' button ends at y 116.
        ClientSize = New Size(320, 126)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "About"
    End Sub
End Class
