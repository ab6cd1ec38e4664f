Imports System.IO
Imports System.Linq
Imports System.Windows.Forms

''' <summary>
''' The Analyze page from the program's start against the line controller stand-in (control gear
''' at 0-3 with serial numbers 10001-10004): each job, read back from the list and from the line.
''' </summary>
Public Class AnalyzeTests

    Private Shared Function Scanned() As WizardHarness
        Return WizardHarness.Ready("--devices 4", Sub(w)
                                                      w.Connect()
                                                      w.Scan()
                                                  End Sub)
    End Function

    <Fact>
    Public Sub ScanListsTheControlGearAndTheEnhancedDevices()
        Using w As WizardHarness = Scanned()
            Assert.Contains("4 addressed DALI devices found.", w.Said)
            Dim gear As String() = w.Items("lvwDevices")
            Assert.Equal(4, gear.Length)
            ' Rows are checked by prefix because each row's text goes on past the columns
            ' asserted. Row 0 starts with address 00, the type, serial 0000010001 in parentheses,
            ' then 1 and ON.
            Assert.StartsWith("00 DALI LED  (0000010001) 1 ON", gear(0))
            Assert.StartsWith("03 DALI LED  (0000010004)", gear(3))

            ' The second tab's scan fills lvwDevicesEnhanced. It should hold two rows: a Switch
            ' with serial 0000010501 first, then a Multi-Sensor.
            w.Find(Of TabControl)("tabAnalyze").SelectedIndex = 1
            w.Scan(1)
            Dim devices As String() = w.Items("lvwDevicesEnhanced")
            Assert.Equal(2, devices.Length)
            Assert.Contains("Switch", devices(0))
            Assert.Contains("(0000010501)", devices(0))
            Assert.Contains("Multi-Sensor", devices(1))
        End Using
    End Sub

    <Fact>
    Public Sub FindNewAddressesTheNewGear()
        ' "--new 1" adds one device without an address to the four. Job answers the two dialogs
        ' with OK, and w.Said becomes the failure message if it returns False.
        Using w As New WizardHarness("--devices 4 --new 1")
            w.Connect()
            w.GoToPage(WizardHarness.PAGE_ANALYZE)
            Assert.True(w.Job("butFindNew", DialogResult.OK, DialogResult.OK), w.Said)
            Assert.Contains("1 new DALI devices were found.", w.Said)
            ' Initialise, randomise, the search, then program short address 4 and verify it.
            Assert.Contains("A3A5FF", w.Output)
            Assert.Contains("A3A700", w.Output)
            Assert.Contains("A3B709", w.Output)
            Assert.Contains("83B909", w.Output)

            Assert.Equal(1, w.Items("lvwDevices").Length)
            Assert.StartsWith("04 DALI LED  (0000010005)", w.Items("lvwDevices")(0))
            Assert.Equal(10005UI, w.SerialAt(4))
        End Using
    End Sub

    <Fact>
    Public Sub ChangeSwapsTwoAddressesOnTheLine()
        Using w As WizardHarness = Scanned()
            w.ClickItem("lvwDevices", 3)
            ' An address that is no whole number is refused.
            Assert.True(w.Job("butAddress", "1.5", DialogResult.OK))
            Assert.Contains("Enter an address between 0 and 63.", w.Said)
            ' The selected device is the one changed, wherever the keyboard focus rests.
            w.Find(Of ListView)("lvwDevices").Items(0).Focused = True
            Assert.True(w.Job("butAddress", "1", DialogResult.Yes))
            Assert.Contains("Do you want to swap address 3 with address 1?", w.Said)

            ' Serial 10004 now sits at address 1 and 10002 at address 3. The list still reads
            ' 00-03 because only the devices moved between addresses.
            Assert.Equal(10004UI, w.SerialAt(1))
            Assert.Equal(10002UI, w.SerialAt(3))
            Assert.Equal({"00", "01", "02", "03"}, w.Items("lvwDevices").Select(Function(i) i.Substring(0, 2)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ClearRemovesTheAddressChosenInFrmAddress()
        Using w As WizardHarness = Scanned()
            w.ClickItem("lvwDevices", 2)
            Dim offered As String = Nothing
            ' This answer for the frmAddress dialog records the text its combo box offers, then
            ' closes it with OK. The Yes that follows answers the confirmation.
            Dim clear As Action(Of Form) = Sub(f)
                                               offered = f.Controls.OfType(Of ComboBox)().First().Text
                                               f.DialogResult = DialogResult.OK
                                           End Sub
            Assert.True(w.Job("butClearAddresses", clear, DialogResult.Yes))
            Assert.Equal("02", offered)

            Assert.False(w.GearAt(2))
            Assert.True(w.GearAt(3))
            Assert.Equal({"00", "01", "03"}, w.Items("lvwDevices").Select(Function(i) i.Substring(0, 2)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ReplaceGivesTheNewGearTheMissingAddressAndRestoresIt()
        Using w As WizardHarness = Scanned()
            ' The gear at 3 loses its address, as a new device put in its place has none.
            w.ClickItem("lvwDevices", 3)
            ' The first answer closes frmAddress with OK and the second confirms with Yes.
            Assert.True(w.Job("butClearAddresses", DialogResult.OK, DialogResult.Yes))

            ' Replace is given address 3 and three answers in order.
            Assert.True(w.Job("butReplace", "3", DialogResult.Yes, DialogResult.Yes, DialogResult.OK), w.Said)
            Assert.Contains("Device has been successfully replaced.", w.Said)

            Assert.True(w.GearAt(3))
            Assert.Equal(10004UI, w.SerialAt(3))
            ' The controller restores the settings it backed up for ballast 4 (address 3).
            Assert.Contains("$000048003004", w.Output)
        End Using
    End Sub

    <Fact>
    Public Sub ClickIdentifiesTheDevice()
        Using w As WizardHarness = Scanned()
            ' Turning this menu option on makes a click on a list row identify that device. mark
            ' keeps only the frames sent after it.
            w.Member(Of MenuItem)("mnuIdentifyMaxMin").PerformClick()
            Dim mark As Integer = w.Output.Length
            w.ClickItem("lvwDevices", 2)
            ' All to minimum, then device 2 to maximum.
            Dim frames As String = w.Since(mark)
            Assert.Contains("A3FF065A", frames)
            Assert.Contains("A30505A3", frames)
            ' The index check enforces order: the all-devices frame must come before the one for
            ' device 2.
            Assert.True(frames.IndexOf("A3FF065A") < frames.IndexOf("A30505A3"))
        End Using
    End Sub

    <Fact>
    Public Sub PropertiesShowTheMemoryBanks()
        Using w As WizardHarness = Scanned()
            w.ClickItem("lvwDevices", 1)
            Dim rows As String() = Nothing
            ' Answer queues a handler for the next dialog. It renders each lvwMemory row as "group
            ' header: name = value", then closes with Cancel. AllAnswered confirms the dialog
            ' appeared and took the answer.
            w.Answer(Sub(f)
                         Dim memory As ListView = CType(f.Controls.Find("lvwMemory", True)(0), ListView)
                         rows = memory.Items.Cast(Of ListViewItem)().Select(
                             Function(i) i.Group.Header & ": " & i.Text & " = " & i.SubItems(1).Text).ToArray()
                         f.DialogResult = DialogResult.Cancel
                     End Sub)
            w.Member(Of MenuItem)("mnuControlProperties").PerformClick()
            Assert.True(w.AllAnswered())
            Assert.Contains("Memory Bank 0: Memory Banks = 1", rows)
            Assert.Contains("Memory Bank 0: Serial Number = 0000010002", rows)
            Assert.Contains("Memory Bank 1: OEM Serial Number = 0000010002", rows)
        End Using
    End Sub

    <Fact>
    Public Sub TheLineIsSavedToXmlAndLoadedBack()
        ' A fresh GUID in the name keeps runs apart. Finally deletes the file even when an
        ' assertion fails.
        Dim file As String = Path.Combine(Path.GetTempPath(), "wizard-line-" & Guid.NewGuid().ToString("N") & ".xml")
        Try
            Using w As WizardHarness = Scanned()
                w.Answer(Sub(f) ChooseFile(f, file))
                w.Member(Of MenuItem)("mnuECGSave").PerformClick()
                Assert.True(w.AllAnswered())
                ' The saved XML must carry the last device's serial as an attribute.
                Assert.Contains("SerialNumber=""10004""", IO.File.ReadAllText(file))
                ' A file that cannot be written is reported, not taken as saved.
                w.Answer(Sub(f) ChooseFile(f, "/proc/wizard-line.xml"))
                w.Answer(DialogResult.OK)
                w.Member(Of MenuItem)("mnuECGSave").PerformClick()
                Assert.True(w.AllAnswered())
                Assert.StartsWith("Save: ", w.Dialogs.Last())

                ' The list forgets address 3; loading the file brings it back.
                CType(w.Main.ECGArray(3), DaliWizard.clsECG).QueryResult = DaliWizard.clsECG.ResultEnum.RESULT_NOTFOUND
                w.Call("RefreshListView")
                Assert.Equal(3, w.Items("lvwDevices").Length)
                w.Answer(Sub(f) ChooseFile(f, file))
                w.Member(Of MenuItem)("mnuECGLoad").PerformClick()
                Assert.True(w.AllAnswered())
                Assert.Equal(4, w.Items("lvwDevices").Length)
                Assert.StartsWith("03 DALI LED  (0000010004)", w.Items("lvwDevices")(3))
            End Using
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>Mono's file dialog: the file name typed in, then Save or Open.</summary>
    Private Shared Sub ChooseFile(ByVal dialog As Form, ByVal file As String)
        ' The tree is walked in full because the name box and buttons can sit inside containers
        ' rather than directly on the form. It takes the first combo box whose text ends in ".xml"
        ' and the first Save or Open button.
        Dim all As Control() = Descendants(dialog).ToArray()
        all.OfType(Of ComboBox)().First(Function(c) c.Text.EndsWith(".xml")).Text = file
        all.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
    End Sub

    ''' <summary>
    ''' Yields depth-first, each control before its children, by recursing through every Controls
    ''' collection. Being lazy, it is read into an array in ChooseFile before any text is changed.
    ''' </summary>
    Private Shared Iterator Function Descendants(ByVal parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each d As Control In Descendants(c)
                Yield d
            Next
        Next
    End Function
End Class
