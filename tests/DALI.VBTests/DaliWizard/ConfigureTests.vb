Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

''' <summary>
''' The Configure page (page 5) from the program's start against the line controller stand-in:
''' connect, Refresh scans addresses 0-3, then each tab's job on the line, read back from it.
''' </summary>
Public Class ConfigureTests
    Private Const DEVICES As String = "lvwConfig"

    ''' <param name="more">further options of the stand-in</param>
    Private Shared Function Configure(Optional ByVal more As String = "") As WizardHarness
        Return WizardHarness.Ready("--devices 4 --enhanced switch " & more,
                                   Sub(w)
                                       w.Connect()
                                       w.GoToPage(WizardHarness.PAGE_CONFIGURE)
                                       w.Scan(button:="butConfigRefresh")
                                       Assert.Equal(4, w.Items(DEVICES).Length)
                                       w.Dialogs.Clear()
                                   End Sub)
    End Function

    ''' <summary>Shows the tab as a click on it does; with an address, then selects that device.</summary>
    Private Shared Sub ShowTab(ByVal w As WizardHarness, ByVal tab As String, Optional ByVal address As Integer = -1)
        Dim tabs As TabControl = w.Find(Of TabControl)("tabConfig")
        tabs.SelectedTab = w.Find(Of TabPage)(tab)
        WizardHarness.Raise(tabs, "OnClick", EventArgs.Empty)
        If address >= 0 Then w.ClickItem(DEVICES, CByte(address))
    End Sub

    Private Shared Sub Toggle(ByVal box As CheckBox)
        WizardHarness.Raise(box, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>On the Groups tab, puts the device at this address in the group (0-15) or takes it out.</summary>
    Private Shared Function ToggleGroup(ByVal w As WizardHarness, ByVal address As Byte, ByVal group As Integer) As CheckBox
        ShowTab(w, "tpGroups", address)
        Dim box As CheckBox = w.Find(Of CheckBox)("chkGrp" & group)
        Toggle(box)
        Return box
    End Function

    ''' <summary>What the tab shows of each device, selected in turn.</summary>
    Private Shared Function Read(Of T)(ByVal w As WizardHarness, ByVal shown As Func(Of T), ByVal ParamArray addresses As Byte()) As T()
        Return addresses.Select(Function(a)
                                    w.ClickItem(DEVICES, a)
                                    Return shown()
                                End Function).ToArray()
    End Function

    ''' <summary>The arc level of each device, as the Control tab reads it.</summary>
    Private Shared Function Levels(ByVal w As WizardHarness, ByVal ParamArray addresses As Byte()) As Integer()
        Dim slider As TrackBar = w.Find(Of TrackBar)("sldArc")
        Return Read(w, Function() slider.Value, addresses)
    End Function

    ''' <summary>Selects another device, then this one: the tab shown reads it again from the line.</summary>
    Private Shared Sub Reread(ByVal w As WizardHarness, ByVal address As Byte)
        w.ClickItem(DEVICES, CByte((address + 1) Mod 4))
        w.ClickItem(DEVICES, address)
    End Sub

    ''' <summary>The Settings tab as the device at this address holds them, in plain numbers.</summary>
    Private Shared Function Settings(ByVal w As WizardHarness, ByVal address As Byte) As String
        Reread(w, address)
        Dim percent As CheckBox = w.Find(Of CheckBox)("chkPercent")
        If percent.Checked Then Toggle(percent)
        Return String.Join(" ", {"txtMaxLevel", "txtMinLevel", "txtFadeTime", "txtFadeRate"}.Select(Function(n) w.Find(Of TextBox)(n).Text))
    End Function

    ''' <summary>An item of the maximum level box's percent menu (mnuPercent1 100% … mnuPercent5 20%).</summary>
    Private Shared Sub Percent(ByVal w As WizardHarness, ByVal item As String)
        w.Find(Of TextBox)("txtMaxLevel").ContextMenuStrip.Items(item).PerformClick()
    End Sub

    <Fact>
    Public Sub GroupsTabPutsTheSelectedDeviceInAGroupOnTheLine()
        Using w As WizardHarness = Configure()
            Dim group3 As CheckBox = w.Find(Of CheckBox)("chkGrp2")
            ShowTab(w, "tpGroups", 1)
            Assert.Equal(1, w.Find(Of ComboBox)("cboAddrType").SelectedIndex)   ' selected devices
            Assert.False(group3.Checked)
            Toggle(group3)

            ' Read back from the line: device 0 is in no group, device 1 in group 3 (index 2).
            Assert.Equal({False, True}, Read(w, Function() group3.Checked, 0, 1))
            Toggle(group3)
            Reread(w, 1)
            Assert.False(group3.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub CommandsGoToAllDevicesTheSelectedOnesOrAGroup()
        Using w As WizardHarness = Configure()
            Dim target As ComboBox = w.Find(Of ComboBox)("cboAddrType")
            ToggleGroup(w, 2, 0)

            ' Selected: device 1 off.
            ShowTab(w, "tpControl", 1)
            w.Click("butOff")
            ' Group 1 (device 2): recall min.
            target.SelectedIndex = 2
            w.Click("butRecallMin")
            Assert.Equal({254, 0, 1}, Levels(w, 0, 1, 2))

            ' Broadcast: all off.
            w.Click("butBroadcast")
            Assert.Equal(0, target.SelectedIndex)
            w.Click("butOff")
            Assert.Equal({0, 0, 0, 0}, Levels(w, 0, 1, 2, 3))
        End Using
    End Sub

    <Fact>
    Public Sub ArcLevelSetsTheSelectedDevice()
        Using w As WizardHarness = Configure()
            Dim slider As TrackBar = w.Find(Of TrackBar)("sldArc")
            ShowTab(w, "tpControl", 1)
            Assert.Equal(254, slider.Value)
            slider.Value = 100
            WizardHarness.Raise(slider, "OnScroll", EventArgs.Empty)
            w.Click("butArc")
            Assert.Equal({254, 100}, Levels(w, 0, 1))
        End Using
    End Sub

    <Fact>
    Public Sub ScenesTabStoresASceneThroughTheLevelDialogAndRecallsIt()
        Using w As WizardHarness = Configure()
            Dim scene5 As CheckBox = w.Find(Of CheckBox)("chkScene4")
            ShowTab(w, "tpScenes", 1)
            Assert.False(scene5.Checked)
            w.Answer(WizardHarness.OK("sldArc", 120))
            Toggle(scene5)
            Assert.Equal("Scene 5", w.Titles.Single())
            Assert.Equal({False, True}, Read(w, Function() scene5.Checked, 0, 1))

            ShowTab(w, "tpControl")
            w.Click("butScene4")
            Assert.Equal({120}, Levels(w, 1))

            ShowTab(w, "tpScenes")
            Toggle(scene5)
            Reread(w, 1)
            Assert.False(scene5.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsTabStoresLevelsAndFadesThroughTheirDialogs()
        Using w As WizardHarness = Configure()
            ShowTab(w, "tpSettings")
            Assert.Equal("254 1 0 7", Settings(w, 1))
            w.Answer(WizardHarness.OK("sldArc", 200))
            WizardHarness.Raise(w.Find(Of TextBox)("txtMaxLevel"), "OnClick", EventArgs.Empty)
            For Each fade As String In {"txtFadeTime", "txtFadeRate"}
                w.Answer(WizardHarness.OK("lstItems", 3))
                WizardHarness.Raise(w.Find(Of TextBox)(fade), "OnClick", EventArgs.Empty)
            Next
            Assert.Equal({"Maximum Level", "Fade Time", "Fade Rate"}, w.Titles)
            ' Fade rate's list starts at rate 1.
            Assert.Equal("200 1 3 4", Settings(w, 1))
            Assert.Equal("254 1 0 7", Settings(w, 0))
        End Using
    End Sub

    <Fact>
    Public Sub ForceSetHoldsTheDeviceAtOneLevelAndForceClearOpensTheRangeAgain()
        Using w As WizardHarness = Configure()
            ShowTab(w, "tpSettings")
            Settings(w, 1)
            Assert.True(w.Job("butForceSet", DialogResult.Yes, WizardHarness.OK("sldArc", 150)))
            Assert.Equal({"Force Set", "Force Set"}, w.Titles)
            Assert.Equal("150 150 0 7", Settings(w, 1))
            Assert.Equal("254 1 0 7", Settings(w, 0))

            w.ClickItem(DEVICES, 1)
            Assert.True(w.Job("butForceClear", DialogResult.Yes))
            Assert.Equal("254 85 0 7", Settings(w, 1))
        End Using
    End Sub

    <Fact>
    Public Sub ResetReturnsTheSelectedDeviceToItsDefaults()
        Using w As WizardHarness = Configure()
            Dim group1 As CheckBox = ToggleGroup(w, 3, 0)
            ShowTab(w, "tpSettings")
            Assert.True(w.Job("butReset", DialogResult.Yes))
            ShowTab(w, "tpGroups")
            Assert.False(group1.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub BackupKeepsTheSettingsInTheControllerAndRestoreWritesThemBack()
        Using w As WizardHarness = Configure()
            Dim restore As Button = w.Find(Of Button)("butRestore")
            ShowTab(w, "tpSettings")
            Settings(w, 2)
            Assert.True(restore.Enabled)
            w.Answer(DialogResult.Yes)
            WizardHarness.HoldingCtrl(Sub() w.Click("butRestore"))
            Assert.Equal("Backup", w.Titles.Last())
            ' The percent menu stores its level in the device, and shows it.
            Percent(w, "mnuPercent5")     ' 20%
            Assert.Equal("195", w.Find(Of TextBox)("txtMaxLevel").Text)
            Assert.Equal("195 1 0 7", Settings(w, 2))
            Assert.True(w.Job("butRestore", DialogResult.Yes))
            Assert.Equal("Restore", w.Titles.Last())
            Assert.Equal("254 1 0 7", Settings(w, 2))
        End Using
    End Sub

    <Fact>
    Public Sub AdvancedSendsTheDataRegistersAndTheCommandToTheDevice()
        Using w As WizardHarness = Configure()
            ShowTab(w, "tpExtended", 2)
            Assert.True(w.Job("butAdvanced", WizardHarness.OK("txtDTR", 7, "txtDTR1", 5, "txtDTR2", 160)))
            ' DTR 7, DTR1 5, DTR2 0xA0, then command 221 to short address 2.
            Dim frames As String = w.Output
            Dim at As Integer = frames.IndexOf("A3A307")
            Assert.True(at > 0, frames)
            Assert.True(frames.IndexOf("A3C305", at) > at)
            Assert.True(frames.IndexOf("A3C5A0", at) > at)
            Assert.True(frames.IndexOf("8305DD", at) > at)
        End Using
    End Sub

    <Fact>
    Public Sub ExtendedTabQueriesTheDeviceTypesValuesAndSendsItsCommands()
        ' Emergency lighting (device type 1) has extended queries and commands.
        Using w As WizardHarness = Configure("--type 1")
            Dim rows As ListView = w.Find(Of ListView)("lvwExtended")
            ShowTab(w, "tpExtended", 1)
            Assert.Equal("GENERAL", w.Find(Of ComboBox)("cboExtendedQuery").Text)
            Assert.Equal(9, rows.Items.Count)                               ' selecting the device reads its first section
            Dim mark As Integer = w.Output.Length
            w.Click("butExtendedQuery")
            ' Queries 241, 243-249 and the extended version, each after ENABLE DEVICE TYPE 1.
            Assert.Equal(9, rows.Items.Count)
            Assert.Equal(9, Regex.Matches(w.Since(mark), "A3C101\S*\* -> [^\n]*\n[^\n]*(83|A3)03F").Count)
            Assert.Equal("Extended Version Number", rows.Items(8).Text)
            Assert.Equal("1", rows.Items(8).SubItems(1).Text)              ' the gear's own, sent with config 163
            Assert.Equal("Battery Charge", rows.Items(0).Text)
            Assert.Equal("Empty (0)", rows.Items(0).SubItems(1).Text)

            w.Find(Of ComboBox)("cboExtendedCmd").SelectedIndex = 1
            w.Click("butExtendedCmd")
            ' ENABLE DEVICE TYPE 1, then command 224 to device 1, sent twice.
            Assert.Matches("A3C101\S*\* -> [^\n]*\n[^\n]*8303E0[0-9A-F]{2}1", w.Output)
        End Using
    End Sub

    <Fact>
    Public Sub ASettingReachesTheGroupsMembersOnlyAndNoDeviceWhenNoneIsSelected()
        Using w As WizardHarness = Configure()
            Dim target As ComboBox = w.Find(Of ComboBox)("cboAddrType")
            ToggleGroup(w, 3, 1)
            ShowTab(w, "tpSettings")
            Settings(w, 0)
            target.SelectedIndex = 3                                    ' group 2
            Percent(w, "mnuPercent2")                                   ' 75%
            Assert.Equal("254 1 0 7", Settings(w, 2))
            Assert.Equal("244 1 0 7", Settings(w, 3))

            ' Selected devices, none selected: the store is refused with a message.
            w.Find(Of ListView)(DEVICES).SelectedItems.Clear()
            target.SelectedIndex = 1
            Dim frames As Integer = Regex.Matches(w.Output, "TCP ").Count
            w.Answer(DialogResult.OK)
            Percent(w, "mnuPercent1")
            Assert.True(w.AllAnswered())
            Assert.Equal(frames, Regex.Matches(w.Output, "TCP ").Count)
        End Using
    End Sub
End Class
