Imports System.Windows.Forms

''' <summary>
''' The Communications page from the program's start against the line controller stand-in:
''' discovery, connecting by a typed address, the wiring test, and the serial interface, which the
''' missing dongle keeps refused.
''' </summary>
Public Class CommunicationsTests

    <Fact>
    Public Sub NetworkDiscoveryListsTheControllerAndItsLoops()
        Using w As New WizardHarness()
            w.GoToPage(WizardHarness.PAGE_COMMUNICATIONS)
            Dim address As ComboBox = w.Find(Of ComboBox)("cboComPort")
            w.Find(Of ComboBox)("cboInterface").SelectedIndex = 0
            Assert.True(WizardHarness.WaitFor(Function() address.Items.Count > 0), "no controller found")
            Assert.Equal("001: 127.0.0.2", address.Items(0).ToString())

            ' Choosing it asks that controller for its loops.
            address.SelectedIndex = 0
            Dim loops As ComboBox = w.Find(Of ComboBox)("cboLoop")
            Assert.True(WizardHarness.WaitFor(Function() loops.Items.Count = 2), "no loops")
            Assert.Equal("DALI A (Line A)", loops.Items(0).ToString())
            Assert.Equal("DALI B (Line B)", loops.Items(1).ToString())
            Assert.True(w.Find(Of Button)("butConnect").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TypedAddressConnectsShowsTheInterfaceAndDisconnects()
        Using w As New WizardHarness()
            w.GoToPage(WizardHarness.PAGE_COMMUNICATIONS)
            w.Find(Of ComboBox)("cboInterface").SelectedIndex = 0
            Dim connect As Button = w.Find(Of Button)("butConnect")
            Assert.False(connect.Enabled)
            w.Connect()

            ' The controller's interface answers the status query on loop A.
            Assert.Contains("$000130010083019012000* -> 51-24-00", w.Output)
            Assert.Equal("Connected (DALI-SCI)", w.Find(Of Control)("lblLicensed").Text)
            Assert.False(connect.Enabled)

            w.Click("butDisconnect")
            Assert.Equal("Disconnected", w.Find(Of Control)("lblLicensed").Text)
            Assert.True(connect.Enabled)
            Assert.True(w.Find(Of Control)("cboInterface").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub WiringTestCyclesTheLineBetweenMinimumAndMaximum()
        Using w As New WizardHarness()
            w.Connect()
            Dim start As Button = w.Find(Of Button)("butCycleStart")
            Assert.False(start.Enabled)
            ' Only after the user says the line shows no error.
            w.Find(Of RadioButton)("optBusErrNo").Checked = True
            Assert.True(start.Enabled)
            w.Find(Of NumericUpDown)("nudCycleRate").Value = 1

            Dim mark As Integer = w.Output.Length
            w.Click("butCycleStart")
            ' Broadcast RECALL MIN LEVEL (6) at once, then RECALL MAX LEVEL (5) a second later.
            Assert.True(WizardHarness.WaitFor(Function() w.Since(mark).Contains("A3FF0559"), 5000), w.Since(mark))
            Assert.StartsWith("TCP $0001300100A3FF065A", w.Since(mark))
            Assert.Equal("MAX", w.Find(Of Control)("lblCycleLevel").Text)

            ' Stop leaves the line at maximum.
            mark = w.Output.Length
            w.Click("butCycleStop")
            Assert.Contains("A3FF0559", w.Since(mark))
            Assert.True(start.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SerialPortProbeRunsAndConnectIsRefusedWithoutADongle()
        Using w As New WizardHarness()
            w.GoToPage(WizardHarness.PAGE_COMMUNICATIONS)
            ' No COM port here: the probe finds none and asks whether to test again.
            w.Answer(DialogResult.No)
            w.Find(Of ComboBox)("cboInterface").SelectedIndex = 1
            Assert.True(w.AllAnswered())
            Assert.Contains("No ports are available.", w.Dialogs(0))

            ' Connect checks the licence first: the dongle stand-in has none.
            w.Answer(DialogResult.OK)
            WizardHarness.Raise(w.Find(Of Button)("butConnect"), "OnClick", EventArgs.Empty)
            Assert.Contains("No dongle found.", w.Dialogs(1))
            Assert.Equal("Disconnected", w.Find(Of Control)("lblLicensed").Text)
            Assert.False(w.Find(Of Button)("butDisconnect").Enabled)
        End Using
    End Sub
End Class
