Imports System.Windows.Forms

''' <summary>The Addressing page from the program's start against the line controller stand-in.</summary>
Public Class AddressingTests

    <Fact>
    Public Sub StepThroughTheDevicesFindOneBySerialNumberAndGiveItTheTargetAddress()
        Using w As New WizardHarness()
            w.Connect()
            Dim panel As Control = w.Find(Of Control)("pnlAddress")
            Dim swap As Control = w.Find(Of Control)("txtSwap")
            ' Before a scan there is nothing to address: the page stays locked.
            w.GoToPage(WizardHarness.PAGE_ADDRESSING)
            Assert.False(panel.Enabled)
            w.Scan()
            w.GoToPage(WizardHarness.PAGE_ADDRESSING)
            Assert.True(panel.Enabled)
            Assert.Equal("4", w.Find(Of Control)("txtTotal").Text)
            Assert.Equal("0", swap.Text)

            ' One step forward identifies device 1 (all to minimum, it to maximum).
            w.Member(Of MenuItem)("mnuIdentifyMaxMin").PerformClick()
            Dim mark As Integer = w.Output.Length
            w.Find(Of RadioButton)("optFwd").Checked = True
            Assert.Equal("1", swap.Text)
            Assert.Contains("A30305A5", w.Since(mark))

            w.Find(Of TextBox)("txtSerialNum").Text = "10003"
            w.Click("butFindSerialNum")
            Assert.Equal("2", swap.Text)

            ' Set Address gives the device found the target address 0; the one there moves to 2.
            w.Click("butSetAddress")
            Assert.Equal(10003UI, w.SerialAt(0))
            Assert.Equal(10001UI, w.SerialAt(2))
            Assert.Equal(1D, w.Find(Of NumericUpDown)("nudTarget").Value)

            ' Giving the last of the four devices its target address ends the ordering.
            w.Find(Of NumericUpDown)("nudTarget").Value = 3
            Assert.True(w.Job("butSetAddress", DialogResult.OK), w.Said)
            Assert.Contains("Ordering the DALI devices has been completed.", w.Said)
            Assert.Equal(3D, w.Find(Of NumericUpDown)("nudTarget").Value)
        End Using
    End Sub
End Class
