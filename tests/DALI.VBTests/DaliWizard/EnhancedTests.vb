Imports System.Collections.Generic
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

''' <summary>
''' The enhanced devices page (page 6) from the program's start against the line controller
''' stand-in, whose enhanced devices are a switch, a sensor, a light-level sensor and a PIR at
''' addresses 0-3: connect, scan them on the Analyze page's enhanced tab, then each job.
''' </summary>
Public Class EnhancedTests
    Private Const PAGE_ANALYZE As Integer = 3
    Private Const PAGE_ENHANCED As Integer = 6

    ''' <param name="kinds">the stand-in's enhanced devices at addresses 0, 1 … (the fewer, the faster the scan)</param>
    Friend Shared Function Enhanced(ByVal kinds As String) As WizardRun
        Return WizardRun.Ready(kinds, Sub(run)
                                          run.Connect()
                                          run.GoToPage(PAGE_ANALYZE)
                                          run.Find(Of TabControl)("tabAnalyze").SelectedIndex = 1
                                          run.Scan(run.Find(Of Button)("butScan"))
                                          run.GoToPage(PAGE_ENHANCED)
                                          Assert.Equal(kinds.Split(","c).Length, Devices(run).Items.Count)
                                      End Sub)
    End Function

    Private Shared Function Devices(ByVal run As WizardRun) As ListView
        Return run.Find(Of ListView)("lvwConfigEnhanced")
    End Function

    Private Shared Sub Menu(ByVal run As WizardRun, ByVal text As String)
        WizardRun.MenuItem(Devices(run), text).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>How often the stand-in was sent this DALI frame (address byte and data, hex).</summary>
    Private Shared Function Sent(ByVal run As WizardRun, ByVal frame As String) As Integer
        Return Regex.Matches(run.Output, "TCP \$0001300100" & frame).Count
    End Function

    <Fact>
    Public Sub ProfilesAreSetAndReadBack()
        Using run As WizardRun = Enhanced("switch,sensor")
            Dim current As TextBox = run.Find(Of TextBox)("txtCurrentProfile")
            WizardRun.ClickItem(Devices(run), 0)
            WizardRun.Click(run.Find(Of Button)("cmdSetProfile3"))
            WizardRun.Click(run.Find(Of Button)("cmdGetProfile"))
            Assert.Equal("Current Profile 3", current.Text)
            WizardRun.ClickItem(Devices(run), 1)
            WizardRun.Click(run.Find(Of Button)("cmdGetProfile"))
            Assert.Equal("Current Profile 1", current.Text)
        End Using
    End Sub

    <Fact>
    Public Sub IdentifyMakesTheSelectedDeviceShowItself()
        Using run As WizardRun = Enhanced("switch,sensor")
            WizardRun.ClickItem(Devices(run), 1)
            WizardRun.Click(run.Find(Of Button)("cmdIdendifyEnhanced"))
            Assert.True(WizardRun.WaitFor(Function() run.Output.Contains("enhanced device 1 identifies")))
            Assert.DoesNotContain("enhanced device 0 identifies", run.Output)
        End Using
    End Sub

    <Fact>
    Public Sub SelectFindsTheDeviceWhoseButtonIsPressed()
        Using run As WizardRun = Enhanced("switch,pressed-sensor")
            WizardRun.Click(run.Find(Of Button)("cmdSelectEnhanced"))
            Assert.True(WizardRun.WaitFor(Function() Devices(run).SelectedItems.Count = 1))
            Assert.Equal(1, CInt(Devices(run).SelectedItems(0).Tag))
            Assert.False(run.Timer("tmrPollSelect").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PropertiesOpenTheDevicesEditor()
        Using run As WizardRun = Enhanced("switch,sensor,pe,pir")
            Dim editors As New List(Of String)
            For address As Byte = 0 To 3
                WizardRun.ClickItem(Devices(run), address)
                run.Answer(Sub(f)
                               editors.Add(f.GetType().Name)
                               f.DialogResult = DialogResult.Cancel
                           End Sub)
                WizardRun.Raise(Devices(run), "OnDoubleClick", EventArgs.Empty)
            Next
            Assert.True(run.AllAnswered())
            Assert.Equal({"dlgSwitch", "dlgSensor", "DlgPe", "dlgPIR"}, editors)
        End Using
    End Sub

    <Fact>
    Public Sub StatusShowsTheSensorsStatus()
        Using run As WizardRun = Enhanced("switch,sensor")
            WizardRun.ClickItem(Devices(run), 1)
            run.Answer(DialogResult.OK)
            ' Its group box is hidden: the button's Click handler runs.
            WizardRun.Raise(run.Find(Of Button)("cmdStatus"), "OnClick", EventArgs.Empty)
            Assert.True(run.AllAnswered())
            ' The status register (0xC2) is read from the sensor before the dialog shows it.
            Assert.Equal({"Status"}, run.Answered)
            Assert.Equal(1, Sent(run, "A3A3C2"))
        End Using
    End Sub

    <Fact>
    Public Sub FactoryResetReturnsTheDeviceToItsDefaults()
        Using run As WizardRun = Enhanced("switch")
            Dim current As TextBox = run.Find(Of TextBox)("txtCurrentProfile")
            WizardRun.ClickItem(Devices(run), 0)
            WizardRun.Click(run.Find(Of Button)("cmdSetProfile4"))
            run.Answer(DialogResult.Yes)
            Menu(run, "Factory Reset...")
            Assert.Equal("Factory Reset", run.Answered.Single())
            WizardRun.Click(run.Find(Of Button)("cmdGetProfile"))
            Assert.Equal("Current Profile 1", current.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SetInhibitInhibitsTheDevicesAndResetInhibitReleasesThem()
        Using run As WizardRun = Enhanced("switch")
            ' Reset inhibit sends the release (0xA1) only while a device answers that it is inhibited.
            Dim released As Integer = Sent(run, "A3C5A1")
            Menu(run, "Reset Inhibit")
            Assert.Equal(released, Sent(run, "A3C5A1"))
            Menu(run, "Set inhibit")
            Menu(run, "Reset Inhibit")
            Assert.Equal(released + 1, Sent(run, "A3C5A1"))
            Menu(run, "Reset Inhibit")
            Assert.Equal(released + 1, Sent(run, "A3C5A1"))
        End Using
    End Sub

    <Fact>
    Public Sub AdvancedReadsTheDevicesDtrAndAdvancedValue()
        Using run As WizardRun = Enhanced("switch")
            Dim dtr As String = Nothing, value As String = Nothing
            WizardRun.ClickItem(Devices(run), 0)
            run.Answer(Sub(f)
                           ' Reading the legacy mode leaves 53, the advanced variable's op code, in DTR.
                           CType(f.Controls.Find("cmdReadlegacy", True)(0), Button).PerformClick()
                           CType(f.Controls.Find("cmdRead", True)(0), Button).PerformClick()
                           CType(f.Controls.Find("cmdReadAdvancedValue", True)(0), Button).PerformClick()
                           dtr = f.Controls.Find("txtCurrentValue", True)(0).Text
                           value = f.Controls.Find("txtAdvanceValue", True)(0).Text
                           CType(f.Controls.Find("cmdClose", True)(0), Button).PerformClick()
                       End Sub)
            Menu(run, "Advanced...")
            Assert.True(run.AllAnswered())
            Assert.Equal("53", dtr)
            Assert.Equal("0", value)
        End Using
    End Sub
    ''' <summary>The DALI frames the stand-in got (config, address byte, data; hex), in order.</summary>
    Private Shared Function Frames(ByVal run As WizardRun) As String
        Return String.Join(" ", Regex.Matches(run.Output, "TCP \$0001300100([0-9A-F]{6})").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    <Fact>
    Public Sub QuickConfigurationWritesTheSensorsSettings()
        WizardRun.Settings("ShowQuickConfig") = "True"
        Try
            Using run As WizardRun = Enhanced("switch,sensor")
                WizardRun.ClickItem(Devices(run), 1)
                Menu(run, "Last On")
                ' Last on and triggered by others (sensor op codes 0xB2, 0xB0) set to 0 in sensor 1.
                Assert.Contains("A3A300 A3C303 A3C5B2 83FFDE A3A300 A3C303 A3C5B0 83FFDE", Frames(run))
            End Using
        Finally
            WizardRun.Settings("ShowQuickConfig") = "False"
        End Try
    End Sub

    <Fact>
    Public Sub TheDisplayStyleChosenIsTheOneTheNextStartShows()
        Using run As New WizardRun()
            run.GoToPage(PAGE_ENHANCED)
            Menu(run, "Device Type")
        End Using
        Using run As New WizardRun()
            Assert.True(WizardRun.MenuItem(Devices(run), "Device Type").Checked)
            Assert.False(WizardRun.MenuItem(Devices(run), "None").Checked)
            Menu(run, "None")
        End Using
    End Sub

    <Fact>
    Public Sub ClearFileEmptiesTheDeviceLists()
        Using run As WizardRun = Enhanced("switch")
            Dim inhibits As Integer = Sent(run, "A3C5A0")
            Menu(run, "Clear File...")
            Assert.Empty(Devices(run).Items)
            Assert.Equal(inhibits, Sent(run, "A3C5A0"))
        End Using
    End Sub

    <Fact>
    Public Sub VerifyQueriesEveryListedDeviceAgain()
        Using run As WizardRun = Enhanced("switch,sensor")
            run.GoToPage(PAGE_ANALYZE)
            Dim listed As ListView = run.Find(Of ListView)("lvwDevicesEnhanced")
            Dim queries As Integer = Sent(run, "A3C599")
            run.Answer(DialogResult.OK)
            ' The Verify button is hidden: its Click handler runs.
            WizardRun.Raise(run.Find(Of Button)("butReplaceEnhanced"), "OnClick", EventArgs.Empty)
            Assert.Equal({"Verify"}, run.Answered)
            ' Each device's type (op code 0x99) is read again, and both pass.
            Assert.Equal(queries + 2, Sent(run, "A3C599"))
            Assert.All(listed.Items.Cast(Of ListViewItem)(), Sub(i) Assert.Equal(Drawing.Color.Black, i.ForeColor))
        End Using
    End Sub

    <Fact>
    Public Sub TheAnalyzePagesListOpensAndIdentifiesItsOwnSelection()
        Using run As WizardRun = Enhanced("switch,pir")
            Dim editors As New List(Of String)
            WizardRun.ClickItem(Devices(run), 0)
            run.GoToPage(PAGE_ANALYZE)
            Dim listed As ListView = run.Find(Of ListView)("lvwDevicesEnhanced")
            WizardRun.MenuItem(listed, "Enabled").PerformClick()     ' enhanced identify
            WizardRun.ClickItem(listed, 1)
            run.Answer(Sub(f)
                           editors.Add(f.GetType().Name)
                           f.DialogResult = DialogResult.Cancel
                       End Sub)
            WizardRun.Raise(listed, "OnDoubleClick", EventArgs.Empty)
            Assert.True(run.AllAnswered())
            Assert.Equal({"dlgPIR"}, editors)

            listed.Items.Cast(Of ListViewItem)().First(Function(i) CInt(i.Tag) = 0).Focused = True
            WizardRun.Raise(listed, "OnKeyUp", New KeyEventArgs(Keys.Up))
            Assert.True(WizardRun.WaitFor(Function() run.Output.Contains("enhanced device 0 identifies")))
        End Using
    End Sub
    <Fact>
    Public Sub DoNotShowTheWelcomePageIsKeptWhenThePageIsLeft()
        Try
            Using run As New WizardRun()
                WizardRun.Raise(run.Find(Of Control)("wizWelcome").Controls.OfType(Of CheckBox)().Single(), "OnClick", EventArgs.Empty)
                run.GoToPage(1)
                Assert.Equal(False, WizardRun.Settings("ShowWelcome"))
            End Using
            ' The next start opens on the Communications page.
            Using run As New WizardRun()
                Assert.Equal(2, run.Wizard.PageIndex)
            End Using
        Finally
            WizardRun.Settings("ShowWelcome") = True
        End Try
    End Sub
End Class
