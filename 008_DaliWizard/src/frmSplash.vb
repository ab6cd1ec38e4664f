''' <summary>
''' The start-up screen: the program's name, shown over the wizard until a click or
''' SPLASH_TIME ms have passed.
''' </summary>
Public Class frmSplash
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The timer is only started in OnShown, so the 3000 ms count from when the form is first
    ''' displayed rather than from construction.
    ''' </summary>
    Private Const SPLASH_TIME As Integer = 3000
    Private WithEvents tmrClose As New Timer With {.Interval = SPLASH_TIME}
    Private WithEvents lblTitle As New Label

    Public Sub New()
        lblTitle.Dock = DockStyle.Fill
        lblTitle.TextAlign = ContentAlignment.MiddleCenter
        lblTitle.Font = New Font(FontFamily.GenericSansSerif, 14.0!, FontStyle.Bold)
        lblTitle.Text = "DALI Configuration Wizard"
        Controls.Add(lblTitle)
        BackColor = Color.LightSteelBlue
        ClientSize = New Size(400, 160)
        FormBorderStyle = FormBorderStyle.FixedSingle
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        tmrClose.Start()
    End Sub

    ''' <summary>
    ''' One handler serves both the timer tick and a click on the title. Stopping the timer before
    ''' Close keeps it from ticking on after the form is gone.
    ''' </summary>
    Private Sub CloseSplash(ByVal sender As Object, ByVal e As EventArgs) Handles tmrClose.Tick, lblTitle.Click
        tmrClose.Stop()
        Close()
    End Sub
End Class
