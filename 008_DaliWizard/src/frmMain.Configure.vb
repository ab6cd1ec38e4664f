' Runs the DALI addressing search and the Configure page of the main form. SetFullSearch resets
' the high, middle and low search bounds, which are form fields the search shares. NextAddress
' picks the midpoint of whichever byte is being narrowed. SetAddress or SetAddressEnhanced program
' and verify a short address, then advance m_ShortAddress through NextShortAddress or
' NextShortAddressEnhanced, which probe slots up to 63. EndSearch stops tmrShortAddress and
' reports the m_NewDevices count. The Configure handlers turn control tags into command bytes, and
' cboAddrType's index (0 broadcast, 1 selected list items, 2 and up groups) picks the target and
' the ECGArray cache update.
Imports DaliWizard.DaliCommands
Imports DaliWizard.DaliReturnCodes
Imports DaliWizard.DaliResponseCodes
Imports DaliWizard.DeviceTypes
Imports DaliWizard.MemoryBank
Imports tundra.millennium
Imports tundra.mamaco
Imports DeviceData.modDeviceData

Partial Public Class frmMain
  Inherits System.Windows.Forms.Form

#Region "Search Support"

  ''' <summary>
  ''' Returns the midpoint of the bounds for the byte being searched: m_SearchType 1 uses the high
  ''' bounds, 3 the middle and 5 the low. Any other m_SearchType leaves m_Next as it was and returns
  ''' that earlier value.
  ''' </summary>
  Private Function NextAddress() As Byte

    Select Case m_SearchType
      Case 1
        ' The division is floating point and CByte rounds half to even, so bounds 0 and 255 give
        ' 127.5, which becomes 128. Bounds 128 and 255 give 191.5, which becomes 192.
        m_Next = CByte(((m_H_Top - m_H_Bottom) / 2) + m_H_Bottom)
      Case 3
        m_Next = CByte(((m_M_Top - m_M_Bottom) / 2) + m_M_Bottom)
      Case 5
        m_Next = CByte(((m_L_Top - m_L_Bottom) / 2) + m_L_Bottom)
    End Select

    Return m_Next

  End Function ' NextAddress


  '*************************************************************************************************
  ' NAME:     SetAddress
  ' PURPOSE:  Set a short address, provided the ballast isn't already addressed, 
  '           used by Add and Replace Modes
  ' PARAMETERS: None
  ' RETURNS:   None
  ' LAST MODIFIED: 9/25/2009
  '*************************************************************************************************

  Private Sub SetAddress()
    Dim Response As Byte() = Nothing
    ' Shifts the short address left one bit and sets bit 0, so short address 5 becomes 11. This is
    ' the byte sent to program and verify the address.
    Dim Address As Byte = CByte(m_ShortAddress * 2 + 1)
    Dim i As Integer
    Dim Success As Boolean

    ' Allows up to five program-and-verify attempts; the loop is left early only after a verified
    ' address.
    For i = 1 To 5
      DaliSend(DALI_CMD, CMD_QUERY_SHORT_ADDRESS, False, m_ShortAddress, Response, False)

      ' Only a three-byte reply is examined. Any other length falls through to programming the
      ' address anyway.
      If Response.Length = 3 Then
        Console.WriteLine("Query short address:" & Address.ToString & " Byte(0):" & _
            Response(0).ToString & " Byte(1):" & Response(1).ToString & " Byte(2):" & _
            Response(2).ToString)

        'Check for an existing address
        If Response(1) = 254 Then
          ' A second reply byte of 254 sends command 171 and returns at once, with m_ShortAddress
          ' and m_NewDevices unchanged and without the command 171 at the end of the routine.
          DaliSend(DALI_CMD, 171, False, 0, Response, False)
          Exit Sub
        End If
      End If

      DaliSend(DALI_CMD, CMD_SET_SHORT_ADDRESS, False, Address, Response, False)

      ' Gives the device DALI_DELAY milliseconds to take the new address before it is verified.
      Threading.Thread.Sleep(DALI_DELAY)

      DaliSend(DALI_CMD, CMD_VERIFY_SHORT_ADDRESS, False, Address, Response, False)

      If Response.Length = 3 Then
        Console.WriteLine("VerifyShortAddress:" & Address.ToString & " Byte(0):" & Response(0).ToString & _
        " Byte(1):" & Response(1).ToString & " Byte(2):" & Response(2).ToString)

        ' Success is a second reply byte of 255, or a second byte of 0 with bit 0 of the first
        ' byte set. All three bytes are safe to read because the length was checked just above.
        If Response(1) = 255 Or (Response(1) = 0 And GetBit(Response(0), 0)) Then
          DaliSend(DALI_CMD, 171, False, 0, Response, False)
          SoundInst.PlaySoundFile("notify.wav")

          ' give some feedback

          If My.Settings.IdentifyStyle <> 0 Then
            ' When IdentifyStyle is non-zero, the new device is driven to m_IdentifyMax so the
            ' installer can see which fixture was addressed.
            DaliSend(DALI_INDIRECT_ARC, m_ShortAddress, False, m_IdentifyMax, Response, False)
          End If

          m_NewDevices += CByte(1)

          ' get the data for a ballast
          QueryData(m_ShortAddress, False)
          CreateListItem(lvwDevices, m_ShortAddress)

          ' Moves m_ShortAddress on to the next free slot only after the device has been counted,
          ' queried and listed under its address. If no free slot is found, the field becomes 64
          ' or 255.
          m_ShortAddress = NextShortAddress(m_ShortAddress)
          Success = True
          Exit For
        Else
          Console.WriteLine("SetAddress failed")
          ' error - beep 
          SoundInst.PlaySoundFile("error.wav")
          ' After a failed verify, command 167 is sent and the loop retries. A verify reply that
          ' is not three bytes long retries silently.
          DaliSend(DALI_CMD, 167, False, 0, Response, False)
        End If
      End If
    Next i

    ' After five failed attempts, command 171 is sent once, the same command the success path
    ' sends.
    If Not Success Then DaliSend(DALI_CMD, 171, False, 0, Response, False)
  End Sub

  '*************************************************************************************************
  ' NAME:     SetAddressEnhanced
  ' PURPOSE:  Set a short address on Enhanced Devices
  ' PARAMETERS: None
  ' RETURNS:   None
  ' LAST MODIFIED: 9/25/2009
  '*************************************************************************************************

  Private Sub SetAddressEnhanced()

    Dim Response As Byte() = Nothing
    Dim Address As Byte = CByte(m_ShortAddress * 2 + 1)
    Dim i As Integer
    Dim Success As Boolean

    For i = 1 To 5
      DaliSend(DALI_CMD, CMD_QUERY_SHORT_ADDRESS, False, m_ShortAddress, Response, False)

      ' Mirrors SetAddress, except that here any second reply byte other than 254 ends the
      ' routine. A 254 lets programming continue.
      If Response.Length = 3 Then
        Console.WriteLine("Query short address:" & Address.ToString & " Byte(0):" & _
            Response(0).ToString & " Byte(1):" & Response(1).ToString & " Byte(2):" & _
            Response(2).ToString)

        'Check for an existing address
        If Response(1) <> 254 Then
          DaliSend(DALI_CMD, 171, False, 0, Response, False)
          Exit Sub
        End If
      End If


      'get the extended device info
      m_Cyvetia.QueryBallastExtended(m_ShortAddress, True)

      'Per spec, unlock the device
      m_Cyvetia.PreProgramExtended()

      ' Programming and verifying go through m_Cyvetia instead of raw DaliSend commands. The
      ' extended query result two lines up is not used here.
      m_Cyvetia.ProgramShortAddressEnhanced(m_ShortAddress)
      Threading.Thread.Sleep(DALI_DELAY)

      ' QueryAddressEnhanced decides success directly. There is no reply-byte test as in
      ' SetAddress, and no identify flash.
      If m_Cyvetia.QueryAddressEnhanced(m_ShortAddress) Then
        DaliSend(DALI_CMD, 171, False, 0, Response, False)
        SoundInst.PlaySoundFile("notify.wav")

        m_NewDevices += CByte(1)

        ' get the data for a ballast
        QueryDataEnhanced(m_ShortAddress, False)
        CreateListItemEnhanced(lvwDevicesEnhanced, m_ShortAddress)

        ' Advances with NextShortAddressEnhanced, which judges a slot free by device state bits
        ' instead of a bus reply.
        m_ShortAddress = NextShortAddressEnhanced(m_ShortAddress)
        Success = True
        Exit For
      Else
        Console.WriteLine("SetAddress failed")
        ' error - beep 
        SoundInst.PlaySoundFile("error.wav")
        DaliSend(DALI_CMD, 167, False, 0, Response, False)
      End If
    Next i

    If Not Success Then DaliSend(DALI_CMD, 171, False, 0, Response, False)
  End Sub

  '*************************************************************************************************
  ' NAME:     SetFullSearch
  ' PURPOSE:  Set search addresses for full range
  ' PARAMETERS: 
  ' RETURNS:   None
  ' LAST MODIFIED: 6/20/2010
  '*************************************************************************************************

  Private Sub SetFullSearch()
    ' Puts each search byte's bounds back to the full 0 to 255 range. m_Next is set to 128, the
    ' value NextAddress gives for those bounds.
    Dim Response As Byte() = Nothing

    ' reset search values
    m_H_Top = 255
    m_H_Bottom = 0
    m_M_Top = 255
    m_M_Bottom = 0
    m_L_Top = 255
    m_L_Bottom = 0
    m_Next = 128
    ' Both branches send the same four commands, so m_Enhanced does not change what goes on the
    ' bus here.
    If m_Enhanced Then

      ' set search addresses to 0xFFFFFF
      DaliSend(DALI_CMD, CMD_SET_SEARCH_ADDR_H, False, 255, Response, False)
      DaliSend(DALI_CMD, CMD_SET_SEARCH_ADDR_M, False, 255, Response, False)
      DaliSend(DALI_CMD, CMD_SET_SEARCH_ADDR_L, False, 255, Response, False)
      DaliSend(DALI_CMD, 169, False, 0, Response, False)

    Else
      ' set search addresses to 0xFFFFFF
      DaliSend(DALI_CMD, CMD_SET_SEARCH_ADDR_H, False, 255, Response, False)
      DaliSend(DALI_CMD, CMD_SET_SEARCH_ADDR_M, False, 255, Response, False)
      DaliSend(DALI_CMD, CMD_SET_SEARCH_ADDR_L, False, 255, Response, False)
      DaliSend(DALI_CMD, 169, False, 0, Response, False)

    End If
    ' just to be safe, look for any fits
    Try
      ' Every test short-circuits, so Response(0) and Response(1) are read only after the length
      ' test passes. The search ends only on a three-byte reply with bit 0 of the first byte clear
      ' and a zero second byte.
      If Response.Length = 3 AndAlso Not GetBit(Response(0), 0) AndAlso (Response(1) = 0) Then
        ' no fits, end the search
        EndSearch()
      End If

    Catch ex As Exception
      ' Any exception from the reply check is shown in a critical message box titled SetFullSearch
      ' instead of ending the search.
      Beep()
      MsgBox(ex.Message, MsgBoxStyle.Critical, "SetFullSearch")
    End Try

  End Sub

  '*************************************************************************************************
  ' NAME:     EndSearch
  ' PURPOSE:  Terminate search
  ' PARAMETERS: 
  ' RETURNS:   None
  ' LAST MODIFIED: 6/21/2010
  '*************************************************************************************************

  Private Sub EndSearch()
    Dim Response As Byte() = Nothing
    Dim Feedback As String

    ' end the search
    tmrShortAddress.Stop()
    ' The timer is stopped before anything else so no further search tick runs while the terminate
    ' command and the dialogs are in progress.
    DaliSend(DALI_CMD, CMD_TERMINATE, False, 0, Response, False)

    ' send Inhibit Reset to work around spec issue
    m_Cyvetia.InhibitReset()

    ' play the hourglass to the end
    pbScan.Value = pbScan.Maximum
    ' Both progress bars stay full while the modal message box below is open, and are cleared only
    ' after it is dismissed.
    pbScanEnhanced.Value = pbScanEnhanced.Maximum

    ' A zero count wins over replace mode, so a replace that found nothing still reports that no
    ' devices were found. With m_NewDevices at 3 outside replace mode, the text ends "3 new DALI
    ' devices were found."
    If m_NewDevices = 0 Then
      Feedback = "No new (unaddressed) DALI devices were found."

    ElseIf m_ReplaceMode Then
      Feedback = "Device has been successfully replaced."
    Else
      Feedback = "Devices have been randomly addressed." & vbNewLine & m_NewDevices.ToString _
                 & " new DALI devices were found."
    End If

    MsgBox(Feedback, MsgBoxStyle.Information, APP_TITLE)

    ' hide the hourglass image
    pbScan.Value = 0
    pbScanEnhanced.Value = 0
    ' Only a networked replace restores the saved settings to m_FindNewStartAddress and clears
    ' m_ReplaceMode. A local replace leaves m_ReplaceMode set.
    If m_ReplaceMode And m_Network Then
      'restore the original device
      m_NetDali.Restore(m_FindNewStartAddress)
      m_ReplaceMode = False
    End If

  End Sub

  '*************************************************************************************************
  ' NAME:     NextShortAddress
  ' PURPOSE:  returns next short address that can be used based on last address
  ' PARAMETERS: LastAddress - long address of last  device
  ' RETURNS:   Byte  - next DALI short address
  ' LAST MODIFIED: 
  '*************************************************************************************************

  Private Function NextShortAddress(ByVal LastAddress As Byte) As Byte
    Dim i As Byte
    Dim Response As Byte() = Nothing

    ' A LastAddress of 255 means there is no previous address, so the probe starts at slot 0.
    ' Otherwise it starts one above the last address.
    If LastAddress = 255 Then
      i = 0
    Else
      i = CByte(LastAddress + 1)
    End If

    ' Be sure there isn't another ballast with same short address. 
    ' If there is, then just use next address.
    For i = i To 63
      ' Each slot is probed with indirect arc 145 and the reply is judged by Found. A result of 0
      ' stops at this slot, 255 returns 255, and any other value moves on to the next slot.
      DaliSend(DALI_INDIRECT_ARC, i, False, 145, Response, False)

      Select Case Found(Response)
        Case 0
          Exit For
        Case 255
          i = 255
          Exit For
      End Select
    Next i

    ' If every slot through 63 is taken, the For loop exits with i at 64. A LastAddress of 63
    ' skips the loop entirely and also returns 64. For example, LastAddress 4 with slot 5 free
    ' returns 5.
    Return i
  End Function


  '*************************************************************************************************
  ' NAME:     NextShortAddressEnhanced
  ' PURPOSE:  returns next short address that can be used based on last address
  ' PARAMETERS: LastAddress - long address of last  device
  ' RETURNS:   Byte  - next DALI short address
  ' LAST MODIFIED: 
  '*************************************************************************************************

  Private Function NextShortAddressEnhanced(ByVal LastAddress As Byte) As Byte
    Dim i As Byte, DevState As Byte
    Dim DeviceInfo As Byte() = Nothing

    ' This 255 is always overwritten by the If below.
    i = 255
    If LastAddress = 255 Then
      i = 0
    Else
      i = CByte(LastAddress + 1)
    End If

    For i = i To 63
      DeviceInfo = m_Cyvetia.QueryBallastExtended(i, True)
      ' Keeps the low two bits of the first byte of extended info. A state of 1 marks the slot as
      ' taken. For example, &H05 gives 1 and the search moves on, while &H06 gives 2 and i is
      ' returned.
      DevState = CByte(DeviceInfo(0) And &H3)
      Select Case DevState
        Case Is <> CByte(1)
          Exit For
      End Select
    Next i

    ' Returns 64 when all slots from the start through 63 report state 1.
    Return i
  End Function


#End Region

#Region "Configure Form Events"

  '*************************************************************************************************
  ' NAME:     Load for wizConfigure
  ' PURPOSE:  sets the default for the address type
  ' PARAMETERS: 
  ' RETURNS:   None
  ' LAST MODIFIED: 12/3/2009
  '*************************************************************************************************
  Private Sub wizConfigure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles wizConfigure.Load
    ' Index 0 is the broadcast entry.
    cboAddrType.SelectedIndex = 0
  End Sub

  ''' <summary>
  ''' Configure tabs and refresh controls are usable only while connected. m_Enhanced is cleared
  ''' before RefreshListView so the list is built in the standard mode.
  ''' </summary>
  Private Sub wizConfigure_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles wizConfigure.Enter
    tpGroups.Enabled = m_Connected
    tpScenes.Enabled = m_Connected
    tpSettings.Enabled = m_Connected
    tpControl.Enabled = m_Connected
    tpControl.Enabled = m_Connected
    tpExtended.Enabled = m_Connected
    pbConfig.Enabled = m_Connected
    butConfigRefresh.Enabled = m_Connected
    m_Enhanced = False
    RefreshListView()
  End Sub


  ''' <summary>
  ''' Stops any configuration run tied to tmrConfig when the user leaves the page, and zeroes its
  ''' progress bar so the guards on pbConfig.Value do not block later actions.
  ''' </summary>
  Private Sub wizConfigure_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles wizConfigure.Leave
    If tmrConfig.Enabled Then
      tmrConfig.Stop()
      pbConfig.Value = 0
    End If

  End Sub

  ''' <summary>
  ''' The arc level comes from txtArcLevel's Tag, not its text. Any conversion or send failure only
  ''' beeps.
  ''' </summary>
  Private Sub butArc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butArc.Click
    Try
      Dim bytArcLevel As Byte = Convert.ToByte(txtArcLevel.Tag)
      SendCommand(True, bytArcLevel)
    Catch
      Beep()
    End Try
  End Sub

  Private Sub butBroadcast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBroadcast.Click
    cboAddrType.SelectedIndex = 0
  End Sub

  ''' <summary>
  ''' Index 1 acts on the selected list items, so with no selection there is no target and the
  ''' handler beeps instead of sending.
  ''' </summary>
  Private Sub butCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                         Handles butRecallMax.Click, butOff.Click, rptUp.Click, rptDown.Click, butRecallMin.Click, _
                              rptStepDn.Click, rptStepUp.Click, rptStepDnOff.Click, rptOnStepUp.Click

    If cboAddrType.SelectedIndex = 1 And lvwConfig.SelectedItems.Count = 0 Then
      ' error - beep 
      Beep()
      Exit Sub
    End If

    ' Each button's Tag holds the command byte it sends, which lets one handler serve all nine
    ' buttons.
    Dim bytCommand As Byte = CByte(DirectCast(sender, Control).Tag)

    SendCommand(False, bytCommand)
  End Sub

  Private Sub butConfigRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butConfigRefresh.Click
    mnuControlRefresh.PerformClick()
  End Sub

  ''' <summary>
  ''' Ctrl held while pressing Recall Max or Recall Min offers to store that level instead. Without
  ''' Ctrl, nothing happens here.
  ''' </summary>
  Private Sub butRecallMax_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles butRecallMax.MouseDown, butRecallMin.MouseDown
    Dim Answer As MsgBoxResult
    Dim Command As Byte = CByte(DirectCast(sender, Control).Tag)
    Dim Message As String
    Dim Title As String

    If (Control.ModifierKeys And Keys.Control) <> 0 Then

      If Command = CMD_RECALL_MAX_LEVEL Then
        Title = "Store Maximum Level"
        Message = "Do you really want to store Maximum Level?"
      Else
        Title = "Store Minimum Level"
        Message = "Do you really want to store Minimum Level?"
      End If

      Answer = MessageBox.Show(Message, Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

      ' The store command is the button's tag plus &H25, so both buttons share one offset. A value
      ' of 0 with True is passed to StoreConfiguration.
      If Answer = MsgBoxResult.Yes Then
        ' change the Max/Min
        StoreConfiguration(CByte(Command + &H25), 0, True)
      End If
    End If
  End Sub


  Private Sub butExtendedClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butExtendedClear.Click

    ' Two extended stores with value 0 on device type 1, sent in this order.
    StoreExtendedConfiguration(&HEC, &H0, &H1)
    StoreExtendedConfiguration(&HED, &H0, &H1)

  End Sub

  Private Sub butExtendedCmd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butExtendedCmd.Click
    Dim bytDevice As Byte
    Dim bytCommand As Byte
    Dim bytPhysical As Byte
    Dim Response As Byte() = Nothing

    ' The target device is the focused item's Tag, so a selection must exist first.
    If lvwConfig.SelectedItems.Count = 0 Then
      Beep()
      Exit Sub
    End If

    bytDevice = Convert.ToByte(lvwConfig.FocusedItem.Tag)
    bytPhysical = ECGArray(bytDevice).DeviceType

    If cboExtendedCmd.SelectedItem Is Nothing Then
      Beep()
      Exit Sub
    Else
      bytCommand = CByte(DirectCast(cboExtendedCmd.SelectedItem, ListItem).ID)
    End If

    ' The device-type enable goes out immediately before the extended command, using the device
    ' type cached in ECGArray for that address.
    DaliSend(DALI_CMD, CMD_ENABLE_DEVICE_TYPE_X, False, bytPhysical, Response, False)
    DaliSend(DALI_INDIRECT_ARC, bytDevice, False, bytCommand, Response, True)

  End Sub

  Private Sub butExtendedEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butExtendedEdit.Click
    Dim itmExtended As ExtendedItem = DirectCast(lvwExtended.FocusedItem.Tag, ExtendedItem)
    Dim bytValue As Byte
    Dim bytCommand As Byte
    Dim strMsg As String
    Dim strTitle As String

    Try
      ' The current value is read from the second column. Text that does not parse as a byte
      ' starts the prompt at 0.
      bytValue = Byte.Parse(lvwExtended.FocusedItem.SubItems(1).Text)
    Catch ex As Exception
      bytValue = 0
    End Try

    Try

      bytCommand = itmExtended.m_Command          ' the command


      ' determine the kind of store for the value
      ' or it might just be a 0 or 1 bit

      Select Case itmExtended.m_DeviceType

        ' Emergency commands below 10 are offset by 232 before storing, so command 3 is stored as
        ' 235. Cancelling the prompt exits without storing.
        Case CByte(1) ' DT1 - Emergency

          ' adjust emergency values
          If bytCommand < CByte(10) Then bytCommand = CByte(232 + bytCommand)

          strMsg = "Enter the new " & lvwExtended.FocusedItem.Text
          strTitle = "Store " & lvwExtended.FocusedItem.Text

          If Not GetLevel(strMsg, strTitle, bytValue) Then
            Exit Sub
          End If

          StoreExtendedConfiguration(bytCommand, bytValue, 1)


        Case CByte(7) ' DT7
          ' adjust for 0x80 - 0x99
          strMsg = "Enter the new " & lvwExtended.FocusedItem.Text
          strTitle = "Store " & lvwExtended.FocusedItem.Text

          ' DT7 commands are stored 0x80 lower, so &H85 is stored as 5. A command below &H80
          ' overflows CByte, and the empty Catch ends the handler with nothing stored. Device
          ' types other than 1 and 7 store nothing.
          If GetLevel(strMsg, strTitle, bytValue) Then
            ' remove 0x80 to adjust to page 7
            StoreExtendedConfiguration(CByte(bytCommand - &H80), bytValue, 7)
          End If


      End Select

    Catch ex As Exception

    End Try

  End Sub

  Private Sub butExtendedQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butExtendedQuery.Click

    Dim bytDevice As Byte
    Dim bytPage As Byte

    If lvwConfig.SelectedItems.Count = 0 Then
      Beep()
      Exit Sub
    End If

    ' The wait cursor is restored on both the beep path and the query path.
    Cursor.Current = Cursors.WaitCursor


    bytDevice = Convert.ToByte(lvwConfig.FocusedItem.Tag)
    If cboExtendedQuery.SelectedItem Is Nothing Then
      Beep()
    Else
      ' The selected combo entry's ID is the extended page passed to QueryExtended.
      bytPage = CByte(DirectCast(cboExtendedQuery.SelectedItem, ListItem).ID)

      QueryExtended(bytDevice, bytPage)
    End If
    Cursor.Current = Cursors.Default
  End Sub

  Private Sub butScene_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
              Handles butScene0.Click, butScene1.Click, butScene2.Click, butScene3.Click, _
                     butScene4.Click, butScene5.Click, butScene6.Click, butScene7.Click, _
                     butScene8.Click, butScene9.Click, butScene10.Click, butScene11.Click, _
                     butScene12.Click, butScene13.Click, butScene14.Click, butScene15.Click

    ' The tag carries the go-to-scene command byte, which is sent through the same path as the
    ' other command buttons.
    Dim bytCommand As Byte = CByte(DirectCast(sender, Control).Tag)

    SendCommand(False, bytCommand)
  End Sub

  Private Sub butScene_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
    butScene0.MouseDown, butScene1.MouseDown, butScene2.MouseDown, butScene3.MouseDown, _
    butScene4.MouseDown, butScene5.MouseDown, butScene6.MouseDown, butScene7.MouseDown, _
    butScene8.MouseDown, butScene9.MouseDown, butScene10.MouseDown, butScene11.MouseDown, _
    butScene12.MouseDown, butScene13.MouseDown, butScene14.MouseDown, butScene15.MouseDown
    '*************************************************************************************************
    ' NAME:     MouseDown for Store Scene 
    ' PURPOSE:  control modifier plus pushing a scene button will store that slot with the current 
    '           level
    ' PARAMETERS: event information is sender and MouseEventArgs information is e
    ' RETURNS:   None
    ' LAST MODIFIED: 12/7/2009
    '*************************************************************************************************

    Dim Answer As MsgBoxResult
    Dim bytScene As Byte
    Dim bytCommand As Byte = CByte(DirectCast(sender, Control).Tag)
    Dim Message As String

    ' Scene commands start at &H10, so a tag of &H13 is scene 3, shown to the user as Scene 4.
    bytScene = CByte(bytCommand - &H10)

    If (Control.ModifierKeys And Keys.Control) <> 0 Then
      Message = "Do you really want to store Scene " & (bytScene + 1).ToString & "?"
      Answer = MessageBox.Show(Message, "Store Scene " & (bytScene + 1).ToString, _
        MessageBoxButtons.YesNo, MessageBoxIcon.Question)

      ' Passing 0 with True to StoreScene stores the scene for the current target.
      If Answer = MsgBoxResult.Yes Then
        ' change the scene
        StoreScene(bytScene, CByte(0), True)
      End If
    End If

  End Sub


  Private Sub butForceSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butForceSet.Click
    Dim Answer As MsgBoxResult
    Dim ArcForce As Byte
    Dim OnDialog As New frmArcLevel
    Dim Message As String

    ' A non-zero pbConfig means a configuration run is in progress, so the action is refused with
    ' a beep.
    If pbConfig.Value > 0 Then
      Beep()
      Exit Sub
    End If

    Message = "Issuing a Force Set to DALI devices sets them to a level." & vbNewLine & _
            "No dimming of the device can occur." & vbNewLine & vbNewLine & _
            "Do you really want to Force Set " & cboAddrType.Text & "?"

    Answer = MessageBox.Show(Message, butForceSet.Text, _
      MessageBoxButtons.YesNo, MessageBoxIcon.Question)

    If Answer = MsgBoxResult.Yes Then
      ' The dialog opens at 254. The level chosen there becomes both the maximum and the minimum,
      ' which pins the device to one level.
      ArcForce = CByte(254)
      OnDialog.Text = butForceSet.Text
      OnDialog.ArcLevel = ArcForce

      If OnDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
        ArcForce = OnDialog.ArcLevel
        EnableLevelBox(txtMaxLevel, True, ArcForce, "Previous")
        EnableLevelBox(txtMinLevel, True, ArcForce, "Previous")

        StoreConfiguration(CMD_SET_MAX_ARC_LEVEL, ArcForce, False)
        StoreConfiguration(CMD_SET_MIN_ARC_LEVEL, ArcForce, False)

        ' After the range is pinned, the same level is sent directly so the device moves to it at
        ' once.
        SendCommand(True, ArcForce)
      End If
      ' The dialog is disposed whether it returned OK or not, but only when the user confirmed the
      ' first question.
      OnDialog.Dispose()
    End If

  End Sub

  Private Sub butForceClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butForceClear.Click
    Dim Answer As MsgBoxResult
    Dim ArcForce As Byte
    Dim Message As String

    If pbConfig.Value > 0 Then
      Beep()
      Exit Sub
    End If

    ' Unlike Force Set, Force Clear also needs a focused list item.
    If IsNothing(lvwConfig.FocusedItem) Then
      Beep()
      Exit Sub
    End If

    Message = "Issuing a Force Clear to DALI devices resets dimming range." & vbNewLine & _
    "This enables dimming of the devices to occur (if supported)." & vbNewLine & vbNewLine & _
    "Do you really want to Force Clear " & cboAddrType.Text & "?"

    Answer = MessageBox.Show(Message, butForceClear.Text, _
      MessageBoxButtons.YesNo, MessageBoxIcon.Question)


    If Answer = MsgBoxResult.Yes Then
      ArcForce = CByte(254)
      StoreConfiguration(CMD_SET_MAX_ARC_LEVEL, ArcForce, False)
      EnableLevelBox(txtMaxLevel, True, ArcForce, "Previous")
      ' The range is reopened to 254 at the top and 85 at the bottom, and then Recall Max is sent.
      ArcForce = CByte(85)
      StoreConfiguration(CMD_SET_MIN_ARC_LEVEL, ArcForce, False)
      SendCommand(False, CMD_RECALL_MAX_LEVEL)
      EnableLevelBox(txtMinLevel, True, ArcForce, "Previous")

    End If

  End Sub

  Private Sub butReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butReset.Click
    Dim Answer As MsgBoxResult
    Dim Address As Byte
    Dim Message As String

    Message = "Issuing a reset to DALI devices resets them to factory default settings." & vbNewLine & _
    "The reset erases group, scene and other settings." & vbNewLine & vbNewLine & _
    "Do you really want to reset " & cboAddrType.Text & "?"

    Answer = MessageBox.Show(Message, butReset.Text, _
      MessageBoxButtons.YesNo, MessageBoxIcon.Question)

    If Answer = MsgBoxResult.Yes Then
      SendCommand(False, CMD_RESET)

      ' After the reset, the focused device's section is queried twice in a row, and only when
      ' something is selected.
      If lvwConfig.SelectedItems.Count > 0 Then
        Address = CByte(lvwConfig.FocusedItem.Tag)
        QuerySection(Address)
        QuerySection(Address)

      End If
    End If

  End Sub

  Private Sub butRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butRestore.Click


    Dim Address As Byte
    Dim itmDevice As ListViewItem
    Dim D_Backup As Boolean
    Dim Message As String
    Dim Title As String



    ' Ctrl held at click time turns the button into Backup. The KeyDown and KeyUp handlers only
    ' change its label.
    If (Control.ModifierKeys And Keys.Control) <> 0 Then
      Title = "Backup"
      Message = "Backing up DALI devices backs up their settings to the DCBM Line Controller." & vbNewLine & _
      "Restore changes group, scene and other settings." & vbNewLine & vbNewLine & _
      "Do you really want to backup " & cboAddrType.Text & "?"
      D_Backup = True
    Else
      Title = butRestore.Text
      Message = "Restoring DALI devices restores them to settings backed up in the DCBM Line Controller." & vbNewLine & _
      "Restore changes group, scene and other settings." & vbNewLine & vbNewLine & _
      "Do you really want to restore " & cboAddrType.Text & "?"
    End If

    If MessageBox.Show(Message, Title, _
          MessageBoxButtons.YesNo, MessageBoxIcon.Question) = MsgBoxResult.Yes Then
      DirectCast(wizConfigure, Control).Refresh()
      ' The bar counts one step per selected device. The Try around the increment keeps a value
      ' past Maximum from stopping the loop.
      pbConfig.Maximum = lvwConfig.SelectedItems.Count
      Cursor.Current = Cursors.WaitCursor
      For Each itmDevice In lvwConfig.SelectedItems
        Address = Convert.ToByte(itmDevice.Tag)
        Try
          pbConfig.Value += 1
          pbConfig.Refresh()
        Catch
        End Try

        ' Each selected address goes to m_NetDali one at a time, with a notify sound after each
        ' device.
        If D_Backup Then
          m_NetDali.Backup(Address)
        Else
          m_NetDali.Restore(Address)
        End If
        pbConfig.Refresh()
        SoundInst.PlaySoundFile("notify.wav")
      Next itmDevice
      pbConfig.Value = 0
      Cursor.Current = Cursors.Default
    End If
    ' reset the text becuase no key event for keyups in modal dialogs
    butRestore.Text = "Restore"
  End Sub

  Private Sub butRestore_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles butRestore.KeyDown
    ' e.Modifiers equals Keys.Control only when Ctrl is the sole modifier, so Ctrl+Shift still
    ' shows Restore.
    If e.Modifiers = Keys.Control Then
      butRestore.Text = "Backup"
    Else
      butRestore.Text = "Restore"
    End If
  End Sub

  Private Sub butRestore_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles butRestore.KeyUp
    If e.Modifiers = Keys.Control Then
      butRestore.Text = "Backup"
    Else
      butRestore.Text = "Restore"
    End If
  End Sub

  Private Sub cboAddrType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAddrType.SelectedIndexChanged
    '*************************************************************************************************
    ' NAME:     SelectedIndexChanged for Address Type combo
    ' PURPOSE:  clear selected items list when address destination changed.
    '           if it's a group entry and the display style is groups, ensure visible
    '           the last item in the group
    ' PARAMETERS: sender - container, event information is sender
    ' RETURNS:   None
    ' LAST MODIFIED: 12/7/2009
    '*************************************************************************************************

    Dim itmECG As ListViewItem
    Dim intVisible As Integer
    Dim FirstAddress As Integer
    Dim ex As Exception

    ' The selection is cleared for broadcast and for group targets, but kept for index 1, which
    ' acts on the selected items.
    Select Case cboAddrType.SelectedIndex

      Case 0 ' Broadcast
        lvwConfig.SelectedItems.Clear()

      Case 1 ' Broadcast unaddressed

      Case Else ' Any other group selection
        lvwConfig.SelectedItems.Clear()
        If My.Settings.DisplayStyle = 2 Then
          ' next check if any groups are in the listview
          If lvwConfig.Groups.Count > 0 Then
            Try
              ' Index 2 maps to listview group 0. FirstAddress holds the group's item count, so
              ' the loop scrolls to the group's last item; index 4 with five items makes item five
              ' visible. A missing group is ignored by the empty Catch.
              FirstAddress = lvwConfig.Groups(cboAddrType.SelectedIndex - 2).Items.Count
              For Each itmECG In lvwConfig.Groups(cboAddrType.SelectedIndex - 2).Items
                intVisible += 1
                If intVisible = FirstAddress Then
                  itmECG.EnsureVisible()
                End If
              Next
            Catch ex
            End Try
          End If
        End If

    End Select

    ' Backup and Restore are offered only on a network connection with index 1, since they act on
    ' selected items.
    butRestore.Enabled = (m_Network) And (cboAddrType.SelectedIndex = 1)

  End Sub

  ''' <summary>
  ''' Clears earlier query results and disables editing so values from a different page cannot be
  ''' edited or stored.
  ''' </summary>
  Private Sub cboExtendedQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboExtendedQuery.Click
    lvwExtended.Items.Clear()
    DisableExtendedEdits()
  End Sub

  Private Sub chkGrps_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
                                     chkGrp0.Click, chkGrp1.Click, chkGrp2.Click, chkGrp3.Click, chkGrp4.Click, chkGrp5.Click, chkGrp6.Click, chkGrp7.Click, _
                                     chkGrp8.Click, chkGrp9.Click, chkGrp10.Click, chkGrp11.Click, chkGrp12.Click, chkGrp13.Click, chkGrp14.Click, chkGrp15.Click

    Dim bytGroupNum As Byte = Convert.ToByte(DirectCast(sender, Control).Tag)
    Dim bytCommand As Byte
    Dim BitOn As Boolean
    Dim chkGroup As CheckBox = CType(CType(sender, Control), CheckBox)

    If chkGroup.Checked Then
      ' The Tag holds the group number. Checking sends &H60 plus the group and unchecking sends
      ' &H70 plus the group, so group 3 gives &H63 or &H73.
      bytCommand = CByte(&H60 + bytGroupNum)
      BitOn = True
    Else
      bytCommand = CByte(&H70 + bytGroupNum)
      BitOn = False
    End If
    SendCommand(False, bytCommand)

    ' now, update the local cache
    UpdateGroupCache(BitOn, bytGroupNum)

  End Sub

  ''' <summary>
  ''' Mirrors a group change in the local cache without querying devices. For a group target (index
  ''' 2 and up), the cache is left unchanged.
  ''' </summary>
  Public Sub UpdateGroupCache(ByVal add As Boolean, ByVal bytGroupNum As Byte)
    Dim bytDevice As Byte
    Dim clsECG As clsECG
    Dim itmECG As ListViewItem

    Select Case cboAddrType.SelectedIndex

      Case 0 ' broadcast
        ' On broadcast, every ECGArray entry gets the bit. bytDevice counts from 0 in step with
        ' the array order, so SetECG receives each entry's index.
        For Each clsECG In ECGArray
          ' set the bit on because we did it on the controller
          clsECG.Groups = SetBit(clsECG.Groups, bytGroupNum, add)
          SetECG(bytDevice)
          bytDevice += 1
        Next
      Case 1  ' Broadcast unaddressed
        If lvwConfig.SelectedItems.Count > 0 Then
          For Each itmECG In lvwConfig.SelectedItems
            ' For selected items, each item's Tag gives the ECGArray index whose Groups bit is
            ' changed before its list row is refreshed.
            bytDevice = Convert.ToByte(itmECG.Tag)
            clsECG = ECGArray(bytDevice)
            ' set the bit on because we did it on the controller
            clsECG.Groups = SetBit(clsECG.Groups, bytGroupNum, add)

            ' and the list view
            SetECG(bytDevice)

          Next
        End If

    End Select
  End Sub

  Private Sub chkScene_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
                                         chkScene0.Click, chkScene1.Click, chkScene2.Click, chkScene3.Click, _
                                         chkScene4.Click, chkScene5.Click, chkScene6.Click, chkScene7.Click, _
                                         chkScene8.Click, chkScene9.Click, chkScene10.Click, chkScene11.Click, _
                                         chkScene12.Click, chkScene13.Click, chkScene14.Click, chkScene15.Click
    Dim FloatBox As frmArcLevel = New frmArcLevel
    Dim chkScene As CheckBox = CType(CType(sender, Control), CheckBox)
    Dim bytScene As Byte
    Dim BitOn As Boolean
    Dim bytArc As Byte
    Dim strText As String

    ' The Tag holds the scene number from 0 to 15.
    bytScene = Convert.ToByte(chkScene.Tag)
    BitOn = chkScene.Checked
    ' Unchecking removes the scene and passes level 255 to the text box update.
    If BitOn = False Then
      RemoveScene(bytScene)
      bytArc = CByte(255)
    Else
      strText = "Scene " & (bytScene + 1).ToString

      bytArc = CByte(254)
      FloatBox.Text = strText
      FloatBox.ArcLevel = bytArc
      ' If the dialog is cancelled, nothing is stored, but the box below is still enabled showing
      ' the default of 254.
      If FloatBox.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
        bytArc = FloatBox.ArcLevel
        StoreScene(bytScene, bytArc, False)
      End If
      FloatBox.Dispose()
    End If

    ' Scene numbers 0 to 15 map to their text boxes. Any other value updates no box.
    Select Case bytScene
      Case 0
        EnableLevelBox(txtScene0, BitOn, bytArc, "Previous")
      Case 1
        EnableLevelBox(txtScene1, BitOn, bytArc, "Previous")
      Case 2
        EnableLevelBox(txtScene2, BitOn, bytArc, "Previous")
      Case 3
        EnableLevelBox(txtScene3, BitOn, bytArc, "Previous")
      Case 4
        EnableLevelBox(txtScene4, BitOn, bytArc, "Previous")
      Case 5
        EnableLevelBox(txtScene5, BitOn, bytArc, "Previous")
      Case 6
        EnableLevelBox(txtScene6, BitOn, bytArc, "Previous")
      Case 7
        EnableLevelBox(txtScene7, BitOn, bytArc, "Previous")
      Case 8
        EnableLevelBox(txtScene8, BitOn, bytArc, "Previous")
      Case 9
        EnableLevelBox(txtScene9, BitOn, bytArc, "Previous")
      Case 10
        EnableLevelBox(txtScene10, BitOn, bytArc, "Previous")
      Case 11
        EnableLevelBox(txtScene11, BitOn, bytArc, "Previous")
      Case 12
        EnableLevelBox(txtScene12, BitOn, bytArc, "Previous")
      Case 13
        EnableLevelBox(txtScene13, BitOn, bytArc, "Previous")
      Case 14
        EnableLevelBox(txtScene14, BitOn, bytArc, "Previous")
      Case 15
        EnableLevelBox(txtScene15, BitOn, bytArc, "Previous")
    End Select
  End Sub


#End Region

End Class
