' Keeps two 64-slot arrays of device records in step with a DALI line and shows them in the
' wizard's list views: ECGArray for standard devices and ECDArray for enhanced ones. The query
' functions send DALI queries through DaliSend, QueryCommand or m_Cyvetia, decode the reply header
' into a result code, write the fields into the slot and pass it to SetECG or SetECD. The refresh
' routines walk addresses 0 to 63, skipping NOTFOUND slots, and the list-view routines then
' rebuild rows and groups from the arrays. The list view and progress bar used depend on
' DaliWizard.PageIndex (3, 5 or 6). StartScan stores the user's scan options in fields and
' My.Settings, and QueryData, QueryDataEnhanced and UpdateListItem read those settings.
' CreateECGArray and CreateEDGArray must run before anything else.
Imports DrameDex.clsSktGV
Imports RenleLio
Imports System.Runtime.InteropServices
Imports System.Resources
Imports System.Reflection
Imports UtilityLibrary.Wizards.WizardForm
Imports UtilityLibrary
Imports DeviceData
Imports System.Threading
Imports SensorEdit

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Initialization"

#End Region

#Region "Controls"

#End Region


#Region "Scan Listview Updates"

    ''' <summary>
    ''' Column layout depends on the control. In lvwDevices column 2 is the version and column 3 the
    ''' status; any other list view puts the status in column 2. Error, comms-error and reserved
    ''' slots show "-" as the type.
    ''' </summary>
    Private Sub UpdateListItem(ByVal lvwListView As ListView, ByVal lvwItem As ListViewItem, ByVal bytAddress As Byte)
        'Sub to update a ListViewItem with information about the Ballast
        Dim ECGResult As Byte
        Dim strStatus As String
        Dim GroupIndex As Integer
        ' ErrorCondition starts False and is set only for duplicate, comms, missing or status-bit
        ' cases; it alone decides the colour at the end.
        Dim ErrorCondition As Boolean

        ECGResult = ECGArray(bytAddress).QueryResult

        If (ECGResult = clsECG.ResultEnum.RESULT_RESERVED) Or (ECGResult = clsECG.ResultEnum.RESULT_COMMS_ERROR) Or (ECGResult = clsECG.ResultEnum.RESULT_ERROR) Then  'Reserved or Duplicate Address

            lvwItem.SubItems.Item(1).Text = "-"

            If (ECGArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_ERROR) Then
                'Duplicate Address Error
                strStatus = LVG_STATUSTEXT_ERROR
                GroupIndex = LVG_ERRORS
                ErrorCondition = True

            ElseIf (ECGArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_COMMS_ERROR) Then
                'Comms Error
                strStatus = LVG_STATUSTEXT_COMMS_ERROR
                GroupIndex = LVG_ERRORS
                ErrorCondition = True

            Else
                'Device is reserved
                strStatus = LVG_STATUSTEXT_RESERVED
                ' Reserved rows are grouped but don't set ErrorCondition, so they keep the normal
                ' text colour.
                GroupIndex = LVG_RESERVED

            End If

            If lvwListView.Name = "lvwDevices" Then
                lvwItem.SubItems.Item(2).Text = "-"
                lvwItem.SubItems.Item(3).Text = strStatus
            Else
                lvwItem.SubItems.Item(2).Text = strStatus
            End If

            ' Error and reserved rows are grouped under any display style other than 0, whereas
            ' found rows are grouped only under DISPLAY_DEVICETYPE further down.
            If (My.Settings.DisplayStyle <> 0) Then
                ' Groups.Item with an Integer looks up by position, not key, so this reaches the
                ' group keyed with the same number only while the constants match the order
                ' CreateListViewGroups adds groups in; the Count check skips the assignment when
                ' fewer groups exist, e.g. after they were cleared.
                If (GroupIndex < lvwListView.Groups.Count) Then
                    lvwItem.Group = lvwListView.Groups.Item(GroupIndex)
                End If
            End If


        Else    'Known address

            ' The serial is appended only when QuerySerialNum is on and a non-zero serial is
            ' stored, so a device whose serial was never read shows just its type.
            If My.Settings.QuerySerialNum And (ECGArray(bytAddress).SerialNumber > 0) Then

                lvwItem.SubItems.Item(1).Text = DeviceTypeText(ECGArray(bytAddress).DeviceType, 255) & _
                " (" & ECGArray(bytAddress).SerialNumber.ToString(m_SerialFmt) & ")"

            Else
                lvwItem.SubItems.Item(1).Text = DeviceTypeText(ECGArray(bytAddress).DeviceType, 255)

            End If

            ' In fast scan QueryData doesn't read version or status, so both columns show "-"
            ' unless the device went missing.
            If My.Settings.FastScan Then

                ' 5 is the value QueryData stores when called with SetMissing for a known device
                ' that no longer answers; such rows are marked missing and coloured as errors.
                If ECGResult = 5 Then

                    strStatus = LVG_STATUSTEXT_MISSING
                    ErrorCondition = True

                Else

                    strStatus = "-"

                End If

                If lvwListView.Name = "lvwDevices" Then
                    lvwItem.SubItems.Item(2).Text = "-"
                    lvwItem.SubItems.Item(3).Text = strStatus
                Else
                    lvwItem.SubItems.Item(2).Text = strStatus
                End If

            Else
                If lvwListView.Name = "lvwDevices" Then
                    'Version
                    lvwItem.SubItems.Item(2).Text = ECGArray(bytAddress).Version.ToString

                    If ECGArray(bytAddress).ExtendedVersion > 0 Then
                        ' The extended version becomes a three-digit suffix: Version 2 with
                        ' ExtendedVersion 7 shows "2.007"; an ExtendedVersion of 0 leaves "2".
                        lvwItem.SubItems.Item(2).Text = lvwItem.SubItems.Item(2).Text & "." & ECGArray(bytAddress).ExtendedVersion.ToString("000")
                    End If

                End If

                If ECGResult = 5 Then

                    strStatus = LVG_STATUSTEXT_MISSING
                    ErrorCondition = True

                Else
                    strStatus = StatusText(ECGArray(bytAddress).DeviceType, ECGArray(bytAddress).Status, ECGArray(bytAddress).Status2, m_Enhanced)

                    ' 64 + 2 + 1 is evaluated before And, giving mask 67, so any of status bits 0,
                    ' 1 or 6 being set gives a non-zero result and flags the row.
                    If (ECGArray(bytAddress).Status And 64 + 2 + 1) Then

                        ErrorCondition = True

                    End If

                End If

                If lvwListView.Name = "lvwDevices" Then
                    lvwItem.SubItems.Item(3).Text = strStatus
                Else
                    lvwItem.SubItems.Item(2).Text = strStatus
                End If

            End If

            If (My.Settings.DisplayStyle = DisplayEnum.DISPLAY_DEVICETYPE) Then

                ' Device-type groups sit at LVW_GROUP_OFFSET plus the type, so type 6 uses
                ' LVW_GROUP_OFFSET + 6; a type past the last group, such as &HFF, leaves the row's
                ' group unchanged.
                GroupIndex = LVW_GROUP_OFFSET + ECGArray(bytAddress).DeviceType
                If (GroupIndex < lvwListView.Groups.Count) Then
                    lvwItem.Group = lvwListView.Groups.Item(GroupIndex)
                End If

            End If

        End If

        'Reset Forecolour
        If (ErrorCondition) Then
            ' The colour is set on every call, so a row that recovers from an error returns to
            ' normal text.
            lvwItem.ForeColor = COLOR_ERROR
        Else
            lvwItem.ForeColor = SystemColors.WindowText
        End If

    End Sub

    ''' <summary>
    ''' Groups are added in a fixed order: key "0" for no group, "1" to "16" for the numbered
    ''' groups, errors, reserved, one group per device type from 0 up to the first type
    ''' DeviceTypeText gives no name for, then a fixed entry at LVW_GROUP_OFFSET + 256.
    ''' UpdateListItem picks groups by position, so its indexes depend on this order.
    ''' </summary>
    Private Sub CreateListViewGroups(ByVal lvwControl As ListView)
        'Subroutine to clear the ListView of all Groups and recreate them
        Dim i As Integer
        Dim strGroupName As String
        'Clear the Groups
        lvwControl.Groups.Clear()
        'Fill the ListView with Groups
        'No Group
        lvwControl.Groups.Add((0).ToString, LVG_GROUPNAME_NOGROUP)

        'Individual Groups
        For i = 0 To 15
            strGroupName = "Group " & (i + 1).ToString
            lvwControl.Groups.Add((i + 1).ToString, strGroupName)
        Next

        'Errors
        lvwControl.Groups.Add(LVG_ERRORS.ToString, LVG_GROUPNAME_ERRORS)

        'Reserved
        lvwControl.Groups.Add(LVG_RESERVED.ToString, LVG_GROUPNAME_RESERVED)

        'Device Types
        For i = 0 To 255
            strGroupName = DeviceTypeText(i, 255)
            ' Exit For stops at the first unnamed type, so types after a gap get no group; the 256
            ' entry below is added either way.
            If strGroupName.Length = 0 Then Exit For
            lvwControl.Groups.Add(
                 (LVW_GROUP_OFFSET + i).ToString,
                 "Device Type " & i.ToString & " : " & strGroupName)
        Next

        lvwControl.Groups.Add((LVW_GROUP_OFFSET + 256).ToString, "Device Type " & (256).ToString & " : " & DeviceTypeText(256, 255))

    End Sub

    ''' <summary>
    ''' Select Case takes the first matching case, so ranges are tested in the order listed, and any
    ''' index matching none gets the no-group label. LVW_GROUP_OFFSET + 6 gives "Device Type 6 : "
    ''' followed by DeviceTypeText(6, 255).
    ''' </summary>
    Private Function GetListViewGroupName(ByVal GroupIndex As Integer) As String
        'This function is the inverse of the above
        Dim intAddress As Integer
        Select Case GroupIndex
            Case 0
                Return LVG_GROUPNAME_NOGROUP
            Case 1 To 16
                Return "Group " & GroupIndex.ToString
            Case LVG_ERRORS
                Return LVG_GROUPNAME_ERRORS
            Case LVG_RESERVED
                Return LVG_GROUPNAME_RESERVED
            Case LVW_GROUP_OFFSET To LVW_GROUP_OFFSET + 255
                intAddress = GroupIndex - LVW_GROUP_OFFSET
                Return "Device Type " & intAddress.ToString & " : " & DeviceTypeText(intAddress, 255)
            Case LVW_GROUP_OFFSET + 256
                Return "Device Type " & DeviceCode.DALI_CYVETIA_SWITCH.ToString & " : " & DeviceTypeText(256, 255)
            Case Else
                Return LVG_GROUPNAME_NOGROUP
        End Select

    End Function
#End Region

#Region "Query Data"

#Region "Groups"

    ''' <summary>
    ''' The result has three states: 1 when the chosen group's bit is set, 0 when both group bytes
    ''' are zero, 2 when the device is in other groups but not this one. Both bytes are queried even
    ''' though only one is tested, because the 0 case needs both.
    ''' </summary>
    Private Function GroupMember(ByVal bytAddress As Byte, ByVal bytGroup As Byte) As Integer
        'Function to input a selected group number, and return 1 if bytAddress is a member of that group
        Dim blnResult As Boolean
        Dim byt8LSBGroupsREP As Byte
        Dim bytGroupBit As Byte

        'Query the readable group bytes on the ballast
        '8 LSB groups
        QueryCommand(bytAddress, 192, byt8LSBGroupsREP)
        'Next 8 MSB Groups
        QueryCommand(bytAddress, 193, bytGroupBit)

        'Get appropriate result bit
        If (bytGroup < 8) Then
            'Group is in lower 8 Bits
            blnResult = GetBit(byt8LSBGroupsREP, bytGroup)
        Else
            blnResult = GetBit(bytGroupBit, bytGroup - 8)
        End If

        If blnResult Then
            'If bit is set, ballast is a member of group 
            Return 1
        ElseIf (byt8LSBGroupsREP = 0) And (bytGroupBit = 0) Then
            'If ballast isn't a member of ANY groups, return 0
            Return 0
        Else
            Return 2
        End If

    End Function

    ''' <summary>
    ''' The upper byte is shifted up by 8 bits: upper 1 and lower 128 give 384. Byte times Integer
    ''' is Integer, so the largest mask, 65535, fits.
    ''' </summary>
    Private Function MemberGroups(ByVal bytAddress As Byte) As Integer
        'Return the overall group mask
        Dim bytGroupLower As Byte
        Dim bytGroupUpper As Byte
        QueryCommand(bytAddress, 192, bytGroupLower)
        QueryCommand(bytAddress, 193, bytGroupUpper)
        Return (bytGroupUpper * 256) + bytGroupLower
    End Function

    ''' <summary>
    ''' Builds the same mask from m_Cyvetia's enhanced group queries; readb is passed to both calls,
    ''' but its header is never checked here.
    ''' </summary>
    Private Function MemberGroupsEnhanced(ByVal bytAddress As Byte) As Integer
        'Return the overall group mask
        Dim bytGroupLower As Byte
        Dim bytGroupUpper As Byte
        Dim readb() As Byte = Nothing
        bytGroupLower = m_Cyvetia.QueryEnhancedGroupLower(bytAddress, True, readb)
        bytGroupUpper = m_Cyvetia.QueryEnhancedGroupUpper(bytAddress, True, readb)

        Return (bytGroupUpper * 256) + bytGroupLower
    End Function

#End Region


    ''' <summary>
    ''' Re-queries one address with SetMissing True, then updates its row. Page 3 uses lvwDevices
    ''' and page 5 lvwConfig; on other pages the new ListView has no rows. A return of 4, the
    ''' reserved case in QueryData, leaves the row as it is. Under DISPLAY_NONE the row is found by
    ''' a Tag holding the address as text; otherwise the focused row is updated, so the caller must
    ''' have the row for bytAddress focused.
    ''' </summary>
    Private Sub RefreshListItems(ByVal bytAddress As Byte)
        'Updates ECGArray and UI for one Ballast
        Dim bytReturn As Byte
        Dim lvwItem As ListViewItem
        Dim lvwScan As ListView = New ListView

        If Me.DaliWizard.PageIndex = 3 Then
            lvwScan = Me.lvwDevices
        ElseIf Me.DaliWizard.PageIndex = 5 Then
            lvwScan = Me.lvwConfig
        End If


        bytReturn = QueryData(bytAddress, True)

        If bytReturn = 4 Then
            Exit Sub
        End If

        If My.Settings.DisplayStyle = DisplayEnum.DISPLAY_NONE Then

            For Each lvwItem In lvwScan.Items
                If lvwItem.Tag = bytAddress.ToString Then

                    If bytReturn = 2 Then
                        'Remove item
                        Console.WriteLine("RefreshListItems: Remove")
                        Beep()
                    Else
                        UpdateListItem(lvwScan, lvwItem, bytAddress)
                    End If

                End If
            Next

        Else

            lvwItem = lvwScan.FocusedItem

            If bytReturn = 2 Then
                'Remove item
                Console.WriteLine("RefreshListItems: Remove")
                Beep()
            Else
                UpdateListItem(lvwScan, lvwItem, bytAddress)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Any page other than 5 uses lvwDevices. Items and groups are cleared, then a row is added for
    ''' each address 0 to 63 whose QueryResult is not NOTFOUND; SuspendLayout and ResumeLayout stop
    ''' a redraw per row.
    ''' </summary>
    Private Sub RefreshListView()
        'Subroutine to clear the ListView then step through result array, adding all that were found
        Dim I As Integer
        Dim lvwScan As ListView = New ListView

        If Me.DaliWizard.PageIndex <> 5 Then
            lvwScan = Me.lvwDevices
        ElseIf Me.DaliWizard.PageIndex = 5 Then
            lvwScan = Me.lvwConfig
        End If

        lvwScan.SuspendLayout()
        lvwScan.Items.Clear()
        lvwScan.Groups.Clear()
        For I = 0 To 63
            If Not ECGArray(I).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND Then
                CreateListItem(lvwScan, I)
            End If
        Next
        lvwScan.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Enhanced counterpart reading ECDArray: page 6 fills lvwConfigEnhanced and every other page
    ''' lvwDevicesEnhanced.
    ''' </summary>
    Private Sub RefreshListViewEnhanced()
        'Subroutine to clear the ListView then step through result array, adding all that were found
        Dim I As Integer
        Dim lvwScan As ListView = New ListView

        If Me.DaliWizard.PageIndex = 6 Then
            lvwScan = Me.lvwConfigEnhanced
        Else
            lvwScan = Me.lvwDevicesEnhanced

        End If

        lvwScan.SuspendLayout()
        lvwScan.Items.Clear()
        lvwScan.Groups.Clear()
        For I = 0 To 63
            If Not ECDArray(I).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND Then
                CreateListItemEnhanced(lvwScan, I)
            End If
        Next
        lvwScan.ResumeLayout()
    End Sub


    ''' <summary>
    ''' Rebuilds both enhanced list views from ECDArray, so the config and device pages match
    ''' whichever page is showing.
    ''' </summary>
    Private Sub RefreshBothEnhancedViews()
        'Subroutine to clear both ListViews for Devices then step through result array, adding all that were found
        Dim I As Integer
        Dim lvwScan As ListView = New ListView

        lvwScan = Me.lvwConfigEnhanced
        lvwScan.SuspendLayout()
        lvwScan.Items.Clear()
        lvwScan.Groups.Clear()
        For I = 0 To 63
            If Not ECDArray(I).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND Then
                CreateListItemEnhanced(lvwScan, I)
            End If
        Next
        lvwScan.ResumeLayout()

        lvwScan = Me.lvwDevicesEnhanced
        lvwScan.SuspendLayout()
        lvwScan.Items.Clear()
        lvwScan.Groups.Clear()
        For I = 0 To 63
            If Not ECDArray(I).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND Then
                CreateListItemEnhanced(lvwScan, I)
            End If
        Next
        lvwScan.ResumeLayout()
    End Sub
#End Region


#Region "Form events"
    ''' <summary>
    ''' Seeds frmScan from the stored range and settings, shows it modally and, if accepted, writes
    ''' the choices back. True tells the caller to go on with the scan; False means the user
    ''' cancelled. Standard and enhanced scans keep separate end addresses and display styles but
    ''' share the start address.
    ''' </summary>
    Private Function StartScan() As Boolean
        'Function serves to display ScanOptions form and invoke scan using parameters selected by user
        Dim frmScanO As New frmScan

        frmScanO.ScanEnhanced = m_Enhanced

        If Not m_Enhanced Then
            frmScanO.nudEndAddress.Value = m_ScanEndAddress
            frmScanO.DisplayStyle = My.Settings.DisplayStyle
        Else
            frmScanO.nudEndAddress.Value = m_ScanEnhancedEndAddress
            frmScanO.DisplayStyle = My.Settings.DisplayStyleEnhanced
            frmScanO.ShowGroups = My.Settings.ScanECDGroups
        End If

        frmScanO.nudStartAddress.Value = m_ScanStartAddress

        ' "Scan all" is preselected only for the full range 0 to 63; any other range selects the
        ' range option.
        If (m_ScanStartAddress = 0 And frmScanO.nudEndAddress.Value = 63) Then
            frmScanO.optScanAll.Checked = True
        Else
            frmScanO.optScanRange.Checked = True
        End If

        If Not m_Enhanced Then
            frmScanO.chkFastscan.Checked = My.Settings.FastScan
            frmScanO.chkFastscan.Enabled = True
        Else
            frmScanO.chkFastscan.Checked = False
            frmScanO.chkFastscan.Enabled = False
        End If

        frmScanO.chkSerialNum.Checked = My.Settings.QuerySerialNum

        If Not frmScanO.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then

            ' A reversed range is narrowed rather than rejected: start 10 and end 5 becomes 10 to
            ' 10, a single address.
            If (frmScanO.nudEndAddress.Value < frmScanO.nudStartAddress.Value) Then
                frmScanO.nudEndAddress.Value = frmScanO.nudStartAddress.Value
            End If

            My.Settings.FastScan = frmScanO.chkFastscan.Checked

            If Not m_Enhanced Then
                m_ScanEndAddress = frmScanO.nudEndAddress.Value
                SetDisplayStyle(CType(frmScanO.DisplayStyle, DisplayEnum))
            Else
                m_ScanEnhancedEndAddress = frmScanO.nudEndAddress.Value
                SetDisplayStyleEnhanced(CType(frmScanO.DisplayStyle, DisplayEnum))
            End If

            m_ScanStartAddress = frmScanO.nudStartAddress.Value

            mnuControlFastScan.Checked = My.Settings.FastScan
            My.Settings.QuerySerialNum = frmScanO.chkSerialNum.Checked
            My.Settings.ScanECDGroups = frmScanO.ShowGroups

            ' QueryDataEnhanced reads m_ScanExtendedVersion to decide whether it reads extended
            ' versions.
            m_ScanExtendedVersion = frmScanO.ExtendedVersion

            m_ScanWasFastScan = My.Settings.FastScan

            If (frmScanO.ClearList) Then
                If (m_Enhanced) Then
                    Me.lvwDevicesEnhanced.Items.Clear()
                    Me.lvwDevicesEnhanced.Groups.Clear()
                    ' A failure in ResetECDList is ignored, so the list view is still cleared.
                    Try
                        m_DALILine.ResetECDList()
                    Catch
                    End Try

                Else
                    Me.lvwDevices.Items.Clear()
                    Me.lvwDevices.Groups.Clear()
                End If
            End If

        Else    'Dialog cancelled
            ' Cancel calls m_Cyvetia.InhibitReset before returning False; the dialog is disposed
            ' on both paths.
            m_Cyvetia.InhibitReset()
            frmScanO.Dispose()
            Return False
        End If

        frmScanO.Dispose()
        Return True

    End Function

#End Region


#Region "Page7 - Find ECG"

#Region "Numeric Text Box"
    Private Sub txtSerialNum_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtSerialNum.GotFocus
        ' Selecting the whole text on focus lets a newly typed serial replace the old one.
        If txtSerialNum.Text.Length > 0 Then
            txtSerialNum.SelectAll()
        End If
    End Sub

    Private Sub txtSerialNum_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtSerialNum.KeyPress
        'Enter starts the search
        If e.KeyChar = ControlChars.Cr Then
            ' Enter presses the find button; Handled keeps the TextBox from processing the key
            ' itself.
            butFindSerialNum.PerformClick()
            e.Handled = True
        End If
    End Sub

    Private Sub txtSerialNum_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtSerialNum.LostFocus
        txtSerialNum.SelectAll()
    End Sub

    Private Sub txtSerialNum_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSerialNum.TextChanged
    End Sub
#End Region

    ''' <summary>
    ''' Fixed serials for addresses 0 to 5; any other address returns 0, the default of an
    ''' unassigned UInt32.
    ''' </summary>
    Private Function DemoSerialNum(ByVal bytAddress As Byte) As UInt32
        Dim u32SerialNum As UInt32
        Select Case bytAddress
            Case 0
                u32SerialNum = &H3BEE214B
            Case 1
                u32SerialNum = &H3BEE2167
            Case 2
                u32SerialNum = &H3BF0E066
            Case 3
                u32SerialNum = &H3BF0E017
            Case 4
                u32SerialNum = &H3BD2F83B
            Case 5
                u32SerialNum = &H3BCD8112
        End Select
        Return u32SerialNum
    End Function

#End Region

#Region "Advanced Conf"
    Private Sub butAdvanced_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butAdvanced.Click
        Dim bytAddress As Byte

        Try
            ' The address comes from the Tag of the focused row in lvwConfig. With no focused row,
            ' or a Tag that isn't a byte, the exception is swallowed and no dialog opens.
            bytAddress = Convert.ToByte(lvwConfig.FocusedItem.Tag)

            OpenAdvanced(0, bytAddress)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' All three fields are parsed as bytes before anything is sent, so one empty, non-numeric or
    ''' over-255 field shows the error message and sends nothing. The cursor is reset after Dispose
    ''' on every path.
    ''' </summary>
    Private Sub OpenAdvanced(ByVal AddrType As Byte, ByVal bytAddress As Byte)
        Dim DTR As Byte = 0
        Dim DTR1 As Byte = 0
        Dim DTR2 As Byte = 0

        Dim dlgMAdv As New frmMDali

        If dlgMAdv.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Try
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                'Data entered by user
                DTR = Convert.ToByte(dlgMAdv.txtDTR.Text)
                DTR1 = Convert.ToByte(dlgMAdv.txtDTR1.Text)
                DTR2 = Convert.ToByte(dlgMAdv.txtDTR2.Text)

                'Send advanced command(s)
                SendAdvancedCommand(bytAddress, DTR, DTR1, DTR2)


            Catch ex As Exception
                Dim strError As String
                strError = "Invalid data for Advanced command"
                System.Windows.Forms.MessageBox.Show(strError, "Advanced")
            End Try
        End If

        dlgMAdv.Dispose()

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' The three registers are loaded with DaliSend calls whose first argument is 3, then command
    ''' 221 goes to bytAddress with first argument 2. The order matters: the registers must hold
    ''' their values before the command that uses them. Returns 0 when DaliSend doesn't return 1.
    ''' </summary>
    Private Function SendAdvancedCommand(ByVal bytAddress As Byte, ByVal DTR As Byte, ByVal DTR1 As Byte, ByVal DTR2 As Byte) As Byte
        Dim aryReadBuffer() As Byte = Nothing
        Dim bytResponse As Byte

        'DTR
        DaliSend(3, 163, True, DTR, aryReadBuffer, False)
        'DTR1
        DaliSend(3, 195, True, DTR1, aryReadBuffer, False)
        'DTR2
        DaliSend(3, 197, True, DTR2, aryReadBuffer, False)

        'Send the Advanced command
        If DaliSend(2, bytAddress, False, 221, aryReadBuffer, False) = 1 Then
            ' Element 0 of the buffer is the header that QueryData decodes, so the answered byte
            ' is element 1.
            bytResponse = aryReadBuffer(1)
        End If

        Return bytResponse

    End Function

    'Advanced form for switch
    Private Sub OpenAdvancedSwitch(ByVal AddrType As Byte, ByVal bytAddress As Byte)
        Dim byteProfileNo As Byte = 0
        Dim byteTargetAddress As Byte = 0
        Dim byteTarget As Byte = 0
        Dim byteLED As Byte

        byteLED = 0

        Dim dlgAdv As frmSwitch = New frmSwitch

        If dlgAdv.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Try

                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                'Data returned from form
                byteProfileNo = dlgAdv.cboProfile.SelectedIndex
                byteTargetAddress = TargetAddress(dlgAdv.cboTarget.SelectedIndex)
                byteTarget = dlgAdv.cboTarget.SelectedIndex
                byteLED = dlgAdv.cboLED.SelectedIndex

                'Send advanced command(s)
                SendAdvancedCommand(bytAddress, byteProfileNo, 0, 199)

            Catch ex As Exception
                Dim strError As String
                strError = "Invalid data for Advanced Switch command"
                System.Windows.Forms.MessageBox.Show(strError, "Advanced Switch")
            End Try
        End If

        dlgAdv.Dispose()

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Index 0 maps to 255. Any other index is doubled and masked with 129; doubling clears bit 0,
    ''' so the result is 128 when bit 6 of the index is set and 0 otherwise. Index 64 gives 128;
    ''' index 5 gives 10 And 129 = 0. Byte times Integer is Integer, so doubling 200 doesn't
    ''' overflow.
    ''' </summary>
    Private Function TargetAddress(ByVal TargetIndex As Byte) As Byte
        'Added v2.10.12
        If TargetIndex = 0 Then
            Return 255
        Else
            Return ((TargetIndex * 2) And 129)

        End If
    End Function

#End Region


    ''' <summary>
    ''' Every method here reads slots without a Nothing check, so this must run before any scan or
    ''' refresh; calling it again discards all stored device data.
    ''' </summary>
    Private Sub CreateECGArray()

        Dim bytAddress As Integer
        For bytAddress = 0 To 63
            ECGArray(bytAddress) = New clsECG
        Next

    End Sub

    ''' <summary>
    ''' ECDArray counterpart, also filled with clsECG objects.
    ''' </summary>
    Private Sub CreateEDGArray()

        Dim bytAddress As Integer
        For bytAddress = 0 To 63
            ECDArray(bytAddress) = New clsECG
        Next

    End Sub

    Private Sub LoadECGFromFile()
        'Look at the ECG status for each address and load parameters

        Dim bytAddress As Integer

        ' PrimeInternalECG runs for all 64 addresses whatever their stored QueryResult; any
        ' filtering is up to that routine.
        For bytAddress = 0 To 63

            PrimeInternalECG(bytAddress)

        Next

    End Sub

    Private Sub LoadECDFromFile()
        'Look at the ECG status for each address and load parameters

        Dim bytAddress As Integer

        ' ECDArray counterpart, one PrimeInternalECD call per address 0 to 63.
        For bytAddress = 0 To 63

            PrimeInternalECD(bytAddress)

        Next

    End Sub

    Private Sub MergeECGFromFile()
        'Look at the ECG status for each address and load parameters

        Dim bytAddress As Integer

        ' Unlike the scan refreshes, no NOTFOUND slot is skipped here; MergeInternalECG gets every
        ' address.
        For bytAddress = 0 To 63

            MergeInternalECG(bytAddress)

        Next

    End Sub

    Private Sub MergeECDFromFile()
        'Look at the ECG status for each address and load parameters

        Dim bytAddress As Integer

        ' ECDArray counterpart, one MergeInternalECD call per address.
        For bytAddress = 0 To 63

            MergeInternalECD(bytAddress)

        Next

    End Sub

    ''' <summary>
    ''' One query decides the result code; when a device answers, further queries fill the fields.
    ''' Then all seven fields are written to ECGArray(bytAddress) and SetECG is called. The only
    ''' early exit is a failed device-type query, which returns 3 and leaves the slot unchanged.
    ''' </summary>
    Private Function QueryData(ByVal bytAddress As Byte, Optional ByVal SetMissing As Boolean = False) As Byte
        'Query the ballast and store the results in ECGArray
        Dim uintSerialNum As UInt32
        'Try Query, return readback, if failed, flag missing

        Dim ResponseType As Byte
        ' These defaults are stored for every field not read on the path taken; fast scan, for
        ' example, stores Version, Status and Status2 as &HFF and Groups as 0.
        Dim bytDeviceType As Byte = &HFF
        Dim bytStatus As Byte = &HFF
        Dim Status2 As Byte = &HFF
        Dim bytVersion As Byte = &HFF
        Dim GroupMask As Integer = 0

        Dim Retries As Integer
        Dim aryReadBuffer() As Byte = Nothing

1:      'Query version
        ' Label 1 is where retries jump back to.
        ResponseType = DaliSend(2, bytAddress, False, 145, aryReadBuffer, False)
        ' No buffer gives 3 and a zero header gives 6; otherwise the low two bits decide. &H51,
        ' the header VerifyTransaction calls SCI_DATA, gives 1 (answered), and &H53 gives 3.
        If IsNothing(aryReadBuffer) Then
            ResponseType = 3
        ElseIf aryReadBuffer(0) = 0 Then
            ResponseType = 6
        Else
            ResponseType = CByte(aryReadBuffer(0) And &H3)
        End If

        Select Case ResponseType

            ' Case 0 does nothing here, so QueryResult 0 is stored with the default fields.
            Case 0


            Case 1

                'Query Device Type
                If Not QueryCommand(bytAddress, 153, bytDeviceType) = 1 Then

                    'Something's gone wrong
                    Return 3

                Else
                    If bytDeviceType = &HFF Then
                        Console.WriteLine("Bang")
                    End If


                    If (My.Settings.FastScan) Then
                        'Don't query version or other parameters    

                    Else

                        QueryCommand(bytAddress, 151, bytVersion)

                        ' Versions above 2 are stored as 0.
                        If (bytVersion > 2) Then
                            bytVersion = 0
                        End If

                        'Query DALI status

                        QueryCommand(bytAddress, 144, bytStatus)

                        ' Only device type 1 reads Status2, through extended query 252; other
                        ' types keep &HFF.
                        If bytDeviceType = 1 Then

                            'Query DA and DS
                            Status2 = ExtendedQuery(bytAddress, bytDeviceType, 252)

                        End If

                        'Query Group Members
                        GroupMask = MemberGroups(bytAddress)

                    End If

                    'Query Serial Number
                    If My.Settings.QuerySerialNum And Not SetMissing Then

                        ' Without QuerySerialNum, or on a SetMissing refresh, the stored serial is
                        ' kept so a refresh doesn't wipe it.
                        uintSerialNum = ReadSerialNum(bytAddress, 1)

                    Else
                        uintSerialNum = ECGArray(bytAddress).SerialNumber

                    End If

                End If

            ' A reserved slot becomes 4. With SetMissing it becomes 5 and the previous fields are
            ' copied back, so the slot keeps its data while marked missing. Otherwise it stays 2
            ' with default fields.
            Case 2

                '2 Error
                If ECGArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_RESERVED Then
                    'Reserved
                    ResponseType = 4

                ElseIf SetMissing Then
                    'If device non reserved and failed reply for short query
                    ResponseType = 5
                    bytDeviceType = ECGArray(bytAddress).DeviceType
                    bytVersion = ECGArray(bytAddress).Version
                    bytStatus = ECGArray(bytAddress).Status
                    Status2 = ECGArray(bytAddress).Status2
                    GroupMask = ECGArray(bytAddress).Groups
                    uintSerialNum = ECGArray(bytAddress).SerialNumber

                End If

            Case 3
                'Comms Error
                'Retry
                Retries += 1
                ' Retries is shared by cases 3 and 6 and never reset, so at most three sends are
                ' made. After the third failure Retries is 3, the jump is skipped, and 3 or 6 is
                ' stored with default fields. A reply on the second or third send goes through
                ' case 1 as usual.
                System.Threading.Thread.Sleep(DALI_DELAY)
                If Retries < 3 Then
                    GoTo 1
                End If

            Case 6
                'No reply to Query Version command
                Retries += 1
                System.Threading.Thread.Sleep(DALI_DELAY)
                If Retries < 3 Then
                    GoTo 1
                End If

        End Select

        ' The stores come after the Select, so every path reaching here overwrites all seven
        ' fields, including a fall-through case 0 or a reserved 4.
        ECGArray(bytAddress).QueryResult = ResponseType
        ECGArray(bytAddress).DeviceType = bytDeviceType
        ECGArray(bytAddress).Version = bytVersion
        ECGArray(bytAddress).Status = bytStatus
        ECGArray(bytAddress).Status2 = Status2
        ECGArray(bytAddress).Groups = GroupMask
        ECGArray(bytAddress).SerialNumber = uintSerialNum

        SetECG(bytAddress)

        Return ResponseType

    End Function

    ''' <summary>
    ''' The enhanced twin of QueryData: queries one enhanced device through m_Cyvetia, stores what it
    ''' reports in ECDArray and calls SetECD. Returns a clsECG.ResultEnum value: RESULT_FOUND for a
    ''' device that answers; RESULT_NOTFOUND for none, or with SetMissing RESULT_MISSING, keeping the
    ''' slot's data (RESULT_RESERVED for a reserved slot); RESULT_ERROR for colliding answers and
    ''' RESULT_COMMS_ERROR for no reply, each after three tries; RESULT_NOVALID, leaving the slot
    ''' untouched, when the device answers but its type can't be read.
    ''' </summary>
    Private Function QueryDataEnhanced(ByVal bytAddress As Byte, Optional ByVal SetMissing As Boolean = False) As Byte
        Dim Slot As clsECG = ECDArray(bytAddress)
        Dim Reply() As Byte = Nothing
        Dim Result As Byte
        Dim Retries As Integer
        Dim bytHigh, bytLow As Byte

        Do
            ' Only ERROR and COMMS_ERROR are retried, at most three sends; DALI_DELAY is slept
            ' even after the last failed try.
            Reply = m_Cyvetia.QueryBallastExtended(bytAddress, True)
            ' A zero header is no reply; otherwise its low two bits are the status, as in QueryData.
            If Reply(0) = 0 Then Result = clsECG.ResultEnum.RESULT_COMMS_ERROR Else Result = CByte(Reply(0) And 3)
            If Result <> clsECG.ResultEnum.RESULT_ERROR And Result <> clsECG.ResultEnum.RESULT_COMMS_ERROR Then Exit Do
            Retries += 1
            System.Threading.Thread.Sleep(DALI_DELAY)
        Loop While Retries < 3

        If Result = clsECG.ResultEnum.RESULT_FOUND Then
            ' Each m_Cyvetia call overwrites Reply, so the next check reads the device-type
            ' reply's header, not the first query's. Returning there skips the QueryResult store
            ' and SetECD.
            Dim bytDeviceType As Byte = m_Cyvetia.QueryEnhancedDeviceType(bytAddress, True, Reply)
            If (Reply(0) And 3) <> 1 Then Return clsECG.ResultEnum.RESULT_NOVALID
            Slot.DeviceType = bytDeviceType
            ' Fast scan reads the type, serial number, switches and slave type only.
            If Not My.Settings.FastScan Then
                Slot.Version = m_Cyvetia.QueryEnhancedVersionNumber(bytAddress, True, Reply)
                Slot.Status = m_Cyvetia.QueryStatus(bytAddress)
                Slot.Groups = MemberGroupsEnhanced(bytAddress)
                ' The firmware version is stored as its high and low byte, as PrimeECDObject reads it.
                m_Cyvetia.GetVersion(bytAddress, bytLow, bytHigh)
                Slot.Firmware = bytHigh
                Slot.Firmware2 = bytLow
                ' High byte 2 and low byte 5 give 2 * 256 + 5 = 517.
                Slot.VersionNumber = CShort(bytHigh) * 256 + bytLow
                If m_ScanExtendedVersion Then Slot.ExtendedVersion = m_Cyvetia.GetVersionExtended(bytAddress)
                ' ScanECDGroups comes from the scan dialog's ShowGroups in StartScan.
                If My.Settings.ScanECDGroups Then
                    m_Cyvetia.SensorTargetsRead(bytAddress, 0, True, Slot.EnhancedGroups(0), Slot.EnhancedGroups(1), Slot.EnhancedGroups(2), Slot.EnhancedGroups(3))
                End If
            End If
            If My.Settings.QuerySerialNum And Not SetMissing Then Slot.SerialNumber = m_Cyvetia.GetEnhancedSerialNumber(bytAddress)
            ' Switch count and slave type are read on every found device, fast scan included.
            Slot.SwitchCount = m_Cyvetia.QuerySwitchCount(bytAddress, True, Reply)
            Slot.SlaveType = CByte(m_Cyvetia.QueryEnhancedSlaveType(bytAddress, Reply))
        ElseIf Result = clsECG.ResultEnum.RESULT_NOTFOUND And Slot.QueryResult = clsECG.ResultEnum.RESULT_RESERVED Then
            Result = clsECG.ResultEnum.RESULT_RESERVED
        ElseIf Result = clsECG.ResultEnum.RESULT_NOTFOUND And SetMissing Then
            Result = clsECG.ResultEnum.RESULT_MISSING
        Else
            ' Nothing usable answered: the slot holds no device.
            Slot.DeviceType = &HFF
            Slot.Version = &HFF
            Slot.Status = &HFF
            Slot.Groups = 0
            Slot.SerialNumber = 0
        End If
        Slot.QueryResult = Result

        SetECD(bytAddress)

        Return Result

    End Function

    ''' <summary>
    ''' Returns True only when byte 0 is &amp;H50 to &amp;H53 and byte 1 is 1, 2 or 3. {&amp;H51, 0}
    ''' sets SCI_DATA and RESULT_NO_REPLY and returns False. A Nothing or one-byte array throws at
    ''' the index and is reported as SCI_NO_RESPONSE with RESULT_RECEIVE_ERROR.
    ''' </summary>
    Private Function VerifyTransaction(ByRef bytData() As Byte, ByRef SCIHeader As clsECG.SCI_HEADER, ByRef SCIError As clsECG.SCI_ERROR) As Boolean
        'Function to check the data returned from a query is DALI
        Dim TransOk As Boolean = True

        Try

            Select Case bytData(0)

                Case &H50    'SCI_OK
                    SCIHeader = clsECG.SCI_HEADER.SCI_OK

                Case &H51    'SCI_DATA
                    SCIHeader = clsECG.SCI_HEADER.SCI_DATA

                Case &H52    'SCI_NO
                    SCIHeader = clsECG.SCI_HEADER.SCI_NO

                Case &H53    'SCI_ERROR
                    SCIHeader = clsECG.SCI_HEADER.SCI_ERROR

                Case Else

                    SCIHeader = clsECG.SCI_HEADER.SCI_NO_RESPONSE
                    TransOk = False

            End Select

            Select Case bytData(1)

                Case &H1    'SCI_CRC
                    SCIError = clsECG.SCI_ERROR.RESULT_CRC

                Case &H2    'SCI_BUS_SHORT;
                    SCIError = clsECG.SCI_ERROR.RESULT_BUS_SHORT

                Case &H3    'SCI_RECEIVE_ERROR;
                    SCIError = clsECG.SCI_ERROR.RESULT_RECEIVE_ERROR
                Case Else
                    SCIError = clsECG.SCI_ERROR.RESULT_NO_REPLY
                    TransOk = False

            End Select

        Catch ex As Exception
            SCIHeader = clsECG.SCI_HEADER.SCI_NO_RESPONSE
            SCIError = clsECG.SCI_ERROR.RESULT_RECEIVE_ERROR
            TransOk = False
        End Try

        Return TransOk

    End Function

    Private Sub MoveData(ByVal bytFrom As Byte, ByVal bytTo As Byte)

        ' With 64 slots, addresses 0 to 63 pass and 64 or above returns with nothing moved.
        If (bytFrom >= ECGArray.Length) Or (bytTo >= ECGArray.Length) Then
            Exit Sub
        End If

        ' All seven fields are copied before ClearData touches the source slot; SetECG then sees
        ' the target with its new data.
        ECGArray(bytTo).QueryResult = ECGArray(bytFrom).QueryResult
        ECGArray(bytTo).DeviceType = ECGArray(bytFrom).DeviceType
        ECGArray(bytTo).Version = ECGArray(bytFrom).Version
        ECGArray(bytTo).Status = ECGArray(bytFrom).Status
        ECGArray(bytTo).Status2 = ECGArray(bytFrom).Status2
        ECGArray(bytTo).Groups = ECGArray(bytFrom).Groups
        ECGArray(bytTo).SerialNumber = ECGArray(bytFrom).SerialNumber

        'Remove BytFrom

        ClearData(bytFrom)

        'Add the ECG to the CYVETIA Layer

        SetECG(bytTo)

    End Sub

    Private Sub MoveDataEnhanced(ByVal bytFrom As Byte, ByVal bytTo As Byte)

        ' Same move as MoveData, but bounds, copy, clear and SetECD all use ECDArray.
        If (bytFrom >= ECDArray.Length) Or (bytTo >= ECDArray.Length) Then
            Exit Sub
        End If

        ECDArray(bytTo).QueryResult = ECDArray(bytFrom).QueryResult
        ECDArray(bytTo).DeviceType = ECDArray(bytFrom).DeviceType
        ECDArray(bytTo).Version = ECDArray(bytFrom).Version
        ECDArray(bytTo).Status = ECDArray(bytFrom).Status
        ECDArray(bytTo).Status2 = ECDArray(bytFrom).Status2
        ECDArray(bytTo).Groups = ECDArray(bytFrom).Groups
        ECDArray(bytTo).SerialNumber = ECDArray(bytFrom).SerialNumber

        'Remove BytFrom

        ClearDataEnhanced(bytFrom)

        'Add the ECD to the CYVETIA Layer

        SetECD(bytTo)

    End Sub


    ''' <summary>
    ''' Re-queries only slots not marked NOTFOUND, so only addresses an earlier scan found, reserved
    ''' or flagged are touched. Page 3 uses pbScan and page 5 pbConfig; on other pages a ProgressBar
    ''' that isn't on the form takes the updates. Results are dropped; callers read ECGArray
    ''' afterward.
    ''' </summary>
    Private Sub RefreshData(Optional ByVal SetMissing As Boolean = False)
        'Query all data
        Dim bytAddress As Integer
        Dim bytResult As Byte
        Dim pb As New ProgressBar

        If Me.DaliWizard.PageIndex = 3 Then
            pb = Me.pbScan
        ElseIf Me.DaliWizard.PageIndex = 5 Then
            pb = Me.pbConfig
        End If

        pb.Maximum = 64

        For bytAddress = 0 To 63

            ' Value runs 1 to 64 against Maximum 64 and is reset to 0 after the loop.
            pb.Value = bytAddress + 1

            If Not ECGArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND Then
                bytResult = QueryData(bytAddress, SetMissing)
            End If

        Next

        pb.Value = 0
        SoundInst.PlaySoundFile("notify.wav")

    End Sub


    ''' <summary>
    ''' Only page 6 shows progress, on pbScan; every other page updates an off-form bar. Slots are
    ''' filtered on ECDArray, as in RefreshData.
    ''' </summary>
    Private Sub RefreshDataEnhanced(Optional ByVal SetMissing As Boolean = False)
        'Query all data
        Dim bytAddress As Integer
        Dim bytResult As Byte
        Dim pb As New ProgressBar

        If Me.DaliWizard.PageIndex = 6 Then pb = Me.pbScan

        pb.Maximum = 64

        For bytAddress = 0 To 63

            pb.Value = bytAddress + 1

            If Not ECDArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND Then
                bytResult = QueryDataEnhanced(bytAddress, SetMissing)
            End If

        Next

        pb.Value = 0
        SoundInst.PlaySoundFile("notify.wav")

    End Sub

    ''' <summary>
    ''' Defaults to lvwDevices when the page is neither 3 nor 5. Each row, selected or not, adds one
    ''' to the bar's current Value, and ProgressBar rejects a Value above Maximum 64, so this relies
    ''' on one row per address. Tag holds the address and is converted to the array index.
    ''' </summary>
    Private Sub RefreshSelectedData(Optional ByVal SetMissing As Boolean = False)
        'Query for data for all selected addresses
        Dim lvwItem As ListViewItem
        Dim lvwScan As ListView = Me.lvwDevices
        Dim bytAddress As Integer
        Dim bytResult As Byte
        Dim pb As New ProgressBar

        If Me.DaliWizard.PageIndex = 3 Then
            lvwScan = Me.lvwDevices
            pb = Me.pbScan
        ElseIf Me.DaliWizard.PageIndex = 5 Then
            lvwScan = Me.lvwConfig
            pb = Me.pbConfig
        End If


        pb.Maximum = 64

        For Each lvwItem In lvwScan.Items

            pb.Value = pb.Value + 1

            If lvwItem.Selected Then
                bytAddress = CInt(lvwItem.Tag)

                If Not ECGArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND Then
                    bytResult = QueryData(bytAddress, SetMissing)
                End If


            End If

        Next

        pb.Value = 0
        SoundInst.PlaySoundFile("notify.wav")

    End Sub

    ''' <summary>
    ''' Always uses lvwDevicesEnhanced and pbScanEnhanced, whatever page is showing, and re-queries
    ''' selected rows whose ECDArray slot isn't NOTFOUND.
    ''' </summary>
    Private Sub RefreshSelectedDataEnhanced(Optional ByVal SetMissing As Boolean = False)
        'Query for data for all selected addresses
        Dim lvwItem As ListViewItem
        Dim lvwScan As ListView
        Dim bytAddress As Integer
        Dim bytResult As Byte
        Dim pb As New ProgressBar

        lvwScan = Me.lvwDevicesEnhanced
        pb = Me.pbScanEnhanced

        pb.Maximum = 64

        For Each lvwItem In lvwScan.Items

            pb.Value = pb.Value + 1

            If lvwItem.Selected Then
                bytAddress = CInt(lvwItem.Tag)

                If Not ECDArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND Then
                    bytResult = QueryDataEnhanced(bytAddress, SetMissing)
                End If


            End If

        Next

        pb.Value = 0
        SoundInst.PlaySoundFile("notify.wav")

    End Sub

End Class
