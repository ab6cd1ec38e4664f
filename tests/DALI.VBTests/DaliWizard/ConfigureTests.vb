Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

''' <summary>
''' The Configure page (page 5) from the program's start against the line controller stand-in:
''' connect, Refresh scans addresses 0-3, then each tab's job on the line, read back from it.
''' </summary>
Public Class ConfigureTests
    Private Const PAGE_CONFIGURE As Integer = 5

    ''' <param name="more">further options of the stand-in</param>
    Private Shared Function Configure(Optional ByVal more As String = "") As WizardRun
        Return WizardRun.Ready("switch", Sub(run)
                                             run.Connect()
                                             run.GoToPage(PAGE_CONFIGURE)
                                             run.Scan(run.Find(Of Button)("butConfigRefresh"))
                                             Assert.Equal(4, run.Find(Of ListView)("lvwConfig").Items.Count)
                                         End Sub, more)
    End Function

    Private Shared Sub ShowTab(ByVal run As WizardRun, ByVal tab As String)
        Dim tabs As TabControl = run.Find(Of TabControl)("tabConfig")
        tabs.SelectedTab = run.Find(Of TabPage)(tab)
        WizardRun.Raise(tabs, "OnClick", EventArgs.Empty)
    End Sub

    Private Shared Sub Toggle(ByVal box As CheckBox)
        WizardRun.Raise(box, "OnClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub GroupsTabPutsTheSelectedDeviceInAGroupOnTheLine()
        Using run As WizardRun = Configure()
            Dim list As ListView = run.Find(Of ListView)("lvwConfig")
            Dim group3 As CheckBox = run.Find(Of CheckBox)("chkGrp2")
            ShowTab(run, "tpGroups")
            WizardRun.ClickItem(list, 1)
            Assert.Equal(1, run.Find(Of ComboBox)("cboAddrType").SelectedIndex)   ' selected devices
            Assert.False(group3.Checked)
            Toggle(group3)

            ' Read back from the line: device 0 is in no group, device 1 in group 3 (index 2).
            WizardRun.ClickItem(list, 0)
            Assert.False(group3.Checked)
            WizardRun.ClickItem(list, 1)
            Assert.True(group3.Checked)
            Toggle(group3)
            Reread(list, 1)
            Assert.False(group3.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub CommandsGoToAllDevicesTheSelectedOnesOrAGroup()
        Using run As WizardRun = Configure()
            Dim list As ListView = run.Find(Of ListView)("lvwConfig")
            Dim target As ComboBox = run.Find(Of ComboBox)("cboAddrType")
            Dim level As TextBox = run.Find(Of TextBox)("txtArcLevel")
            ShowTab(run, "tpGroups")
            WizardRun.ClickItem(list, 2)
            Toggle(run.Find(Of CheckBox)("chkGrp0"))
            ShowTab(run, "tpControl")

            ' Selected: device 1 off.
            WizardRun.ClickItem(list, 1)
            WizardRun.Click(run.Find(Of Button)("butOff"))
            ' Group 1 (device 2): recall min.
            target.SelectedIndex = 2
            WizardRun.Click(run.Find(Of Button)("butRecallMin"))
            WizardRun.ClickItem(list, 0)
            Assert.Equal(254, CInt(level.Tag))
            WizardRun.ClickItem(list, 1)
            Assert.Equal(0, CInt(level.Tag))
            WizardRun.ClickItem(list, 2)
            Assert.Equal(1, CInt(level.Tag))

            ' Broadcast: all off.
            WizardRun.Click(run.Find(Of Button)("butBroadcast"))
            Assert.Equal(0, target.SelectedIndex)
            WizardRun.Click(run.Find(Of Button)("butOff"))
            For address As Byte = 0 To 3
                WizardRun.ClickItem(list, address)
                Assert.Equal(0, CInt(level.Tag))
            Next
        End Using
    End Sub
    ''' <summary>Answers frmArcLevel with this level.</summary>
    Private Shared Sub ArcLevel(ByVal dialog As Form, ByVal level As Integer)
        CType(dialog.Controls.Find("sldArc", True)(0), TrackBar).Value = level
        CType(dialog.Controls.Find("butOK", True)(0), Button).PerformClick()
    End Sub

    ''' <summary>Selects another device, then this one: the tab shown reads it again from the line.</summary>
    Private Shared Sub Reread(ByVal list As ListView, ByVal address As Byte)
        WizardRun.ClickItem(list, CByte((address + 1) Mod 4))
        WizardRun.ClickItem(list, address)
    End Sub

    ''' <summary>The Settings tab as the device at this address holds them, in plain numbers.</summary>
    Private Shared Function Settings(ByVal run As WizardRun, ByVal address As Byte) As String
        Reread(run.Find(Of ListView)("lvwConfig"), address)
        Dim percent As CheckBox = run.Find(Of CheckBox)("chkPercent")
        If percent.Checked Then Toggle(percent)
        Return String.Join(" ", {"txtMaxLevel", "txtMinLevel", "txtFadeTime", "txtFadeRate"}.Select(Function(n) run.Find(Of TextBox)(n).Text))
    End Function

    <Fact>
    Public Sub ArcLevelSetsTheSelectedDevice()
        Using run As WizardRun = Configure()
            Dim list As ListView = run.Find(Of ListView)("lvwConfig")
            Dim slider As TrackBar = run.Find(Of TrackBar)("sldArc")
            ShowTab(run, "tpControl")
            WizardRun.ClickItem(list, 1)
            Assert.Equal(254, slider.Value)
            slider.Value = 100
            WizardRun.Raise(slider, "OnScroll", EventArgs.Empty)
            WizardRun.Click(run.Find(Of Button)("butArc"))
            WizardRun.ClickItem(list, 0)
            Assert.Equal(254, slider.Value)
            WizardRun.ClickItem(list, 1)
            Assert.Equal(100, slider.Value)
        End Using
    End Sub

    <Fact>
    Public Sub ScenesTabStoresASceneThroughTheLevelDialogAndRecallsIt()
        Using run As WizardRun = Configure()
            Dim list As ListView = run.Find(Of ListView)("lvwConfig")
            Dim scene5 As CheckBox = run.Find(Of CheckBox)("chkScene4")
            ShowTab(run, "tpScenes")
            WizardRun.ClickItem(list, 1)
            Assert.False(scene5.Checked)
            run.Answer(Sub(f) ArcLevel(f, 120))
            Toggle(scene5)
            Assert.Equal("Scene 5", run.Answered.Single())
            WizardRun.ClickItem(list, 0)
            Assert.False(scene5.Checked)
            WizardRun.ClickItem(list, 1)
            Assert.True(scene5.Checked)

            ShowTab(run, "tpControl")
            WizardRun.Click(run.Find(Of Button)("butScene4"))
            WizardRun.ClickItem(list, 1)
            Assert.Equal(120, run.Find(Of TrackBar)("sldArc").Value)

            ShowTab(run, "tpScenes")
            Toggle(scene5)
            Reread(list, 1)
            Assert.False(scene5.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsTabStoresLevelsAndFadesThroughTheirDialogs()
        Using run As WizardRun = Configure()
            ShowTab(run, "tpSettings")
            Assert.Equal("254 1 0 7", Settings(run, 1))
            run.Answer(Sub(f) ArcLevel(f, 200))
            WizardRun.Raise(run.Find(Of TextBox)("txtMaxLevel"), "OnClick", EventArgs.Empty)
            For Each fade As String In {"txtFadeTime", "txtFadeRate"}
                run.Answer(Sub(f)
                               CType(f.Controls.Find("lstItems", True)(0), ListBox).SelectedIndex = 3
                               CType(f.Controls.Find("butOK", True)(0), Button).PerformClick()
                           End Sub)
                WizardRun.Raise(run.Find(Of TextBox)(fade), "OnClick", EventArgs.Empty)
            Next
            Assert.Equal({"Maximum Level", "Fade Time", "Fade Rate"}, run.Answered)
            ' Fade rate's list starts at rate 1.
            Assert.Equal("200 1 3 4", Settings(run, 1))
            Assert.Equal("254 1 0 7", Settings(run, 0))
        End Using
    End Sub

    <Fact>
    Public Sub PercentMenuOfTheMaximumLevelStoresItsLevel()
        Using run As WizardRun = Configure()
            ShowTab(run, "tpSettings")
            Settings(run, 2)
            Dim max As TextBox = run.Find(Of TextBox)("txtMaxLevel")
            max.ContextMenuStrip.Items("mnuPercent3").PerformClick()     ' 50%
            Assert.Equal("229", max.Text)
            Assert.Equal("229 1 0 7", Settings(run, 2))
        End Using
    End Sub

    <Fact>
    Public Sub ForceSetHoldsTheDeviceAtOneLevelAndForceClearOpensTheRangeAgain()
        Using run As WizardRun = Configure()
            ShowTab(run, "tpSettings")
            Settings(run, 1)
            run.Answer(DialogResult.Yes)
            run.Answer(Sub(f) ArcLevel(f, 150))
            WizardRun.Click(run.Find(Of Button)("butForceSet"))
            Assert.Equal({"Force Set", "Force Set"}, run.Answered)
            Assert.Equal("150 150 0 7", Settings(run, 1))
            Assert.Equal("254 1 0 7", Settings(run, 0))

            WizardRun.ClickItem(run.Find(Of ListView)("lvwConfig"), 1)
            run.Answer(DialogResult.Yes)
            WizardRun.Click(run.Find(Of Button)("butForceClear"))
            Assert.Equal("254 85 0 7", Settings(run, 1))
        End Using
    End Sub

    <Fact>
    Public Sub ResetReturnsTheSelectedDeviceToItsDefaults()
        Using run As WizardRun = Configure()
            Dim group1 As CheckBox = run.Find(Of CheckBox)("chkGrp0")
            ShowTab(run, "tpGroups")
            WizardRun.ClickItem(run.Find(Of ListView)("lvwConfig"), 3)
            Toggle(group1)
            ShowTab(run, "tpSettings")
            run.Answer(DialogResult.Yes)
            WizardRun.Click(run.Find(Of Button)("butReset"))
            Assert.True(run.AllAnswered())
            ShowTab(run, "tpGroups")
            Assert.False(group1.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub BackupKeepsTheSettingsInTheControllerAndRestoreWritesThemBack()
        Using run As WizardRun = Configure()
            Dim restore As Button = run.Find(Of Button)("butRestore")
            ShowTab(run, "tpSettings")
            Settings(run, 2)
            Assert.True(restore.Enabled)
            run.Answer(DialogResult.Yes)
            WizardRun.HoldingCtrl(Sub() WizardRun.Click(restore))
            Assert.Equal("Backup", run.Answered.Last())
            run.Find(Of TextBox)("txtMaxLevel").ContextMenuStrip.Items("mnuPercent5").PerformClick()     ' 20%
            Assert.Equal("195 1 0 7", Settings(run, 2))
            run.Answer(DialogResult.Yes)
            WizardRun.Click(restore)
            Assert.Equal("Restore", run.Answered.Last())
            Assert.Equal("254 1 0 7", Settings(run, 2))
        End Using
    End Sub

    <Fact>
    Public Sub AdvancedSendsTheDataRegistersAndTheCommandToTheDevice()
        Using run As WizardRun = Configure()
            ShowTab(run, "tpExtended")
            WizardRun.ClickItem(run.Find(Of ListView)("lvwConfig"), 2)
            run.Answer(Sub(f)
                           f.Controls.Find("txtDTR", True)(0).Text = "7"
                           f.Controls.Find("txtDTR1", True)(0).Text = "5"
                           f.Controls.Find("txtDTR2", True)(0).Text = "160"
                           CType(f.Controls.Find("butOK", True)(0), Button).PerformClick()
                       End Sub)
            WizardRun.Click(run.Find(Of Button)("butAdvanced"))
            ' DTR 7, DTR1 5, DTR2 0xA0, then command 221 to short address 2.
            Dim frames As String = run.Output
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
        Using run As WizardRun = Configure("--type 1")
            Dim rows As ListView = run.Find(Of ListView)("lvwExtended")
            ShowTab(run, "tpExtended")
            WizardRun.ClickItem(run.Find(Of ListView)("lvwConfig"), 1)
            Dim query As ComboBox = run.Find(Of ComboBox)("cboExtendedQuery")
            Assert.Equal("GENERAL", query.Text)
            Dim before As Integer = run.Output.Length
            WizardRun.Click(run.Find(Of Button)("butExtendedQuery"))
            ' Queries 241, 243-249 and the extended version, each after ENABLE DEVICE TYPE 1.
            Assert.Equal(9, rows.Items.Count)
            Assert.Equal(9, Regex.Matches(run.Output.Substring(before), "A3C101\S*\* -> [^\n]*\n[^\n]*(83|A3)03F").Count)
            Assert.Equal("Extended Version Number", rows.Items(8).Text)
            Assert.Equal("Battery Charge", rows.Items(0).Text)
            Assert.Equal("Empty (0)", rows.Items(0).SubItems(1).Text)

            Dim command As ComboBox = run.Find(Of ComboBox)("cboExtendedCmd")
            command.SelectedIndex = 1
            WizardRun.Click(run.Find(Of Button)("butExtendedCmd"))
            ' ENABLE DEVICE TYPE 1, then command 224 to device 1, sent twice.
            Assert.Matches("A3C101\S*\* -> [^\n]*\n[^\n]*8303E0[0-9A-F]{2}1", run.Output)
        End Using
    End Sub
    <Fact>
    Public Sub ASettingReachesTheGroupsMembersOnlyAndNoDeviceWhenNoneIsSelected()
        Using run As WizardRun = Configure()
            Dim target As ComboBox = run.Find(Of ComboBox)("cboAddrType")
            Dim max As TextBox = run.Find(Of TextBox)("txtMaxLevel")
            ShowTab(run, "tpGroups")
            WizardRun.ClickItem(run.Find(Of ListView)("lvwConfig"), 3)
            Toggle(run.Find(Of CheckBox)("chkGrp1"))
            ShowTab(run, "tpSettings")
            Settings(run, 0)
            target.SelectedIndex = 3                                    ' group 2
            max.ContextMenuStrip.Items("mnuPercent2").PerformClick()    ' 75%
            Assert.Equal("254 1 0 7", Settings(run, 2))
            Assert.Equal("244 1 0 7", Settings(run, 3))

            ' Selected devices, none selected: the store is refused with a message.
            run.Find(Of ListView)("lvwConfig").SelectedItems.Clear()
            target.SelectedIndex = 1
            Dim frames As Integer = Regex.Matches(run.Output, "TCP ").Count
            run.Answer(DialogResult.OK)
            max.ContextMenuStrip.Items("mnuPercent1").PerformClick()
            Assert.True(run.AllAnswered())
            Assert.Equal(frames, Regex.Matches(run.Output, "TCP ").Count)
        End Using
    End Sub
End Class
