' Sends DALI configuration and scene commands to the bus and reads device settings back into the
' configuration tabs, and runs the wizard page that reorders device short addresses. Every send
' goes through DaliSend, whose last array argument receives the reply; a reply counts only when it
' is three bytes long, with the value at index 1. The send routines share one target rule from
' cboAddrType: index 0 is broadcast, index 1 is each selected lvwConfig row (its Tag holds the
' short address), and later entries are groups. The addressing page keeps its state in
' m_TargetAddress, m_SwapAddress, m_Direction and m_TotalAddresses. Its buttons, radio options and
' tmrTarget all change that state and all step the swap address through ChangeSwapAddress.
Option Strict Off
Option Explicit On

Imports System.Security.Permissions
Imports DaliWizard.RenleLio
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports DaliComm

Partial Public Class frmMain
    Inherits Form

#Region "Send Commands"

    ''' <summary>
    ''' Stores a setting on the chosen targets in two frames: a value frame, then bytStoreCommand.
    ''' The value frame is either bytLevel sent as special frame 163 or, when UseCurrent is set,
    ''' command 33. The wait cursor is set here and reset at the end, whichever branch runs.
    ''' </summary>
    Private Sub StoreConfiguration(bytStoreCommand As Byte, bytLevel As Byte, Optional UseCurrent As Boolean = False)
        Dim bytAddress As Byte
        Dim bytData() As Byte = Nothing
        Dim objDevice As ListViewItem

        Cursor.Current = Cursors.WaitCursor
        '
        Select Case cboAddrType.SelectedIndex
            '
            Case 0 'Broadcast
                If UseCurrent Then
                    DaliSend(0, 0, False, 33, bytData, False)
                Else
                    DaliSend(3, 163, True, bytLevel, bytData, False)
                End If
                ' The value frame has to go out before the store command, so changing the order
                ' here would make the store use a stale value.
                DaliSend(0, 0, False, bytStoreCommand, bytData, False)
            '
            Case 1 'Individual
                ' In individual mode an empty selection only shows a warning, and nothing is sent
                ' to the bus.
                If lvwConfig.SelectedItems.Count = 0 Then
                    Dim pmt As String = "No devices have been selected." & vbCrLf _
                                      & "Select the devices to control in the DALI Devices list and then click the command button."
                    MsgBox(pmt, vbExclamation)
                Else
                    Cursor.Current = Cursors.WaitCursor
                    For Each objDevice In lvwConfig.SelectedItems
                        ' A Tag that cannot be converted, or that lies outside 0 to 255, raises an
                        ' exception here and ends the loop partway through.
                        bytAddress = Convert.ToByte(objDevice.Tag)
                        If UseCurrent Then
                            DaliSend(0, 0, False, 33, bytData, False)
                        Else
                            ' The value frame is sent again for each device, so each device's
                            ' store command comes right after its own value.
                            DaliSend(3, 163, True, bytLevel, bytData, False)
                        End If
                        DaliSend(2, bytAddress, False, bytStoreCommand, bytData, False)
                    Next
                    Cursor.Current = Cursors.Default
                End If
            '
            Case Else 'Groups 0 to 15
                ' Group entries come after the two fixed entries, so index 2 gives group 0 and
                ' index 17 gives group 15.
                bytAddress = cboAddrType.SelectedIndex - 2
                If UseCurrent Then
                    DaliSend(0, 0, False, 33, bytData, False)
                Else
                    DaliSend(3, 163, True, bytLevel, bytData, False)
                End If
                DaliSend(1, bytAddress, False, bytStoreCommand, bytData, False)
        End Select
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Stores an extended, device-type-specific setting. Three frames go out per target: bytLevel
    ''' as frame 163, DeviceType as frame 193, then bytStoreCommand with the UseDT8 flag. DeviceType
    ''' defaults to 1 when the caller leaves it out.
    ''' </summary>
    Private Sub StoreExtendedConfiguration(bytStoreCommand As Byte, bytLevel As Byte, Optional DeviceType As Byte = 1)
        Dim bytAddress As Byte
        Dim bytData() As Byte = Nothing
        Dim objDevice As ListViewItem

        Dim UseDT8 As Boolean = False
        Cursor.Current = Cursors.WaitCursor
        '
        Select Case DeviceType
            ' UseDT8 is set for every command to device type 1, but for device type 7 only for
            ' commands 224 to 239. For example, type 7 with command 230 sets it and type 7 with
            ' command 240 does not. Every other type leaves it False.
            Case 1
                UseDT8 = True
            Case 7
                If (bytStoreCommand >= 224) And (bytStoreCommand <= 239) Then UseDT8 = True
        End Select
        '
        Select Case cboAddrType.SelectedIndex
            '
            Case 0 'Broadcast
                ' The 193 frame sits between the level frame and the store command, so the store
                ' is sent right after the device type is given.
                DaliSend(3, 163, True, bytLevel, bytData, False)
                DaliSend(3, 193, False, DeviceType, bytData, False)
                DaliSend(0, 0, False, bytStoreCommand, bytData, UseDT8)
            '
            Case 1 'Individual
                If lvwConfig.SelectedItems.Count = 0 Then
                    Dim pmt As String = "No devices have been selected." & vbCrLf _
                                      & "Select the devices to control in the DALI Devices list and then click the command button."
                    MsgBox(pmt, vbExclamation)
                Else
                    Cursor.Current = Cursors.WaitCursor
                    For Each objDevice In lvwConfig.SelectedItems
                        bytAddress = Convert.ToByte(objDevice.Tag)
                        DaliSend(3, 163, True, bytLevel, bytData, False)
                        DaliSend(3, 193, False, DeviceType, bytData, False)
                        ' The three frames are repeated as a group for each selected device, so
                        ' each device gets its own level and type frames.
                        DaliSend(2, bytAddress, False, bytStoreCommand, bytData, UseDT8)
                    Next
                    Cursor.Current = Cursors.Default
                End If
            '
            Case Else 'Groups 0 to 15
                bytAddress = cboAddrType.SelectedIndex - 2
                DaliSend(3, 163, True, bytLevel, bytData, False)
                DaliSend(3, 193, False, DeviceType, bytData, False)
                DaliSend(1, bytAddress, False, bytStoreCommand, bytData, UseDT8)
        End Select
        '
        If Not IsNothing(bytData) AndAlso bytData.Length > 1 Then
            ' Only replies with at least two bytes are logged, because index 1 holds the reply
            ' byte.
            Console.WriteLine("StoreSetting:" & bytStoreCommand.ToString & " " & bytData(1).ToString)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Lists one row per bit of a one-byte reply, for bits 0 to 7. The label for each bit comes
    ''' from ExtendedCmdText, and bits labelled "Unused" get no row.
    ''' </summary>
    Private Sub ParseExtendedBits(bytDeviceType As Byte, bytCmd As Byte, bytResult As Byte, bytData() As Byte)
        '
        'One byte data
        Dim I As Integer
        Dim strCmd As String
        Dim strValue As String
        Dim objItem As ListViewItem
        '
        For I = 0 To 7
            strCmd = modDali.ExtendedCmdText(bytDeviceType, bytCmd, I)
            objItem = New ListViewItem(strCmd)
            If (strCmd <> "Unused") Then
                ' Any result other than 1 shows "-" for every listed bit, because the reply byte
                ' cannot be relied on.
                If (bytResult <> 1) Or (strCmd = "Unused") Then
                    strValue = "-"
                Else
                    If GetBit(bytData(1), I) Then strValue = "YES" Else strValue = "No"
                End If
                objItem.SubItems.Add(strValue)
                lvwExtended.Items.Add(objItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds a single row for a command whose whole reply is one value. The label comes from
    ''' ExtendedCmdText with 255 as the third argument, the same argument used elsewhere for
    ''' whole-command labels.
    ''' </summary>
    Private Sub ParseExtendedResult(bytDeviceType As Byte, bytCmd As Byte, bytResult As Byte, bytData() As Byte)
        '
        ' 0 byte result
        Dim strCmd As String
        Dim strValue As String
        Dim objItem As ListViewItem
        '
        strCmd = modDali.ExtendedCmdText(bytDeviceType, bytCmd, 255)
        ' A result other than 1, or a label of "Unused", shows "No" rather than "-", so a failed
        ' query looks the same as a false answer.
        objItem = New ListViewItem(strCmd)
        '
        If (bytResult <> 1) Or (strCmd = "Unused") Then
            strValue = "No"
        Else
            ' Any nonzero reply byte reads as YES. For example, 1 or 200 gives YES and 0 gives No.
            If (bytData(1) <> 0) Then strValue = "YES" Else strValue = "No"
        End If
        objItem.SubItems.Add(strValue)
        lvwExtended.Items.Add(objItem)
    End Sub


    ''' <summary>
    ''' Sends command 160 to one short address and shows the returned level on the slider and the
    ''' text box. The raw level also goes into txtArcLevel.Tag for later use.
    ''' </summary>
    Private Sub QueryCurrentLevel(bytAddress As Byte)
        Dim bytArcLevel As Byte
        Dim bytData() As Byte = Nothing

        DaliSend(2, bytAddress, False, 160, bytData, False)
        If IsNothing(bytData) Then
            ' No reply at all gives only a beep and leaves the controls unchanged.
            Beep()
        Else
            If bytData.Length = 3 Then
                bytArcLevel = bytData(1)
                ' A level of 255 is shown as FAIL. The slider and Tag are set to 254 so they still
                ' get a usable level, on the assumption that the slider's range goes no higher
                ' than 254.
                If bytArcLevel = 255 Then
                    sldArc.Value = bytArcLevel - 1
                    txtArcLevel.Text = "FAIL"
                    txtArcLevel.Tag = bytArcLevel - 1
                Else
                    sldArc.Value = bytArcLevel
                    txtArcLevel.Tag = bytArcLevel
                    If chkPercent.Checked Then
                        ' With the percent box checked, the level is turned into a percentage with
                        ' three decimals, and "-" is passed as the mask text.
                        txtArcLevel.Text = ArcLevelPercent(bytArcLevel, "0.000", "-")
                    Else
                        txtArcLevel.Text = bytArcLevel.ToString
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills lvwExtended with one section of extended settings for a device. It first reads the
    ''' device type with command 153, then picks queries by type and Section. An unknown type or
    ''' section only clears the list and resets the progress bar.
    ''' </summary>
    Private Sub QueryExtended(bytAddress As Byte, Section As Byte)
        '
        Dim bytCmd As Byte
        Dim bytData() As Byte
        Dim bytResult As Byte
        Dim bytOldVal As Byte
        Dim bytVal As Byte
        Dim strValue As String

        Dim objItem As ListViewItem
        Dim bytDeviceType As Byte
        Dim strCmd As String

        '
        bytData = Nothing
        ' Initialise Extended Device Type for this control gear
        ' Get Extended Configuration Type in use
        If QueryCommand(bytAddress, 153, bytDeviceType) <> Comms.DaliReturn.DALI_SUCCESS Then Exit Sub
        ' The list and progress bar are cleared only after the type query succeeds, so a failed
        ' query leaves the previous results on screen.
        lvwExtended.Items.Clear()
        pbConfig.Value = 0
        '
        Select Case bytDeviceType
            Case 1
                Select Case Section
                    Case 241
                        ' Command 242 is skipped by moving the loop variable to 243, because 242
                        ' has its own section below. The loop goes on from 243 to 249.
                        For bytCmd = 241 To 249
                            If bytCmd = 242 Then bytCmd = 243
                            ' The progress bar is split into ninths. For example, with Maximum
                            ' 100, each step is 100 \ 9 = 11, so command 249 sets 9 × 11 = 99.
                            pbConfig.Value = (bytCmd - 240) * (pbConfig.Maximum \ 9)
                            QueryExtendedValue(bytAddress, bytDeviceType, bytCmd)
                        Next
                        ' Command 255 is queried last and adds one more row after the range.
                        bytCmd = 255
                        QueryExtendedValue(bytAddress, bytDeviceType, bytCmd)
                        '
                    Case 242
                        bytCmd = 242
                        ' Each of the eight sub-values 0 to 7 is queried by sending it first as
                        ' frame 163, then the 193 type frame, then command 242 to the device.
                        For bytVal = 0 To 7
                            pbConfig.Value = (bytVal + 1) * (pbConfig.Maximum \ 9)
                            DaliSend(3, 163, True, bytVal, bytData, False)
                            DaliSend(3, 193, True, bytDeviceType, bytData, False)
                            DaliSend(2, bytAddress, False, bytCmd, bytData, False)
                            If IsNothing(bytData) Then
                            Else
                                If bytData.Length = 3 Then
                                    ' The replies come in pairs. Values 0 and 2 only save their
                                    ' byte in bytOldVal, and 1 and 3 combine that saved byte with
                                    ' their own. For example, 0 then 1 gives one row. Values 4 to
                                    ' 7 each give a row alone, so at most six rows appear. If an
                                    ' even value gets no reply, bytOldVal keeps its last value.
                                    Select Case bytVal
                                        Case 0, 2
                                            bytOldVal = bytData(1)
                                            strValue = ""
                                        Case 1, 3
                                            strValue = EmgTimingValueText(bytVal, bytOldVal, bytData(1))
                                        Case Else
                                            strValue = EmgTimingValueText(bytVal, 0, bytData(1))
                                    End Select
                                    ' The empty string from the first half of a pair is what stops
                                    ' a row being added for it.
                                    If strValue.Length > 0 Then
                                        objItem = New ListViewItem(modDali.ExtendedCmdText(bytDeviceType, bytCmd, bytVal))
                                        objItem.SubItems.Add(strValue)
                                        'Tag added for extended configuration
                                        objItem.Tag = New ExtendedItem(bytDeviceType, bytVal, "")
                                        lvwExtended.Items.Add(objItem)
                                    End If
                                End If
                            End If
                        Next
                    Case 250 To 253
                        bytCmd = Section
                        ' This section makes one query, so the bar is set to a fixed two fifths
                        ' rather than stepped.
                        pbConfig.Value = 2 * (pbConfig.Maximum \ 5)
                        ' Each extended query starts with frame 193 carrying the device type. The
                        ' reply to the next frame is then read as bit flags.
                        DaliSend(3, 193, True, bytDeviceType, bytData, False)
                        bytResult = DaliSend(2, bytAddress, False, bytCmd, bytData, False)
                        ParseExtendedBits(bytDeviceType, bytCmd, bytResult, bytData)
                        '
                    Case 243 To 249
                        '
                    Case Else
                End Select
                '
            Case 2
                Select Case Section
                    Case 241
                        ' Device type 2 reads commands 241 to 243 as values, then command 255, in
                        ' the same way as type 1 but without progress steps.
                        For bytCmd = 241 To 243
                            QueryExtendedValue(bytAddress, bytDeviceType, bytCmd)
                        Next
                        bytCmd = 255
                        QueryExtendedValue(bytAddress, bytDeviceType, bytCmd)
                        '
                    Case 242 To 249
                        '
                    Case 250 To 253
                        bytCmd = Section
                        pbConfig.Value = 2 * (pbConfig.Maximum \ 5)
                        DaliSend(3, 193, True, bytDeviceType, bytData, False)
                        bytResult = DaliSend(2, bytAddress, False, bytCmd, bytData, False)
                        ParseExtendedBits(bytDeviceType, bytCmd, bytResult, bytData)
                        '
                    Case Else
                End Select
                '
            Case 3, 6
                Select Case Section
                    ' For device types 3 and 6, section 255 is one value query. Sections 240 and
                    ' 241 are read as bit lists.
                    Case 255
                        bytCmd = 255
                        QueryExtendedValue(bytAddress, bytDeviceType, bytCmd)

                    Case 240 To 241
                        bytCmd = Section
                        pbConfig.Value = 2 * (pbConfig.Maximum \ 3)
                        DaliSend(3, 193, True, bytDeviceType, bytData, False)
                        bytResult = DaliSend(2, bytAddress, False, bytCmd, bytData, False)
                        ParseExtendedBits(bytDeviceType, bytCmd, bytResult, bytData)

                    Case Else
                End Select

            Case 7
                '
                Select Case Section
                    Case 255
                        bytCmd = 255
                        QueryExtendedValue(bytAddress, bytDeviceType, bytCmd)
                        '
                    Case 240, 241, 247
                        ' Get Bit Data
                        bytCmd = Section
                        ' For device type 7, sections 240, 241 and 247 are read as bit lists, and
                        ' sections 249 and 250 as single yes/no results.
                        pbConfig.Value = 2 * (pbConfig.Maximum \ 3)
                        DaliSend(3, 193, True, bytDeviceType, bytData, False)
                        bytResult = DaliSend(2, bytAddress, False, bytCmd, bytData, False)
                        ParseExtendedBits(bytDeviceType, bytCmd, bytResult, bytData)
                        '
                    Case 249, 250
                        ' Get 1 byte results
                        bytCmd = Section
                        DaliSend(3, 193, True, bytDeviceType, bytData, False)
                        bytResult = DaliSend(2, bytAddress, False, bytCmd, bytData, False)
                        ParseExtendedResult(bytDeviceType, bytCmd, bytResult, bytData)
                        '
                    Case 254
                        ' Section 254 reads five consecutive commands, 242 through 246, as plain
                        ' numbers. For example, bytVal 3 sends command 245.
                        bytCmd = 242
                        For bytVal = 0 To 4
                            DaliSend(3, 193, True, bytDeviceType, bytData, False)
                            ' The 193 frame is resent before every command, so each of the five
                            ' queries is preceded by its own type frame.
                            bytResult = DaliSend(2, bytAddress, False, bytCmd + bytVal, bytData, False)
                            If IsNothing(bytData) Then
                            Else
                                If bytData.Length = 3 Then
                                    bytOldVal = bytData(1)
                                    strCmd = modDali.ExtendedCmdText(bytDeviceType, bytCmd + bytVal, 255)
                                    ' A command whose label text is empty gets no row, even when
                                    ' it returned a value.
                                    If strCmd.Length > 0 Then
                                        objItem = New ListViewItem(strCmd)
                                        objItem.SubItems.Add(bytOldVal.ToString)
                                        'Tag added for extended configuration
                                        objItem.Tag = New ExtendedItem(bytDeviceType, bytCmd + bytVal, "")
                                        lvwExtended.Items.Add(objItem)
                                    End If
                                End If
                            End If
                        Next
                        '
                    Case 242 To 246, 248, 251 To 253
                        '
                    Case Else
                        '
                End Select

            Case Else
                Select Case Section
                    Case 255
                        bytCmd = 255
                        QueryExtendedValue(bytAddress, bytDeviceType, bytCmd)

                    Case Else
                End Select

        End Select
        '
        pbConfig.Value = 0
    End Sub

    ''' <summary>
    ''' Queries one extended value and adds a row whose label comes from ExtendedCmdText with 255.
    ''' The value text comes from ExtendedCmdValueText. The 193 type frame always goes first.
    ''' </summary>
    Private Sub QueryExtendedValue(bytAddress As Byte, bytDeviceType As Byte, bytCmd As Byte)
        Dim bytResult As Byte
        Dim bytData() As Byte = Nothing
        Dim objItem As ListViewItem
        Dim strValue As String

        DaliSend(3, 193, False, bytDeviceType, bytData, False)
        bytResult = DaliSend(2, bytAddress, False, bytCmd, bytData, False)
        objItem = New ListViewItem(modDali.ExtendedCmdText(bytDeviceType, bytCmd, 255))
        'Tag added for extended configuration
        objItem.Tag = bytCmd
        ' A result of 2 or 5 shows "-". Any other result decodes the byte at index 1 of the reply.
        ' This row's Tag is the command byte itself, not an ExtendedItem.
        If ((bytResult = 2) Or (bytResult = 5)) Then
            strValue = "-"
        Else
            strValue = modDali.ExtendedCmdValueText(bytDeviceType, bytCmd, bytData(1))
        End If
        objItem.SubItems.Add(strValue)
        lvwExtended.Items.Add(objItem)
    End Sub

    ''' <summary>
    ''' Reads the sixteen scene levels with commands 176 to 191 (176 plus the scene number). It
    ''' ticks and checks each scene's box and fills its level box.
    ''' </summary>
    Private Sub QueryScenes(bytAddress As Byte)
        '
        Dim bytArcLevel As Byte
        Dim bytSetting As Byte
        Dim Vp As Byte
        Dim bytData() As Byte = Nothing
        '
        pbConfig.Maximum = 16
        ' The progress bar gets one step per scene. It is added to rather than set, so it relies
        ' on Value being 0 when the loop starts.
        For Vp = 0 To 15
            pbConfig.Value += 1
            DaliSend(2, bytAddress, False, 176 + Vp, bytData, False)
            ' A scene with no reply, or with a reply that is not three bytes, keeps its previous
            ' checkbox and text.
            If IsNothing(bytData) Then
            Else
                If bytData.Length = 3 Then
                    bytArcLevel = bytData(1)
                    ' A level of 255 marks the scene as unset. The Boolean comparison is stored in
                    ' a Byte, where True becomes 255 and False 0, and it converts back to True for
                    ' any nonzero value.
                    bytSetting = (bytArcLevel <> 255)
                    Select Case Vp
                        Case 0
                            chkScene0.Checked = bytSetting
                            EnableLevelBox(txtScene0, bytSetting, bytArcLevel)
                        Case 1
                            chkScene1.Checked = bytSetting
                            EnableLevelBox(txtScene1, bytSetting, bytArcLevel)
                        Case 2
                            chkScene2.Checked = bytSetting
                            EnableLevelBox(txtScene2, bytSetting, bytArcLevel)
                        Case 3
                            chkScene3.Checked = bytSetting
                            EnableLevelBox(txtScene3, bytSetting, bytArcLevel)
                        Case 4
                            chkScene4.Checked = bytSetting
                            EnableLevelBox(txtScene4, bytSetting, bytArcLevel)
                        Case 5
                            chkScene5.Checked = bytSetting
                            EnableLevelBox(txtScene5, bytSetting, bytArcLevel)
                        Case 6
                            chkScene6.Checked = bytSetting
                            EnableLevelBox(txtScene6, bytSetting, bytArcLevel)
                        Case 7
                            chkScene7.Checked = bytSetting
                            EnableLevelBox(txtScene7, bytSetting, bytArcLevel)
                        Case 8
                            chkScene8.Checked = bytSetting
                            EnableLevelBox(txtScene8, bytSetting, bytArcLevel)
                        Case 9
                            chkScene9.Checked = bytSetting
                            EnableLevelBox(txtScene9, bytSetting, bytArcLevel)
                        Case 10
                            chkScene10.Checked = bytSetting
                            EnableLevelBox(txtScene10, bytSetting, bytArcLevel)
                        Case 11
                            chkScene11.Checked = bytSetting
                            EnableLevelBox(txtScene11, bytSetting, bytArcLevel)
                        Case 12
                            chkScene12.Checked = bytSetting
                            EnableLevelBox(txtScene12, bytSetting, bytArcLevel)
                        Case 13
                            chkScene13.Checked = bytSetting
                            EnableLevelBox(txtScene13, bytSetting, bytArcLevel)
                        Case 14
                            chkScene14.Checked = bytSetting
                            EnableLevelBox(txtScene14, bytSetting, bytArcLevel)
                        Case 15
                            chkScene15.Checked = bytSetting
                            EnableLevelBox(txtScene15, bytSetting, bytArcLevel)
                    End Select
                End If
            End If
        Next
        ' The progress bar is reset so the next query starts from zero.
        pbConfig.Value = 0
    End Sub

    ''' <summary>
    ''' Removes one scene from the chosen targets by sending command 80 plus the scene number. No
    ''' value frame is needed. For example, scene 5 sends 85.
    ''' </summary>
    Private Sub RemoveScene(bytSceneNum As Byte)
        Dim bytAddress As Byte
        Dim bytData() As Byte = Nothing
        Dim bytStoreCommand As Byte
        Dim objDevice As ListViewItem

        Cursor.Current = Cursors.WaitCursor
        bytStoreCommand = 80 + bytSceneNum
        '
        Select Case cboAddrType.SelectedIndex
            '
            Case 0 'Broadcast
                DaliSend(0, 0, False, bytStoreCommand, bytData, False)
            '
            Case 1 'Individual
                Cursor.Current = Cursors.WaitCursor
                ' Unlike the store routines, an empty selection here sends nothing and shows no
                ' warning.
                For Each objDevice In lvwConfig.SelectedItems
                    bytAddress = Convert.ToByte(objDevice.Tag)
                    DaliSend(2, bytAddress, False, bytStoreCommand, bytData, False)
                Next
                Cursor.Current = Cursors.Default
                '
            Case Else 'Groups 0 to 15
                bytAddress = cboAddrType.SelectedIndex - 2
                DaliSend(1, bytAddress, False, bytStoreCommand, bytData, False)
        End Select
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Stores a scene level, command 64 plus the scene number (scene 3 sends 67). The level is set
    ''' first either from bytLevel with frame 163 or, when UseCurrent is set, with command 33 sent
    ''' to the same target.
    ''' </summary>
    Private Sub StoreScene(bytSceneNum As Byte, bytLevel As Byte, Optional UseCurrent As Boolean = False)
        Dim bytAddress As Byte
        Dim bytData() As Byte = Nothing
        Dim objDevice As ListViewItem

        Cursor.Current = Cursors.WaitCursor
        '
        Select Case cboAddrType.SelectedIndex
            '
            Case 0 'Broadcast
                If UseCurrent Then
                    DaliSend(0, 0, False, 33, bytData, False)
                Else
                    DaliSend(3, 163, True, bytLevel, bytData, False)
                End If
                DaliSend(0, 0, False, 64 + bytSceneNum, bytData, False)
            '
            Case 1 'Individual
                For Each objDevice In lvwConfig.SelectedItems
                    bytAddress = Convert.ToByte(objDevice.Tag)
                    If UseCurrent Then
                        ' Here command 33 goes to each selected device's own address before that
                        ' device's scene store.
                        DaliSend(2, bytAddress, False, 33, bytData, False)
                    Else
                        DaliSend(3, 163, True, bytLevel, bytData, False)
                    End If
                    DaliSend(2, bytAddress, False, 64 + bytSceneNum, bytData, False)
                Next
                '
            Case Else 'Groups 0 to 15
                ' Group numbers follow the same index offset as the other send routines, so index
                ' 2 is group 0.
                bytAddress = cboAddrType.SelectedIndex - 2
                If UseCurrent Then
                    DaliSend(1, bytAddress, False, 33, bytData, False)
                Else
                    DaliSend(3, 163, True, bytLevel, bytData, False)
                End If
                DaliSend(1, bytAddress, False, 64 + bytSceneNum, bytData, False)
        End Select
        Cursor.Current = Cursors.Default
    End Sub


#End Region

#Region "Update Screens"

    ''' <summary>
    ''' Shows or hides a level in a text box. When enabled, it shows the level as a percentage or a
    ''' raw number. The tooltip always gives the raw level, and the box's enabled state is set to
    ''' match.
    ''' </summary>
    Private Sub EnableLevelBox(ByRef txtBox As TextBox, Enabled As Boolean, Optional Level As Byte = 254, Optional MaskText As String = "Previous")
        If Enabled Then
            If chkPercent.Checked Then
                txtBox.Text = modDali.ArcLevelPercent(Level, "0.000", MaskText)
            Else
                txtBox.Text = Level.ToString
            End If
            txtBox.BackColor = SystemColors.Window
            ToolTips.SetToolTip(txtBox, Level.ToString)
        Else
            txtBox.Text = ""
            txtBox.BackColor = SystemColors.Info
            ' A disabled box is emptied and shaded in the Info colour, and its tooltip reads "0".
            ToolTips.SetToolTip(txtBox, 0.ToString)
        End If
        txtBox.Enabled = Enabled
    End Sub

    ''' <summary>
    ''' Shows a fade value as raw text or, with the percent box checked, as readable text. FadeType
    ''' 0 uses FadeTimeText and any other value uses FadeRateText.
    ''' </summary>
    Private Sub EnableFadeBox(ByRef txtBox As TextBox, Enabled As Boolean, Level As Byte, FadeType As Byte)
        If Enabled Then
            If chkPercent.Checked Then
                If FadeType = 0 Then
                    txtBox.Text = FadeTimeText(Level, False, False)
                Else
                    txtBox.Text = FadeRateText(Level, False, False)
                End If
            Else
                txtBox.Text = Level.ToString
            End If
            txtBox.BackColor = Color.White
            ToolTips.SetToolTip(txtBox, Level.ToString)
        Else
            ' A disabled fade box is emptied and its tooltip cleared, unlike a level box, whose
            ' tooltip reads "0".
            txtBox.Text = ""
            txtBox.BackColor = SystemColors.Info
            ToolTips.SetToolTip(txtBox, "")
        End If
        txtBox.Enabled = Enabled
    End Sub

    ''' <summary>
    ''' Refreshes whichever configuration tab is showing for one device, chosen by the selected
    ''' tab's Name. Unknown tab names beep.
    ''' </summary>
    Private Sub QuerySection(bytAddress As Byte)
        Dim bytDeviceType As Byte
        Dim bytSection As Byte
        Dim strSection As String

        ' Only devices whose ECGArray entry is RESULT_FOUND are queried. Any other state just
        ' beeps.
        If ECGArray(bytAddress).QueryResult <> clsECG.ResultEnum.RESULT_FOUND Then
            Beep()
        Else
            strSection = tabConfig.SelectedTab.Name
            Select Case strSection
                Case "tpGroups"
                    QueryGroups(bytAddress)
                Case "tpScenes"
                    QueryScenes(bytAddress)
                Case "tpSettings"
                    QueryParameters(bytAddress)
                Case "tpControl"
                    QueryCurrentLevel(bytAddress)
                Case "tpExtended"
                    bytDeviceType = ECGArray(bytAddress).DeviceType
                    ' The extended command list is rebuilt for this device type before a section
                    ' is read from it.
                    PrimeExtendedCommands(bytDeviceType)
                    ' The tab opens on the first section listed for the device type, as a query
                    ' from the list would; a type with no sections lists nothing.
                    If cboExtendedQuery.SelectedItem IsNot Nothing Then bytSection = CByte(DirectCast(cboExtendedQuery.SelectedItem, ListItem).ID)
                    QueryExtended(bytAddress, bytSection)
                Case Else
                    Beep()
            End Select
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Sends one command to the targets chosen in cboAddrType, passing bytDirect straight through
    ''' to DaliSend. Individual mode warns when no rows are selected.
    ''' </summary>
    Private Sub SendCommand(bytDirect As Boolean, bytCmd As Byte)
        Dim bytAddress As Byte
        Dim bytData() As Byte = Nothing
        Dim objDevice As ListViewItem

        Cursor.Current = Cursors.WaitCursor
        '
        Select Case cboAddrType.SelectedIndex
            '
            Case 0 'Broadcast
                DaliSend(0, 0, bytDirect, bytCmd, bytData, False)
            '
            Case 1 'Individual
                If lvwConfig.SelectedItems.Count = 0 Then
                    Dim pmt As String = "No devices have been selected." & vbCrLf _
                                      & "Select the devices to control in the DALI Devices list and then click the command button."
                    MsgBox(pmt, vbExclamation)
                Else
                    For Each objDevice In lvwConfig.SelectedItems
                        bytAddress = Convert.ToByte(objDevice.Tag)
                        DaliSend(2, bytAddress, bytDirect, bytCmd, bytData, False)
                    Next
                End If
                '
            Case Else 'Groups 0 to 15
                bytAddress = cboAddrType.SelectedIndex - 2
                DaliSend(1, bytAddress, bytDirect, bytCmd, bytData, False)
        End Select
        Cursor.Current = Cursors.Default
    End Sub

#Region "Address Tab"

    ''' <summary>
    ''' Fills the addressing page's help label with the steps for ordering devices.
    ''' </summary>
    Private Sub wizAddressing_Load(sender As Object, e As EventArgs) Handles wizAddressing.Load
        Dim strInfo As String
        '
        strInfo _
   = "In order to create a manageable system it is good practise to organise the DALI devices in a sequential order. This page allows you to address the DALI devices on the line in the order shown on the engineering drawings or in a sequence that suits the installation." & vbCrLf & vbCrLf _
   & "To organize the addresses carry out the following steps:" & vbCrLf _
   & "  1. Determine the order you require for the DALI addresses" & vbCrLf _
   & "  2. Starting at address 0 use the buttons shown to step through the devices until you locate the correct device" & vbCrLf _
   & "  3. Click the SET ADDRESS button to write the Target Address to the selected device" & vbCrLf _
   & "  4. Repeat steps 2 and 3 until you have organized all the addresses for the DALI line"
        lblSort.Text = strInfo

    End Sub

    ''' <summary>
    ''' Sets up the addressing page each time it is entered. The device count comes from lvwDevices,
    ''' and both addresses are worked out again from the start.
    ''' </summary>
    Private Sub wizAddressing_Enter(sender As Object, e As EventArgs) Handles wizAddressing.Enter
        m_TotalAddresses = lvwDevices.Items.Count
        txtTotal.Text = m_TotalAddresses.ToString
        ' The address panel is usable only while connected and with at least one device listed.
        pnlAddress.Enabled = m_Connected And (m_TotalAddresses > 0)
        '
        m_TargetAddress = NextTargetAddress(255)
        ' Both the target and the swap address start from 255, the value that butSetAddress treats
        ' as no swap address.
        nudTarget.Value = m_TargetAddress
        m_SwapAddress = NextKnownAddress(255)
        txtSwap.Text = m_SwapAddress.ToString
        txtSerialNum.Text = ""
        '
    End Sub

    ''' <summary>
    ''' The timer is stopped so the swap address does not keep stepping after the page is left.
    ''' </summary>
    Private Sub wizAddressing_Leave(sender As Object, e As EventArgs) Handles wizAddressing.Leave
        tmrTarget.Stop()
    End Sub

    Private Sub butFindSerialNum_Click(sender As Object, e As EventArgs) Handles butFindSerialNum.Click
        FindSerialNum()
    End Sub

    ''' <summary>
    ''' Handles the five radio options, telling them apart by the integer in each one's Tag. -2 and
    ''' 2 start continuous stepping in opposite directions, 0 stops it, and -1 and 1 step once.
    ''' </summary>
    Private Sub optTarget_CheckedChanged(sender As Object, e As EventArgs) Handles optFF.CheckedChanged, optFwd.CheckedChanged,
                optStop.CheckedChanged, optRev.CheckedChanged, optFR.CheckedChanged

        Dim Mode As Integer = CInt(DirectCast(sender, RadioButton).Tag)
        '
        txtSerialNum.Text = ""
        Select Case Mode
            Case -2 'FF
                m_Direction = -1
                tmrTarget.Start()
            Case -1 'Rev
                ' The single-step options act like push buttons. They step only when checked and
                ' then uncheck themselves. Unchecking raises this event again, and the Checked
                ' test makes that second call do nothing.
                If optRev.Checked Then
                    tmrTarget.Stop()
                    ChangeSwapAddress(-1)
                    optRev.Checked = False
                End If
            Case 0 'Stop
                tmrTarget.Stop()
            Case 1 'Fwd
                If optFwd.Checked Then
                    tmrTarget.Stop()
                    ChangeSwapAddress(1)
                    optFwd.Checked = False
                End If
            Case 2  'FR
                m_Direction = 1
                tmrTarget.Start()
        End Select
        '
    End Sub

    Private Sub butTargetStop_Click(sender As Object, e As EventArgs) Handles butTargetStop.Click
        tmrTarget.Stop()
    End Sub

    ''' <summary>
    ''' Continuous stepping forward: each timer tick calls ChangeSwapAddress(1) while m_Direction is
    ''' positive.
    ''' </summary>
    Private Sub butTargetFF_Click(sender As Object, e As EventArgs) Handles butTargetFF.Click
        m_Direction = 1
        tmrTarget.Start()
    End Sub

    Private Sub butTargetFR_Click(sender As Object, e As EventArgs) Handles butTargetFR.Click
        m_Direction = -1
        tmrTarget.Start()
    End Sub

    Private Sub butTargetRev_Click(sender As Object, e As EventArgs) Handles butTargetRev.Click
        tmrTarget.Stop()
        ChangeSwapAddress(-1)
    End Sub

    Private Sub butTargetFwd_Click(sender As Object, e As EventArgs) Handles butTargetFwd.Click
        tmrTarget.Stop()
        ChangeSwapAddress(1)
    End Sub

    ''' <summary>
    ''' Gives the device now at the swap address the target address, then moves on to the next
    ''' target.
    ''' </summary>
    Private Sub butSetAddress_Click(sender As Object, e As EventArgs) Handles butSetAddress.Click
        Dim pmt As String
        '
        tmrTarget.Stop()
        ' A swap address of 255 means there is nothing to move, so the method only beeps.
        If m_SwapAddress = 255 Then
            Beep()
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        butSetAddress.Enabled = False
        txtSerialNum.Text = ""
        '
        If m_TargetAddress <> m_SwapAddress Then
            ' The two devices trade addresses through a spare address, from NextShortAddress(59),
            ' or from NextShortAddress(0) if that returns 255. For target 3 and swap 7 with spare
            ' T: the device at 3 moves to T, the device at 7 moves to 3, then the device at T
            ' moves to 7. Without the spare, the second move would put two devices on address 3.
            Dim tempAddress As Byte = NextShortAddress(59)
            If tempAddress = 255 Then tempAddress = NextShortAddress(0)
            MoveAddress(m_TargetAddress, tempAddress)
            MoveAddress(m_SwapAddress, m_TargetAddress)
            MoveAddress(tempAddress, m_SwapAddress)
        End If
        '
        If m_TargetAddress = m_TotalAddresses - 1 Then
            ' Finishing the last target ends the ordering. For example, with 10 devices this
            ' happens when target 9 is set.
            m_SwapAddress = m_TargetAddress
            txtSwap.Text = m_SwapAddress.ToString
            pmt = "Ordering the DALI devices has been completed."
            MessageBox.Show(pmt, wizAddressing.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            SoundInst.PlaySoundFile("notify.wav")
            ' Otherwise the next target is chosen and the swap address steps forward, ready for
            ' the next device.
            m_TargetAddress = NextTargetAddress(m_TargetAddress)
            nudTarget.Value = m_TargetAddress
            ChangeSwapAddress(1)
        End If
        Cursor.Current = Cursors.Default
        butSetAddress.Enabled = True
        ' When the QuerySerialNum setting is on, focus moves to the serial number box for the next
        ' entry.
        If My.Settings.QuerySerialNum Then txtSerialNum.Focus()

    End Sub

    ''' <summary>
    ''' Steps the swap address once per tick. A negative m_Direction steps back and any other value
    ''' steps forward.
    ''' </summary>
    Private Sub tmrTarget_Tick(sender As Object, e As EventArgs) Handles tmrTarget.Tick
        If m_Direction < 0 Then
            ChangeSwapAddress(-1)
        Else
            ChangeSwapAddress(1)
        End If
    End Sub


#End Region

End Class
