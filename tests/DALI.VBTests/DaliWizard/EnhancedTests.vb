Imports System.Linq
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

''' <summary>
''' The enhanced devices page (page 6) from the program's start against the line controller
''' stand-in, whose enhanced devices are a switch, a sensor, a light-level sensor and a PIR at
''' addresses 0-3: connect, scan them on the Analyze page's enhanced tab, then each job.
''' </summary>
Public Class EnhancedTests
    Private Const DEVICES As String = "lvwConfigEnhanced"
    Private Const LISTED As String = "lvwDevicesEnhanced"

    ''' <param name="kinds">the stand-in's enhanced devices at addresses 0, 1 … (the fewer, the faster the scan)</param>
    ''' <param name="nextStart">the wizard starts with the settings saved before, not the defaults</param>
    Private Shared Function Enhanced(ByVal kinds As String, Optional ByVal nextStart As Boolean = False) As WizardHarness
        Return WizardHarness.Ready("--devices 4 --enhanced " & kinds,
                                   Sub(w)
                                       w.Connect()
                                       w.GoToPage(WizardHarness.PAGE_ANALYZE)
                                       w.Find(Of TabControl)("tabAnalyze").SelectedIndex = 1
                                       w.Scan()
                                       w.GoToPage(WizardHarness.PAGE_ENHANCED)
                                       Assert.Equal(kinds.Split(","c).Length, w.Items(DEVICES).Length)
                                       w.Dialogs.Clear()
                                   End Sub, nextStart)
    End Function

    Private Shared Sub Menu(ByVal w As WizardHarness, ByVal text As String)
        WizardHarness.MenuItem(w.Find(Of ListView)(DEVICES), text).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>How often the stand-in was sent this DALI frame (address byte and data, hex).</summary>
    Private Shared Function Sent(ByVal w As WizardHarness, ByVal frame As String) As Integer
        Return Regex.Matches(w.Output, "TCP \$0001300100" & frame).Count
    End Function

    ''' <summary>The profile the selected device reports (Get Profile).</summary>
    Private Shared Function Profile(ByVal w As WizardHarness) As String
        w.Click("cmdGetProfile")
        Return w.Find(Of TextBox)("txtCurrentProfile").Text
    End Function

    ''' <summary>True once the stand-in's enhanced device at this address shows itself.</summary>
    Private Shared Function Identifies(ByVal w As WizardHarness, ByVal address As Integer) As Boolean
        Return WizardHarness.WaitFor(Function() w.Output.Contains("enhanced device " & address & " identifies"))
    End Function

    ''' <summary>A double click on the list's device at this address; the editor it opens gets the answer.</summary>
    Private Shared Sub OpenEditor(ByVal w As WizardHarness, ByVal list As String, ByVal address As Byte, ByVal answer As Action(Of Form))
        w.ClickItem(list, address)
        w.Answer(answer)
        WizardHarness.Raise(w.Find(Of ListView)(list), "OnDoubleClick", EventArgs.Empty)
        Assert.True(w.AllAnswered())
    End Sub

    ''' <summary>The editor that a double click on the list's device at this address opens (cancelled).</summary>
    Private Shared Function Editor(ByVal w As WizardHarness, ByVal list As String, ByVal address As Byte) As String
        Dim opened As String = Nothing
        OpenEditor(w, list, address, Sub(f)
                                         opened = f.GetType().Name
                                         f.DialogResult = DialogResult.Cancel
                                     End Sub)
        Return opened
    End Function

    <Fact>
    Public Sub ProfilesAreSetAndReadBack()
        Using w As WizardHarness = Enhanced("switch,sensor")
            w.ClickItem(DEVICES, 0)
            w.Click("cmdSetProfile3")
            Assert.Equal("Current Profile 3", Profile(w))
            w.ClickItem(DEVICES, 1)
            Assert.Equal("Current Profile 1", Profile(w))
        End Using
    End Sub

    <Fact>
    Public Sub IdentifyMakesTheSelectedDeviceShowItself()
        Using w As WizardHarness = Enhanced("switch,sensor")
            w.ClickItem(DEVICES, 1)
            w.Click("cmdIdendifyEnhanced")
            Assert.True(Identifies(w, 1))
            Assert.DoesNotContain("enhanced device 0 identifies", w.Output)
        End Using
    End Sub

    <Fact>
    Public Sub SelectFindsTheDeviceWhoseButtonIsPressed()
        Using w As WizardHarness = Enhanced("switch,pressed-sensor")
            Dim list As ListView = w.Find(Of ListView)(DEVICES)
            w.Click("cmdSelectEnhanced")
            Assert.True(WizardHarness.WaitFor(Function() list.SelectedItems.Count = 1))
            Assert.Equal(1, CInt(list.SelectedItems(0).Tag))
            Assert.False(w.Member(Of Timer)("tmrPollSelect").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PropertiesOpenTheDevicesEditor()
        Using w As WizardHarness = Enhanced("switch,sensor,pe,pir")
            Assert.Equal({"dlgSwitch", "dlgSensor", "DlgPe", "dlgPIR"}, {Editor(w, DEVICES, 0), Editor(w, DEVICES, 1), Editor(w, DEVICES, 2), Editor(w, DEVICES, 3)})
        End Using
    End Sub

    ''' <summary>
    ''' Opens the device's editor from the list, runs the steps on it inside its modal loop, and
    ''' tells whether the wizard takes clicks again once the editor has ended.
    ''' </summary>
    Private Shared Function GoesOnAfter(ByVal w As WizardHarness, ByVal address As Byte, ByVal steps As Action(Of Form)) As Boolean
        OpenEditor(w, DEVICES, address, Sub(f) f.BeginInvoke(Sub() steps(f)))
        Return w.Main.Enabled
    End Function

    Private Shared Sub Press(ByVal parent As Control, ByVal button As String)
        CType(parent.Controls.Find(button, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Ends the Advanced dialog of the editor's first profile (its m_Pe or m_Pir) with the button,
    ''' then the editor; True when the editor took clicks again in between.
    ''' </summary>
    Private Shared Function EditorGoesOnAfterAdvanced(ByVal w As WizardHarness, ByVal editor As Form, ByVal profiles As String, ByVal button As String) As Boolean
        Dim first As Control = CType(CType(editor.GetType().BaseType.GetField(profiles, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(editor), Array).GetValue(0), Control)
        w.Answer(Sub(a) Press(a, button))
        Press(first, "cmdAdvanced")
        Dim goesOn As Boolean = editor.Enabled
        editor.Enabled = True       ' a disabled editor takes no Close: the test fails, not hangs
        editor.Close()
        Return goesOn
    End Function

    <Fact>
    Public Sub AfterAnEditorOrItsAdvancedDialogEndsTheWizardGoesOn()
        Using w As WizardHarness = Enhanced("switch,switch4,pe,sensor")
            For Each address As Byte In {0, 1}
                ' OK after a change ends the editor once the write is done; Cancel ends it at once.
                Assert.True(GoesOnAfter(w, address, Sub(f)
                                                        CType(f.Controls.Find("cbSwitchTarget1", True)(0), ComboBox).SelectedIndex = 1
                                                        Press(f, "cmdOK")
                                                    End Sub))
                Assert.True(GoesOnAfter(w, address, Sub(f) Press(f, "cmdClose")))
            Next
            For Each button As String In {"cmdOK", "cmdCancel"}
                Dim editorGoesOn As Boolean
                Assert.True(GoesOnAfter(w, 2, Sub(f) editorGoesOn = EditorGoesOnAfterAdvanced(w, f, "m_Pe", button)))
                Assert.True(editorGoesOn, button)
            Next
            Dim sensorGoesOn As Boolean
            Assert.True(GoesOnAfter(w, 3, Sub(f) sensorGoesOn = EditorGoesOnAfterAdvanced(w, f, "m_Pir", "cmdCancel")))
            Assert.True(sensorGoesOn)
            w.GoToPage(WizardHarness.PAGE_ANALYZE)
            Assert.Equal(WizardHarness.PAGE_ANALYZE, w.Wizard.PageIndex)
        End Using
    End Sub

    <Fact>
    Public Sub StatusShowsTheSensorsStatus()
        Using w As WizardHarness = Enhanced("switch,sensor")
            w.ClickItem(DEVICES, 1)
            w.Answer(DialogResult.OK)
            ' Its group box is hidden: the button's Click handler runs.
            WizardHarness.Raise(w.Find(Of Button)("cmdStatus"), "OnClick", EventArgs.Empty)
            Assert.True(w.AllAnswered())
            ' The status register (0xC2) is read from the sensor before the dialog shows it.
            Assert.Equal({"Status"}, w.Titles)
            Assert.Equal(1, Sent(w, "A3A3C2"))
        End Using
    End Sub

    <Fact>
    Public Sub FactoryResetReturnsTheDeviceToItsDefaults()
        Using w As WizardHarness = Enhanced("switch")
            w.ClickItem(DEVICES, 0)
            w.Click("cmdSetProfile4")
            w.Answer(DialogResult.Yes)
            Menu(w, "Factory Reset...")
            Assert.Equal("Factory Reset", w.Titles.Single())
            Assert.Equal("Current Profile 1", Profile(w))
        End Using
    End Sub

    <Fact>
    Public Sub SetInhibitInhibitsTheDevicesAndResetInhibitReleasesThem()
        Using w As WizardHarness = Enhanced("switch")
            ' Reset inhibit sends the release (0xA1) only while a device answers that it is inhibited.
            Dim released As Integer = Sent(w, "A3C5A1")
            Menu(w, "Reset Inhibit")
            Assert.Equal(released, Sent(w, "A3C5A1"))
            Menu(w, "Set inhibit")
            Menu(w, "Reset Inhibit")
            Assert.Equal(released + 1, Sent(w, "A3C5A1"))
            Menu(w, "Reset Inhibit")
            Assert.Equal(released + 1, Sent(w, "A3C5A1"))
        End Using
    End Sub

    <Fact>
    Public Sub AdvancedReadsTheDevicesDtrAndAdvancedValue()
        Using w As WizardHarness = Enhanced("switch")
            Dim dtr As String = Nothing, value As String = Nothing
            w.ClickItem(DEVICES, 0)
            w.Answer(Sub(f)
                         ' Reading the legacy mode leaves 53, the advanced variable's op code, in DTR.
                         CType(f.Controls.Find("cmdReadlegacy", True)(0), Button).PerformClick()
                         CType(f.Controls.Find("cmdRead", True)(0), Button).PerformClick()
                         CType(f.Controls.Find("cmdReadAdvancedValue", True)(0), Button).PerformClick()
                         dtr = f.Controls.Find("txtCurrentValue", True)(0).Text
                         value = f.Controls.Find("txtAdvanceValue", True)(0).Text
                         CType(f.Controls.Find("cmdClose", True)(0), Button).PerformClick()
                     End Sub)
            Menu(w, "Advanced...")
            Assert.True(w.AllAnswered())
            Assert.Equal("53", dtr)
            Assert.Equal("0", value)
        End Using
    End Sub

    ''' <summary>The DALI frames the stand-in got (config, address byte, data; hex), in order.</summary>
    Private Shared Function Frames(ByVal w As WizardHarness) As String
        Return String.Join(" ", Regex.Matches(w.Output, "TCP \$0001300100([0-9A-F]{6})").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    <Fact>
    Public Sub QuickConfigurationWritesTheSensorsSettings()
        WizardHarness.Settings("ShowQuickConfig") = "True"
        Try
            Using w As WizardHarness = Enhanced("switch,sensor", nextStart:=True)
                w.ClickItem(DEVICES, 1)
                Menu(w, "Last On")
                ' Last on and triggered by others (sensor op codes 0xB2, 0xB0) set to 0 in sensor 1.
                Assert.Contains("A3A300 A3C303 A3C5B2 83FFDE A3A300 A3C303 A3C5B0 83FFDE", Frames(w))
            End Using
        Finally
            WizardHarness.Settings("ShowQuickConfig") = "False"
        End Try
    End Sub

    <Fact>
    Public Sub TheDisplayStyleChosenIsTheOneTheNextStartShows()
        Using w As New WizardHarness()
            w.GoToPage(WizardHarness.PAGE_ENHANCED)
            Menu(w, "Device Type")
        End Using
        Using w As New WizardHarness(nextStart:=True)
            Dim list As ListView = w.Find(Of ListView)(DEVICES)
            Assert.True(WizardHarness.MenuItem(list, "Device Type").Checked)
            Assert.False(WizardHarness.MenuItem(list, "None").Checked)
            Menu(w, "None")
        End Using
    End Sub

    <Fact>
    Public Sub ClearFileEmptiesTheDeviceLists()
        Using w As WizardHarness = Enhanced("switch")
            Dim inhibits As Integer = Sent(w, "A3C5A0")
            Menu(w, "Clear File...")
            Assert.Empty(w.Items(DEVICES))
            Assert.Equal(inhibits, Sent(w, "A3C5A0"))
        End Using
    End Sub

    <Fact>
    Public Sub VerifyQueriesEveryListedDeviceAgain()
        Using w As WizardHarness = Enhanced("switch,sensor")
            w.GoToPage(WizardHarness.PAGE_ANALYZE)
            Dim queries As Integer = Sent(w, "A3C599")
            w.Answer(DialogResult.OK)
            ' The Verify button is hidden: its Click handler runs.
            WizardHarness.Raise(w.Find(Of Button)("butReplaceEnhanced"), "OnClick", EventArgs.Empty)
            Assert.Equal({"Verify"}, w.Titles)
            ' Each device's type (op code 0x99) is read again, and both pass.
            Assert.Equal(queries + 2, Sent(w, "A3C599"))
            Assert.All(w.Find(Of ListView)(LISTED).Items.Cast(Of ListViewItem)(), Sub(i) Assert.Equal(Drawing.Color.Black, i.ForeColor))
        End Using
    End Sub

    <Fact>
    Public Sub TheAnalyzePagesListOpensAndIdentifiesItsOwnSelection()
        Using w As WizardHarness = Enhanced("switch,pir")
            w.ClickItem(DEVICES, 0)
            w.GoToPage(WizardHarness.PAGE_ANALYZE)
            Dim list As ListView = w.Find(Of ListView)(LISTED)
            WizardHarness.MenuItem(list, "Enabled").PerformClick()     ' enhanced identify
            Assert.Equal("dlgPIR", Editor(w, LISTED, 1))

            list.Items.Cast(Of ListViewItem)().First(Function(i) CInt(i.Tag) = 0).Focused = True
            WizardHarness.Raise(list, "OnKeyUp", New KeyEventArgs(Keys.Up))
            Assert.True(Identifies(w, 0))
        End Using
    End Sub

    <Fact>
    Public Sub DoNotShowTheWelcomePageIsKeptWhenThePageIsLeft()
        Try
            Using w As New WizardHarness()
                WizardHarness.Raise(w.Find(Of Control)("wizWelcome").Controls.OfType(Of CheckBox)().Single(), "OnClick", EventArgs.Empty)
                w.GoToPage(1)
                Assert.Equal(False, WizardHarness.Settings("ShowWelcome"))
            End Using
            ' The next start opens on the Communications page.
            Using w As New WizardHarness(nextStart:=True)
                Assert.Equal(WizardHarness.PAGE_COMMUNICATIONS, w.Wizard.PageIndex)
            End Using
        Finally
            WizardHarness.Settings("ShowWelcome") = True
        End Try
    End Sub
End Class
