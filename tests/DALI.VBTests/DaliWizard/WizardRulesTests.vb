Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

''' <summary>
''' The rules the wizard's jobs rest on, run through frmMain against the line controller stand-in:
''' the binary search of Find New, address moves, the results of QueryData and QueryDataEnhanced,
''' and the settings that Finish and Cancel save for the next start.
''' </summary>
Public Class WizardRulesTests

    ''' <summary>The answer of one device to a DALI query, through the wizard's QueryCommand.</summary>
    Private Shared Function Query(ByVal w As WizardHarness, ByVal address As Byte, ByVal command As Byte) As Byte
        Dim args As Object() = {address, command, CByte(0)}
        GetType(DaliWizard.frmMain).GetMethod("QueryCommand", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(w.Main, args)
        Return CByte(args(2))
    End Function

    <Fact>
    Public Sub FindNewNarrowsTheSearchToEachNewGearsRandomAddress()
        Using w As New WizardHarness("--devices 4 --new 2 --enhanced switch,new-switch")
            w.Connect()
            w.GoToPage(WizardHarness.PAGE_ANALYZE)
            Dim mark As Integer = w.Output.Length
            Dim startAt10 As Action(Of Form) = Sub(f)
                                                   CType(f.Controls.Find("nudAddress", True)(0), NumericUpDown).Value = 10
                                                   f.DialogResult = DialogResult.OK
                                               End Sub
            Assert.True(w.Job("butFindNew", startAt10, DialogResult.OK))
            Assert.Contains("2 new DALI devices were found.", w.Said)

            ' The search address (H, M, L) when each short address was programmed. The new
            ' enhanced device answers the search too, but is withdrawn without an address.
            Dim search(2) As Integer
            Dim programmed As New Dictionary(Of Integer, Integer)()
            For Each m As Match In Regex.Matches(w.Since(mark), "TCP \$0001300100A3(B[1357])([0-9A-F]{2})")
                Dim value As Integer = Convert.ToInt32(m.Groups(2).Value, 16)
                If m.Groups(1).Value = "B7" Then
                    programmed.Add(value >> 1, search(0) << 16 Or search(1) << 8 Or search(2))
                Else
                    search((Convert.ToInt32(m.Groups(1).Value, 16) - &HB1) \ 2) = value
                End If
            Next
            Assert.Equal({10, 11}, programmed.Keys.OrderBy(Function(a) a).ToArray())
            For Each address As Integer In programmed.Keys
                Dim random As Integer = CInt(Query(w, CByte(address), 194)) << 16 Or CInt(Query(w, CByte(address), 195)) << 8 Or Query(w, CByte(address), 196)
                Assert.Equal(random, programmed(address))
            Next
            Assert.False(w.GearAt(12))
        End Using
    End Sub

    <Fact>
    Public Sub MoveSucceedsOnlyWhenTheGearAnswersAtItsNewAddress()
        Using w As New WizardHarness()
            w.Connect()
            Assert.False(CBool(w.Call("MoveAddress", CByte(9), CByte(20))))
            Assert.False(w.GearAt(20))
            Assert.True(CBool(w.Call("MoveAddress", CByte(1), CByte(20))))
            Assert.False(w.GearAt(1))
            Assert.Equal(10002UI, w.SerialAt(20))
        End Using
    End Sub

    <Fact>
    Public Sub SwapIsRefusedWhenSomethingAnswersAtTheSwapPoint()
        ' A full line leaves no free address after 59: the swap point is 64, whose address byte
        ' (2 x 64 + 1) is group 0's, and device 10 is in group 0.
        Using w As New WizardHarness("--devices 64 --enhanced switch")
            w.Connect()
            Dim reply As Byte() = Nothing
            w.Call("DaliSend", CByte(2), CByte(10), False, CByte(96), reply, False)
            Assert.False(CBool(w.Call("SwapAddress", CByte(1), CByte(2))))
            ' Nothing moved.
            Assert.Equal({10001UI, 10002UI, 10003UI, 10011UI}, {w.SerialAt(0), w.SerialAt(1), w.SerialAt(2), w.SerialAt(10)})
        End Using
    End Sub

    <Fact>
    Public Sub QueryDataTellsFoundMissingAndEmptyAddresses()
        Using w As New WizardHarness("--devices 4 --enhanced switch")
            w.Connect()
            WizardHarness.Settings("FastScan") = False
            WizardHarness.Settings("QuerySerialNum") = True
            Dim gear As DaliWizard.clsECG = w.Main.ECGArray(1)
            Assert.Equal(1, CInt(w.Call("QueryData", CByte(1), False)))
            Assert.Equal({6, 10002}, {CInt(gear.DeviceType), CInt(gear.SerialNumber)})
            Assert.Equal(2, CInt(w.Call("QueryData", CByte(9), False)))
            ' Gear that no longer answers is missing, and keeps what was known of it.
            w.Call("RemoveShortAddress", CByte(1))
            Assert.Equal(5, CInt(w.Call("QueryData", CByte(1), True)))
            Assert.Equal({6, 10002}, {CInt(gear.DeviceType), CInt(gear.SerialNumber)})

            Dim switch As DaliWizard.clsECG = w.Main.ECDArray(0)
            Assert.Equal(1, CInt(w.Call("QueryDataEnhanced", CByte(0), False)))
            Assert.Equal({&HB5, 10501, 1}, {CInt(switch.DeviceType), CInt(switch.SerialNumber), CInt(switch.SwitchCount)})
            Assert.Equal(2, CInt(w.Call("QueryDataEnhanced", CByte(5), False)))
            Assert.Equal(&HFF, CInt(w.Main.ECDArray(5).DeviceType))
        End Using
    End Sub

    ''' <summary>The wiring test's interval that a frmMain made now takes from the settings.</summary>
    Private Shared Function CycleIntervalAtStart() As Integer
        Dim main As New DaliWizard.frmMain()
        Try
            main.Show()
            Application.DoEvents()
            Return CType(GetType(DaliWizard.frmMain).GetProperty("tmrCycle", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), Timer).Interval
        Finally
            main.Dispose()
        End Try
    End Function

    <Fact>
    Public Sub SavedSettingsAreReadBackAtTheNextStart()
        Dim settings As Object = WizardHarness.Settings
        Try
            ' A start reads the settings; each change is saved at once; Reload reads the saved
            ' file, as the next start does.
            settings.Reload()
            CycleIntervalAtStart()
            settings("CycleInterval") = 3000
            settings.Reload()
            Assert.Equal("False", settings("ShowQuickConfig"))
            Assert.Equal(3000, CycleIntervalAtStart())
            ' More than 10 s is refused: the designer's 2 s stays.
            settings("CycleInterval") = 20000
            settings.Reload()
            Assert.Equal(2000, CycleIntervalAtStart())
        Finally
            settings("CycleInterval") = 2000
        End Try
    End Sub
End Class
