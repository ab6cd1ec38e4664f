Imports System.Windows.Forms
Imports UtilityLibrary.Wizards

''' <summary>
''' The wizard as the program starts it: frmMain made and shown, then driven through the wizard's
''' own buttons. Cancel and Finish end the process (End), so they are run from the program only.
''' </summary>
Public Class DaliWizardTests
    Private Shared ReadOnly PageNames As String() = {"wizWelcome", "wizPrerequisites", "wizCommunications",
        "wizAnalyze", "wizAddressing", "wizConfigure", "wizAnalyzeEnhanced", "wizFinal"}

    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Sub Click(ByVal button As Button)
        button.PerformClick()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub WizardOpensOnWelcomeAndNextBackWalkThePages()
        Dim main As New DaliWizard.frmMain()
        Try
            main.Show()
            Application.DoEvents()
            Dim wizard As WizardForm = Find(Of WizardForm)(main, "DaliWizard")
            Dim butNext As Button = Find(Of Button)(wizard, "butNext")
            Dim butBack As Button = Find(Of Button)(wizard, "butBack")
            Dim butFinish As Button = Find(Of Button)(wizard, "butFinish")

            Assert.Equal(0, wizard.PageIndex)
            Assert.True(Find(Of Control)(main, "wizWelcome").Visible)
            Assert.False(butBack.Enabled)
            Assert.False(butFinish.Enabled)

            For page As Integer = 1 To PageNames.Length - 1
                Click(butNext)
                Assert.Equal(page, wizard.PageIndex)
                For other As Integer = 0 To PageNames.Length - 1
                    Assert.Equal(other = page, Find(Of Control)(main, PageNames(other)).Visible)
                Next
            Next
            ' The last page offers Finish instead of Next.
            Assert.False(butNext.Enabled)
            Assert.True(butFinish.Enabled)

            ' The pages' own code ran on the way: Communications loaded its interfaces, and
            ' Addressing and Configure, entered while not connected, locked their controls.
            Assert.Equal(2, Find(Of ComboBox)(main, "cboInterface").Items.Count)
            Assert.False(Find(Of Control)(main, "pnlAddress").Enabled)
            Assert.False(Find(Of Control)(main, "tpGroups").Enabled)

            For page As Integer = PageNames.Length - 2 To 0 Step -1
                Click(butBack)
                Assert.Equal(page, wizard.PageIndex)
                Assert.True(Find(Of Control)(main, PageNames(page)).Visible)
            Next
            Assert.False(butBack.Enabled)
        Finally
            ' Dispose, not Close: closing the window ends the program.
            main.Dispose()
        End Try
    End Sub
End Class
