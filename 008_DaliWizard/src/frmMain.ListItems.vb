' Menu handlers and list-building helpers for the main form: they read device memory banks and
' serial numbers over the bus, send on/off commands, and fill the device list views from ECGArray
' and ECDArray. Display and identify choices are saved in My.Settings, and the Set*Style methods
' keep the matching menu checks in step with them. Fast scan and group display exclude each other:
' turning fast scan on moves group display back to device-type display, and SetDisplayStyle
' refuses group display while fast scan is on. CreateListItem and CreateListItemEnhanced choose
' the group index or indices for an address, then call CreateNewListItem or
' CreateNewListItemEnhanced once for each group.
Imports System.IO
Imports System.Xml.XPath
Imports UtilityLibrary
Imports System.Threading
Imports System.Windows.Forms

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads one memory bank byte by byte into buf and adds decoded rows to MemoryForm. Returns 0
    ''' on failure, buf(2) for bank 0 (shown as "Memory Banks"), and 1 for any other bank.
    ''' </summary>
    Private Function ReadMemoryBank(ByVal bytAddress As Byte, ByVal bytBank As Byte, ByRef MemoryForm As frmMemory) As Byte
        Dim I As Integer
        Dim buf() As Byte
        Dim bytStartLoc As Byte = 0
        Dim bytLength As Byte = 0

        Cursor.Current = Cursors.WaitCursor
        ' This first call selects the bank. Its count comes back through bytLength and sets how
        ' many further byte reads follow.
        If Not m_NetDali.ReadDaliMemory(bytAddress, bytBank, bytStartLoc, bytLength) Then
            Return 0
        End If

        Dim bufLength As Integer = CInt(bytLength)

        ' A bank shorter than 14 locations cannot hold the fixed fields decoded below (bank 0
        ' reads up to index 14), so nothing is added.
        If bufLength < 14 Then
            Return 0
        End If

        ReDim buf(bufLength)
        buf(0) = bytLength

        For I = 1 To bufLength
            Try
                ' The progress bar's Maximum may be smaller than the bank length. The empty Catch
                ' lets the read go on if setting the value throws.
                pbScan.Value = I
            Catch ex As Exception
            End Try
            bytLength = 0
            ' Each call passes -1 for bank and start, returning the next byte through bytLength. A
            ' failed read stores 0 and ends the loop, so every later buf element stays 0.
            If m_NetDali.ReadDaliMemory(bytAddress, -1, -1, bytLength) Then
                Console.WriteLine("ReadMemory:" & bytBank.ToString & " " & CInt(bytStartLoc + I).ToString & " " & bytLength.ToString)
                buf(I) = bytLength
            Else
                buf(I) = 0
                Exit For
            End If
        Next
        pbScan.Value = 0

        Dim strData As String
        Dim strName As String
        Dim ulSerialNum As UInt32
        Select Case bytBank
            Case 0
                ' The fourth AddItem argument is bank + 1, so bank 0 rows get 1 and bank 1 rows
                ' get 2. The Manufacturer row further down passes 0.
                MemoryForm.AddItem("0002", "Memory Banks", buf(2).ToString, bytBank + 1)

                strData = BitConverter.ToString(buf, 3, 6)
                MemoryForm.AddItem("0003", "GTIN", strData, bytBank + 1)

                strData = buf(9).ToString & "." & buf(10).ToString
                MemoryForm.AddItem("0009", "Firmware Version", strData, bytBank + 1)

                ' Serial number is taken from buf(11) to buf(14) in host byte order. On
                ' little-endian machines buf(11) is the least significant byte. ReadSerialNum uses
                ' the same offset for bank 0.
                ulSerialNum = BitConverter.ToUInt32(buf, 11)
                strData = ulSerialNum.ToString(m_SerialFmt)
                MemoryForm.AddItem("000B", "Serial Number", strData, bytBank + 1)

                ' Any bytes past index 14 are shown as hex. For bufLength = 16 this reads 2 bytes
                ' starting at index 15, ending exactly at buf(16).
                If bufLength > 14 Then
                    strData = BitConverter.ToString(buf, 15, bufLength - 14)
                    MemoryForm.AddItem("000F", "Additonal Info", strData, bytBank + 1)
                End If
                Return buf(2)

            Case 1
                strData = BitConverter.ToString(buf, 3, 6)
                ' The name comes from the six GTIN bytes formatted as hex, the same string shown
                ' in the OEM GTIN row.
                strName = Manufacturer(strData)
                MemoryForm.AddItem("0103", "OEM GTIN", strData, bytBank + 1)

                ' In bank 1 the OEM serial number starts at index 9, which matches the Start that
                ' ReadSerialNum picks for non-zero banks.
                ulSerialNum = BitConverter.ToUInt32(buf, 9)
                strData = ulSerialNum.ToString(m_SerialFmt)
                MemoryForm.AddItem("0109", "OEM Serial Number", strData, bytBank + 1)

                strData = BitConverter.ToString(buf, 13, 1)
                MemoryForm.AddItem("010D", "Device Number/Sub-system", strData, bytBank + 1)

                strData = buf(14).ToString
                MemoryForm.AddItem("010E", "Lamp Type Number", strData, bytBank + 1)

                If bufLength > 14 Then
                    strData = buf(15).ToString
                    MemoryForm.AddItem("010F", "Lamp Type Number 2", strData, bytBank + 1)
                End If

                MemoryForm.AddItem("OEM", "Manufacturer", strName, 0)
                Return 1

            Case Else
                ' Any other bank is listed raw, one "Slot n" row per byte, without decoding.
                For I = 1 To bufLength
                    strData = buf(I).ToString
                    MemoryForm.AddItem("", "Slot " & I.ToString, strData, bytBank + 1)
                Next
                Return 1

        End Select
    End Function

    ''' <summary>
    ''' Reads a four-byte serial number straight from the device, using the same offsets as the
    ''' banks decoded by ReadMemoryBank: 11 for bank 0, 9 for any other bank.
    ''' </summary>
    Private Function ReadSerialNum(ByVal bytAddress As Byte, ByVal bytBank As Byte) As UInt32
        Dim I As Integer
        Dim bytStartLoc As Byte = 0
        Dim bytLength As Byte = 0

        Dim Reply() As Byte = Nothing
        Dim buf() As Byte
        Dim bufLength As UInt32 = 0

        Cursor.Current = Cursors.WaitCursor
        Dim Start As Integer

        If bytBank = 0 Then
            Start = 11
        Else
            Start = 9
        End If

        ' The two gear sends pass Start and then bytBank before the read loop. Each &HC5 read
        ' below then returns one byte in Reply(1).
        DaliSend(RenleLio.Comms.CommsMode.GEARSEND, &HA3, True, Start, Reply, False)
        DaliSend(RenleLio.Comms.CommsMode.GEARSEND, &HC3, True, bytBank, Reply, False)

        ' Fifteen bytes (indices 0 to 14) is enough for Start + 3 at most 14, so each byte lands
        ' at its bank offset and ToUInt32 reads from Start.
        buf = New Byte(14) {}
        For I = Start To Start + 3
            ' If a read does not return 1, the loop stops and the remaining bytes stay 0, so a
            ' partial serial number is returned instead of an error.
            If DaliSend(RenleLio.Comms.CommsMode.ADDRESS, bytAddress, False, &HC5, Reply, False) <> 1 Then
                Exit For
            End If
            buf(I) = Reply(1)
        Next

        Return BitConverter.ToUInt32(buf, Start)
    End Function

    ''' <summary>
    ''' Same read as ReadSerialNum, but the start location and bank are written through
    ''' m_Cyvetia.WriteDTR and WriteDTR1 instead of two gear sends.
    ''' </summary>
    Private Function ReadSerialNumEnhanced(ByVal bytAddress As Byte, ByVal bytBank As Byte) As UInt32
        Dim I As Integer
        Dim bytStartLoc As Byte = 0
        Dim bytLength As Byte = 0

        Dim Reply() As Byte = Nothing
        Dim buf() As Byte
        Dim bufLength As UInt32 = 0

        Cursor.Current = Cursors.WaitCursor
        Dim Start As Integer

        If bytBank = 0 Then
            Start = 11
        Else
            Start = 9
        End If

        m_Cyvetia.WriteDTR(Start)
        m_Cyvetia.WriteDTR1(bytBank)
        buf = New Byte(14) {}
        For I = Start To Start + 3
            If DaliSend(RenleLio.Comms.CommsMode.ADDRESS, bytAddress, False, &HC5, Reply, False) <> 1 Then
                Exit For
            End If
            buf(I) = Reply(1)
        Next

        Return BitConverter.ToUInt32(buf, Start)
    End Function

    ''' <summary>
    ''' Turning fast scan on forces group display back to device-type display and disables the group
    ''' menu, because SetDisplayStyle refuses group display while fast scan is on.
    ''' </summary>
    Private Sub mnuControlFastScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuControlFastScan.Click
        My.Settings.FastScan = Not My.Settings.FastScan
        mnuControlFastScan.Checked = My.Settings.FastScan
        If My.Settings.DisplayStyle = DisplayEnum.DISPLAY_GROUP Then
            SetDisplayStyle(DisplayEnum.DISPLAY_DEVICETYPE)
        End If
        mnuDisplayGroup.Enabled = Not My.Settings.FastScan
    End Sub

    Private Sub mnuControlAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuControllAllOnMin.Click, mnuControlAllOn.Click, mnuControlAllOff.Click
        Dim bytCommand1 As Byte
        Dim Reply() As Byte = Nothing
        Try
            ' The menu item's Tag holds the command byte. If the Tag is missing or not
            ' convertible, command 5 is sent after a beep.
            bytCommand1 = CType(CType(sender, MenuItem).Tag, Byte)
        Catch ex As Exception
            bytCommand1 = 5
            Beep()
        End Try
        ' Broadcast, so every device on the bus gets the command, whatever is selected.
        DaliSend(RenleLio.Comms.CommsMode.BROADCAST, 0, False, bytCommand1, Reply, False)
    End Sub

    Private Sub mnuControlON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuControlOnMin.Click, mnuControlON.Click, mnuControlOFF.Click
        Dim bytCommand, bytCommand2 As Byte
        Dim Reply() As Byte

        Try
            bytCommand2 = CType(CType(sender, MenuItem).Tag, Byte)
        Catch ex As Exception
            bytCommand2 = 5
            Beep()
        End Try
        Reply = Nothing
        ' Page 3 addresses the single selected device, taking its address from the item Tag. Page
        ' 5 sends through SendCommand instead. On any other page nothing is sent.
        If DaliWizard.PageIndex = 3 Then
            If lvwDevices.SelectedItems.Count <> 1 Then
                Beep()
            Else
                bytCommand = CType(lvwDevices.SelectedItems(0).Tag, Byte)
                DaliSend(RenleLio.Comms.CommsMode.ADDRESS, bytCommand, False, bytCommand2, Reply, False)
            End If
        ElseIf DaliWizard.PageIndex = 5 Then
            SendCommand(False, bytCommand2)
        End If
    End Sub

    ''' <summary>
    ''' Opens the memory view for the one selected device on page 3 or page 5. With zero or several
    ''' items selected it only beeps.
    ''' </summary>
    Private Sub mnuControlProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuControlProperties.Click
        Dim bytAddress As Byte
        If DaliWizard.PageIndex = 3 Then
            If lvwDevices.SelectedItems.Count <> 1 Then
                Beep()
            Else
                bytAddress = CType(lvwDevices.SelectedItems(0).Tag, Byte)
                ReadMemory(bytAddress)
            End If
        ElseIf DaliWizard.PageIndex = 5 Then
            If lvwConfig.SelectedItems.Count <> 1 Then
                Beep()
            Else
                bytAddress = CType(lvwConfig.SelectedItems(0).Tag, Byte)
                ReadMemory(bytAddress)
            End If
        End If
    End Sub

    Private Sub mnuControlRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuControlRefresh.Click
        If m_Connected = False Then
            Beep()
        Else
            Dim I As Integer
            Dim miCurrent As System.Windows.Forms.Timer
            ' Page 3 uses the scan timer and progress bar, and every other page uses the config
            ' ones. The chosen timer is stopped first so a running scan does not go on during the
            ' refresh.
            If DaliWizard.PageIndex = 3 Then
                I = lvwDevices.Items.Count
                tmrScan.Stop()
                pbScan.Value = 0
                miCurrent = tmrScan
            Else
                I = lvwConfig.Items.Count
                tmrConfig.Stop()
                pbConfig.Value = 0
                miCurrent = tmrConfig
            End If
            ' An empty list means nothing has been scanned yet, so a fresh timer-driven scan
            ' starts from m_ScanStartAddress. Otherwise the existing devices are queried again and
            ' the list is rebuilt at once.
            If I = 0 Then
                If StartScan() Then
                    lvwConfig.Items.Clear()
                    lvwConfig.Groups.Clear()
                    m_ScanAddress = m_ScanStartAddress
                    miCurrent.Start()
                End If
            Else
                Cursor.Current = Cursors.WaitCursor
                RefreshData(True)
                ' Records the scan mode used for this refresh; it is set after RefreshData and
                ' before RefreshListView.
                m_ScanWasFastScan = My.Settings.FastScan
                RefreshListView()
                Cursor.Current = Cursors.Default
            End If
        End If
    End Sub

    Private Sub mnuControlRefreshSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuControlRefreshSelection.Click
        If m_Connected = False Then
            Beep()
        Else
            Cursor.Current = Cursors.WaitCursor
            ' Queries only the selected devices again and then rebuilds the whole list view,
            ' recording the fast-scan mode in the same order as the full refresh.
            RefreshSelectedData(True)
            m_ScanWasFastScan = My.Settings.FastScan
            Me.RefreshListView()
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Private Sub mnuDisplayNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDisplayNone.Click
        SetDisplayStyle(DisplayEnum.DISPLAY_NONE)
    End Sub

    Private Sub mnuDisplayDeviceType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDisplayDeviceType.Click
        SetDisplayStyle(DisplayEnum.DISPLAY_DEVICETYPE)
    End Sub

    Private Sub mnuDisplayGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDisplayGroup.Click
        SetDisplayStyle(DisplayEnum.DISPLAY_GROUP)
    End Sub

    Private Sub mnuIdentifyNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIdentifyNone.Click
        SetIdentifyStyle(IdentifyEnum.IDENTIFY_NONE)
    End Sub

    Private Sub mnuIdentifyMaxOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIdentifyMaxOff.Click
        SetIdentifyStyle(IdentifyEnum.IDENTIFY_MAXOFF)
    End Sub

    Private Sub mnuIdentifyMaxMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIdentifyMaxMin.Click
        SetIdentifyStyle(IdentifyEnum.IDENTIFY_MAXMIN)
    End Sub

    Private Sub mnuIdentifyMinMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIdentifyMinMax.Click
        SetIdentifyStyle(IdentifyEnum.IDENTIFY_MINMAX)
    End Sub

    Private Sub mnuIdentifyFlash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIdentifyFlash.Click
        SetIdentifyStyle(IdentifyEnum.IDENTIFY_FLASH)
    End Sub

    ''' <summary>
    ''' Saves the style, checks exactly one identify menu item, and then applies the new levels.
    ''' Only IDENTIFY_NONE stops tmrIdentify; the other styles leave the timer as it is.
    ''' </summary>
    Private Sub SetIdentifyStyle(ByVal IdentifyStyle As IdentifyEnum)
        If My.Settings.IdentifyStyle <> IdentifyStyle Then
            My.Settings.IdentifyStyle = IdentifyStyle
        End If
        Select Case IdentifyStyle
            Case IdentifyEnum.IDENTIFY_NONE
                mnuIdentifyMaxOff.Checked = False
                mnuIdentifyMaxMin.Checked = False
                mnuIdentifyMinMax.Checked = False
                mnuIdentifyFlash.Checked = False
                mnuIdentifyNone.Checked = True
                tmrIdentify.Stop()

            Case IdentifyEnum.IDENTIFY_MAXOFF
                mnuIdentifyNone.Checked = False
                mnuIdentifyMaxMin.Checked = False
                mnuIdentifyMinMax.Checked = False
                mnuIdentifyFlash.Checked = False
                mnuIdentifyMaxOff.Checked = True

            Case IdentifyEnum.IDENTIFY_MAXMIN
                mnuIdentifyNone.Checked = False
                mnuIdentifyMaxOff.Checked = False
                mnuIdentifyMinMax.Checked = False
                mnuIdentifyFlash.Checked = False
                mnuIdentifyMaxMin.Checked = True

            Case IdentifyEnum.IDENTIFY_MINMAX
                mnuIdentifyNone.Checked = False
                mnuIdentifyMaxOff.Checked = False
                mnuIdentifyMaxMin.Checked = False
                mnuIdentifyFlash.Checked = False
                mnuIdentifyMinMax.Checked = True

            Case IdentifyEnum.IDENTIFY_FLASH
                mnuIdentifyNone.Checked = False
                mnuIdentifyMaxOff.Checked = False
                mnuIdentifyMaxMin.Checked = False
                mnuIdentifyFlash.Checked = True
                mnuIdentifyMinMax.Checked = False
        End Select
        SetIdentifyLevels()
    End Sub

    Private Sub DisplayHelp()
        Dim FileName As String
        ' The help file is expected next to the executable. If it fails to open, a message names
        ' the full path.
        FileName = Application.StartupPath & "\DC_WZD_HELP.chm"
        Try
            Help.ShowHelp(Me, FileName)
        Catch ex As Exception
            MessageBox.Show("Cannot load the help file: " & FileName)
        End Try
    End Sub

    Private Sub DaliWizard_Help(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DaliWizard.Help
        DisplayHelp()
    End Sub

    ''' <summary>
    ''' Returns the index of the first item whose Tag equals bytTag, or &amp;HFF when no item
    ''' matches, so callers must test for &amp;HFF before using it as an index.
    ''' </summary>
    Private Function FindIndex(ByVal lvwItems As ListView, ByVal bytTag As Byte) As Byte
        FindIndex = &HFF

        For Each Item As ListViewItem In lvwItems.Items
            If Item.Tag = bytTag Then
                FindIndex = Item.Index
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Creates the groups the first time a grouped style is used. Device-type display files the
    ''' item under LVW_GROUP_OFFSET plus the device type; DISPLAY_NONE passes &amp;HFFFF, meaning no
    ''' group.
    ''' </summary>
    Private Sub CreateListItem(ByVal lvwListView As ListView, ByVal bytAddress As Byte)
        If My.Settings.DisplayStyle <> DisplayEnum.DISPLAY_NONE And lvwListView.Groups.Count = 0 Then
            CreateListViewGroups(lvwListView)
        End If
        Select Case My.Settings.DisplayStyle
            Case DisplayEnum.DISPLAY_NONE
                CreateNewListItem(lvwListView, bytAddress, &HFFFF)

            Case DisplayEnum.DISPLAY_DEVICETYPE
                CreateNewListItem(lvwListView, bytAddress, LVW_GROUP_OFFSET + ECGArray(bytAddress).DeviceType)

            Case DisplayEnum.DISPLAY_GROUP
                Dim I As Integer
                Dim lngGroups As Integer
                lngGroups = ECGArray(bytAddress).Groups
                ' A device in no group goes to group 0. Otherwise it gets one item per set bit:
                ' bits 0 and 3 set give two items, in groups 1 and 4.
                If lngGroups = 0 Then
                    CreateNewListItem(lvwListView, bytAddress, 0)
                Else
                    For I = 0 To 15
                        If GetBit(lngGroups, CByte(I)) Then
                            CreateNewListItem(lvwListView, bytAddress, I + 1)
                        End If
                    Next
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Mirrors CreateListItem for ECDArray entries, using the separate enhanced display setting and
    ''' DeviceTypeCode.
    ''' </summary>
    Private Sub CreateListItemEnhanced(ByVal lvwListView As ListView, ByVal bytAddress As Byte)
        If My.Settings.DisplayStyleEnhanced <> DisplayEnum.DISPLAY_NONE And lvwListView.Groups.Count = 0 Then
            CreateListViewGroups(lvwListView)
        End If
        Select Case My.Settings.DisplayStyleEnhanced
            Case DisplayEnum.DISPLAY_NONE
                CreateNewListItemEnhanced(lvwListView, bytAddress, &HFFFF)

            Case DisplayEnum.DISPLAY_DEVICETYPE
                CreateNewListItemEnhanced(lvwListView, bytAddress, LVW_GROUP_OFFSET + ECDArray(bytAddress).DeviceTypeCode)

            Case DisplayEnum.DISPLAY_GROUP
                Dim I As Integer
                Dim lngGroups As Integer
                ' Group bits are read only in enhanced mode. Otherwise lngGroups stays 0 and the
                ' device goes to group 0.
                If m_Enhanced = True Then
                    lngGroups = ECDArray(bytAddress).Groups
                End If
                If lngGroups = 0 Then
                    CreateNewListItemEnhanced(lvwListView, bytAddress, 0)
                Else
                    For I = 0 To 15
                        If GetBit(lngGroups, CByte(I)) Then
                            CreateNewListItemEnhanced(lvwListView, bytAddress, I + 1)
                        End If
                    Next
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Builds one row: the two-digit address, then the type text, a version column (only in
    ''' lvwDevices), and status. Errors are shown in COLOR_ERROR.
    ''' </summary>
    Private Sub CreateNewListItem(ByVal lvwListView As ListView, ByVal bytAddress As Byte, ByVal nGroup As Integer)
        Dim blnHasError As Boolean
        Dim bFastScan As Boolean = My.Settings.FastScan

        Dim lvwItemX As ListViewItem
        Dim bytResult As Byte

        lvwItemX = New ListViewItem(bytAddress.ToString("00"))
        lvwItemX.Tag = bytAddress

        bytResult = CByte(ECGArray(bytAddress).QueryResult)
        ' Error, comms-error and reserved results get "-" placeholders. The passed nGroup is
        ' replaced by LVG_ERRORS or LVG_RESERVED, so these rows collect in their own group
        ' whatever the display style.
        If bytResult = clsECG.ResultEnum.RESULT_ERROR Or bytResult = clsECG.ResultEnum.RESULT_COMMS_ERROR Or bytResult = clsECG.ResultEnum.RESULT_RESERVED Then
            ' Add placeholders
            lvwItemX.SubItems.Add("-")
            If lvwListView.Name = "lvwDevices" Then
                lvwItemX.SubItems.Add("-")
            End If
            If ECGArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_ERROR Then
                lvwItemX.SubItems.Add(LVG_STATUSTEXT_ERROR)
                nGroup = LVG_ERRORS
                blnHasError = True
            ElseIf ECGArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_COMMS_ERROR Then
                lvwItemX.SubItems.Add(LVG_STATUSTEXT_COMMS_ERROR)
                nGroup = LVG_ERRORS
                blnHasError = True
            Else
                lvwItemX.SubItems.Add(LVG_STATUSTEXT_RESERVED)
                nGroup = LVG_RESERVED
            End If
            If My.Settings.DisplayStyle <> DisplayEnum.DISPLAY_NONE Then
                If lvwListView.Groups.Count = 0 Then
                    CreateListViewGroups(lvwListView)
                End If
                ' The group is set only when the index exists, so a missing group leaves the item
                ' ungrouped instead of throwing.
                If nGroup < lvwListView.Groups.Count Then
                    lvwItemX.Group = lvwListView.Groups(nGroup)
                End If
            End If
        Else
            ' The serial number is added only when querying it is enabled and a non-zero value was
            ' read. For the type text, 255 is passed as the second argument.
            If My.Settings.QuerySerialNum And ECGArray(bytAddress).SerialNumber > 0 Then
                lvwItemX.SubItems.Add(DeviceTypeText(ECGArray(bytAddress).DeviceType, 255) & " (" & ECGArray(bytAddress).SerialNumber.ToString(m_SerialFmt) & ")")
            Else
                lvwItemX.SubItems.Add(DeviceTypeText(ECGArray(bytAddress).DeviceType, 255))
            End If
            Dim strStatus As String
            If lvwListView.Name = "lvwDevices" Then
                ' Fast scan does not fill version or status, so "-" is shown in both columns.
                If bFastScan Then
                    lvwItemX.SubItems.Add("-")
                Else
                    Dim strVersion As String
                    strVersion = ECGArray(bytAddress).Version.ToString
                    lvwItemX.SubItems.Add(strVersion)
                End If
            End If
            If bFastScan Then
                strStatus = "-"
            Else
                If bytResult = clsECG.ResultEnum.RESULT_MISSING Then
                    strStatus = LVG_STATUSTEXT_MISSING
                    blnHasError = True
                Else
                    strStatus = StatusText(ECGArray(bytAddress).DeviceType, ECGArray(bytAddress).Status, ECGArray(bytAddress).Status2, m_Enhanced)
                    ' Any set bit in mask &H43 of Status marks the row as an error, as does a
                    ' device type from 181 to 187.
                    If ECGArray(bytAddress).Status And &H43 Then blnHasError = True
                    If ECGArray(bytAddress).DeviceType >= 181 And ECGArray(bytAddress).DeviceType <= 187 Then
                        blnHasError = True
                    End If
                End If
            End If
            lvwItemX.SubItems.Add(strStatus)
            ' &HFFFF means no group. The group header is rebuilt with the group's current item
            ' count, for example "Name (3)".
            If nGroup <> &HFFFF AndAlso nGroup < lvwListView.Groups.Count Then
                lvwItemX.Group = lvwListView.Groups(nGroup)
                lvwListView.Groups(nGroup).Header = GetListViewGroupName(nGroup) & " (" & lvwListView.Groups(nGroup).Items.Count.ToString & ")"
            End If
        End If

        If blnHasError Then
            lvwItemX.ForeColor = COLOR_ERROR
        End If

        lvwListView.Items.Add(lvwItemX)
    End Sub

    ''' <summary>
    ''' Builds one row for an ECDArray entry: address, type text (using SlaveType), version, status,
    ''' and four target columns when ScanECDGroups is on.
    ''' </summary>
    Private Sub CreateNewListItemEnhanced(ByVal lvwListView As ListView, ByVal bytAddress As Byte, ByVal nGroup As Integer)
        Dim blnHasError As Boolean

        Dim bFastScan As Boolean = My.Settings.FastScan
        ' Check that this is not a duplicate
        If EnhancedFind(lvwListView, bytAddress) Then
            Exit Sub
        End If

        Dim bytSwitches As Byte = ECDArray(bytAddress).SwitchCount

        Dim bytResult As Byte

        Dim lvwItemX As ListViewItem
        Dim strStatus, strGroups, strVersion As String
        Dim intMajor, intMinor As Short


        lvwItemX = New ListViewItem(bytAddress.ToString("00"))
        lvwItemX.Tag = bytAddress
        strGroups = String.Empty

        bytResult = CByte(ECDArray(bytAddress).QueryResult)
        If bytResult = clsECG.ResultEnum.RESULT_ERROR Or bytResult = clsECG.ResultEnum.RESULT_COMMS_ERROR Or bytResult = clsECG.ResultEnum.RESULT_RESERVED Then
            ' Add placeholders
            lvwItemX.SubItems.Add("-")
            ' Only lvwDevicesEnhanced gets the extra placeholder column. Every error or reserved
            ' row here is coloured as an error.
            If lvwListView.Name = "lvwDevicesEnhanced" Then
                lvwItemX.SubItems.Add("-")
            End If
            If ECDArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_ERROR Then
                lvwItemX.SubItems.Add(LVG_STATUSTEXT_ERROR)
                nGroup = LVG_ERRORS
                blnHasError = True
            ElseIf ECDArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_COMMS_ERROR Then
                lvwItemX.SubItems.Add(LVG_STATUSTEXT_COMMS_ERROR)
                nGroup = LVG_ERRORS
                blnHasError = True
            Else
                lvwItemX.SubItems.Add(LVG_STATUSTEXT_RESERVED)
                nGroup = LVG_RESERVED
            End If
            If My.Settings.DisplayStyle <> DisplayEnum.DISPLAY_NONE Then
                If lvwListView.Groups.Count = 0 Then
                    CreateListViewGroups(lvwListView)
                End If
                If nGroup < lvwListView.Groups.Count Then
                    lvwItemX.Group = lvwListView.Groups(nGroup)
                End If
            End If
            lvwItemX.ForeColor = COLOR_ERROR

        Else
            If My.Settings.QuerySerialNum And ECDArray(bytAddress).SerialNumber > 0 Then
                lvwItemX.SubItems.Add(DeviceTypeText(ECDArray(bytAddress).DeviceTypeCode, ECDArray(bytAddress).SlaveType) & " (" & ECDArray(bytAddress).SerialNumber.ToString(m_SerialFmt) & ")")
            Else
                lvwItemX.SubItems.Add(DeviceTypeText(ECDArray(bytAddress).DeviceTypeCode, ECDArray(bytAddress).SlaveType))
            End If


            ' Version is split into high and low bytes: 515 (&H0203) gives "2.003". A non-zero
            ' extended version adds a third part, such as "2.003.007".
            intMajor = CShort(ECDArray(bytAddress).VersionNumber)
            intMajor = CShort(intMajor \ 256)
            intMinor = CShort(ECDArray(bytAddress).VersionNumber And &HFF)
            strVersion = intMajor.ToString & "." & intMinor.ToString("000")
            If ECDArray(bytAddress).ExtendedVersion > 0 Then
                strVersion = strVersion & "." & ECDArray(bytAddress).ExtendedVersion.ToString("000")

            End If

            lvwItemX.SubItems.Add(strVersion)

            If bytResult = clsECG.ResultEnum.RESULT_MISSING Then
                strStatus = LVG_STATUSTEXT_MISSING
                blnHasError = True
            Else
                ' No status bits are decoded for these devices; any result other than missing
                ' shows "Good".
                strStatus = "Good"
            End If

            lvwItemX.SubItems.Add(strStatus)


            If My.Settings.ScanECDGroups Then
                ' The four EnhancedGroups entries fill four columns, each turned into text by
                ' m_Cyvetia.DecodeTarget.
                lvwItemX.SubItems.Add(DecodeTarget(ECDArray(bytAddress).EnhancedGroups(0)) & strGroups)
                lvwItemX.SubItems.Add(DecodeTarget(ECDArray(bytAddress).EnhancedGroups(1)))
                lvwItemX.SubItems.Add(DecodeTarget(ECDArray(bytAddress).EnhancedGroups(2)))
                lvwItemX.SubItems.Add(DecodeTarget(ECDArray(bytAddress).EnhancedGroups(3)))
            End If

            If blnHasError Then
                lvwItemX.ForeColor = COLOR_ERROR
            End If

        End If
        lvwListView.Items.Add(lvwItemX)
    End Sub

    Private Function DecodeTarget(ByVal bytTarget As Byte) As String
        DecodeTarget = m_Cyvetia.DecodeTarget(bytTarget)
    End Function

    ''' <summary>
    ''' Group display is refused while fast scan is on, with the setting left as it was. Otherwise
    ''' the setting, the menu checks and the option buttons are updated, and the list is rebuilt.
    ''' </summary>
    Private Sub SetDisplayStyle(ByVal DisplayStyle As DisplayEnum)
        If DisplayStyle = DisplayEnum.DISPLAY_GROUP And My.Settings.FastScan Then
            Beep()
            Dim MSG As String = "Fast Scan cannot be used to display devices in Groups."
            MessageBox.Show(MSG, "Display by Group", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If My.Settings.DisplayStyle <> DisplayStyle Then
            My.Settings.DisplayStyle = DisplayStyle
        End If
        Select Case DisplayStyle
            Case DisplayEnum.DISPLAY_NONE
                mnuDisplayDeviceType.Checked = False
                mnuDisplayGroup.Checked = False
                mnuDisplayNone.Checked = True
                optDisplayNone.Checked = True

            Case DisplayEnum.DISPLAY_DEVICETYPE
                mnuDisplayNone.Checked = False
                mnuDisplayGroup.Checked = False
                mnuDisplayDeviceType.Checked = True
                optDisplayDeviceTypes.Checked = True

            Case DisplayEnum.DISPLAY_GROUP
                mnuDisplayNone.Checked = False
                mnuDisplayDeviceType.Checked = False
                mnuDisplayGroup.Checked = True
                optDisplayGroups.Checked = True
        End Select
        RefreshListView()
    End Sub

    ''' <summary>
    ''' Two menu pairs show the same enhanced style and are checked together. Any style other than
    ''' these two changes no checks but still rebuilds the list.
    ''' </summary>
    Private Sub SetDisplayStyleEnhanced(ByVal DisplayStyle As DisplayEnum)
        If My.Settings.DisplayStyleEnhanced <> DisplayStyle Then
            My.Settings.DisplayStyleEnhanced = DisplayStyle
        End If
        Select Case DisplayStyle
            Case DisplayEnum.DISPLAY_NONE
                munEADisplayByNone.Checked = True
                mnuControlDisplayE.Checked = True
                mnuAEDisplayByType.Checked = False
                mnuDisplayDeviceTypeE.Checked = False


            Case DisplayEnum.DISPLAY_DEVICETYPE
                munEADisplayByNone.Checked = False
                mnuControlDisplayE.Checked = False
                mnuAEDisplayByType.Checked = True
                mnuDisplayDeviceTypeE.Checked = True

        End Select
        RefreshListViewEnhanced()
    End Sub

    ''' <summary>
    ''' With group display, an address can have several rows, one per group, so every match is
    ''' removed. In other styles the first match is the only row, and the loop stops there.
    ''' </summary>
    Private Sub RemoveListItems(ByVal lvwListView As ListView, ByVal bytAddress As Byte)
        Dim lvwItemX As ListViewItem
        For Each lvwItemX In lvwListView.Items
            If lvwItemX.Tag = bytAddress.ToString Then
                lvwItemX.Remove()
                If My.Settings.DisplayStyle <> DisplayEnum.DISPLAY_GROUP Then
                    Exit Sub
                End If
            End If
        Next
    End Sub

End Class
