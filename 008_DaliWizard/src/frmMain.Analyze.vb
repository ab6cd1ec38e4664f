Option Strict Off
Option Explicit On

Imports SoundNotification
Imports DrameDex.clsGlobalVariables
Imports DaliSktDev
Imports DaliComm
Imports DrameDex
Imports DeviceData
Imports UtilityLibrary

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Changes the selected device's short address. If another device already holds the new address,
    ''' it offers a swap or, with Ctrl held, a duplicate.
    ''' </summary>
    Private Sub DoChange()
        Dim blnOK As Boolean
        Dim byOldAddress As Byte
        Dim byNewAddress As Byte
        Dim byResult As Byte
        Dim sMessage As String
        Dim sInput As String
        Dim byIndex As Byte

        'Ensure only one device is selected
        If lvwDevices.SelectedItems.Count <> 1 Then
            sMessage = "To change the address of a device you must select one device from the " & _
                lblDevicesTitle.Text & " list."
            MessageBox.Show(sMessage, "Change Address", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        'Get the old address
        byOldAddress = lvwDevices.SelectedItems(0).Tag
        'Get the new address
        sMessage = "Enter the new address for the device " & byOldAddress.ToString & "."
        sInput = InputBox(sMessage, "Change Address", byOldAddress.ToString)
        ' An empty string means the box was cancelled or cleared, so no change is made.
        If sInput.Length = 0 Then Return

        'Convert the new address to a numeric value
        If (Not Byte.TryParse(sInput, byNewAddress)) OrElse (byNewAddress > 63) Then
            sMessage = "Invalid address." & vbCrLf & "Enter an address between 0 and 63."
            MessageBox.Show(sMessage, "Invalid Address", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        'Has the user simply clicked ok?
        If byNewAddress = byOldAddress Then
            sMessage = "The new address is the same as the old address." & vbCrLf & "No action has been taken."
            MessageBox.Show(sMessage, "Change Address", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        'Does a control gear already exist with this new address
        blnOK = RenleLio.Comms.IsOKDALI(QueryCommand(byNewAddress, 145, byResult))

        ' True means some control gear answered at the new address. Moving there would then create
        ' a duplicate unless the two are swapped.
        If blnOK Then
            'Duplicate address exists
            If (Control.ModifierKeys And Keys.Control) <> 0 Then
                'Ask the user if they want to proceed with a duplicate address
                sMessage = "Address " & byNewAddress & " already exists." & vbCrLf & _
                    "Do you want to create a duplicate address " & byNewAddress & "?"
                ' Holding Ctrl when the change is made offers a duplicate instead of a swap. The
                ' question defaults to No, so pressing Enter does not create a duplicate.
                If MessageBox.Show(sMessage, "Duplicate Address", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                    'Yes so create a duplicate address
                    Cursor.Current = Cursors.WaitCursor
                    Call MoveAddress(byOldAddress, byNewAddress)
                    ' Two devices now share this address, so its entry is marked with the error
                    ' result.
                    ECGArray(byNewAddress).QueryResult = clsECG.ResultEnum.RESULT_ERROR

                    ' Display style 2 rebuilds the whole list. Other styles edit only the selected
                    ' item in place.
                    If My.Settings.DisplayStyle = 2 Then
                        Call RefreshListView()
                    Else
                        'Change the devices address in the listview
                        With lvwDevices.SelectedItems(0)
                            .Tag = byNewAddress
                            .Text = byNewAddress.ToString("00")
                        End With
                    End If

                    ' Sorting is forced to ascending on column 0 so the moved item lands in
                    ' address order, whatever column the user last sorted by.
                    lvwColumnSorter.Order = Windows.Forms.SortOrder.Ascending
                    lvwColumnSorter.SortColumn = 0
                    'Re-sort the device list
                    lvwDevices.Sort()
                    Call SoundInst.PlaySoundFile("notify.wav")
                    Cursor.Current = Cursors.Default
                End If
            Else
                'Does the user want to swap addresses
                sMessage = "Address " & byNewAddress & " already exists." & vbCrLf & _
                "Do you want to swap address " & byOldAddress.ToString & " with address " & byNewAddress & "?"
                If MessageBox.Show(sMessage, "Swap Addresses", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                    'Yes so swap addresses
                    Cursor.Current = Cursors.WaitCursor
                    ' On failure the list is left unchanged and only an error message is shown.
                    blnOK = SwapAddress(byOldAddress, byNewAddress)

                    If blnOK = False Then
                        Cursor.Current = Cursors.Default
                        sMessage = "Swapping address " & byOldAddress.ToString & _
                            " with address " & byNewAddress & " failed!"
                        MessageBox.Show(sMessage, "Address Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        If My.Settings.DisplayStyle = 2 Then
                            Call RefreshListView()
                        Else
                            ' FindIndex returns 255 when no item holds the address. The other item
                            ' takes the old address so the two entries trade places.
                            byIndex = FindIndex(lvwDevices, byNewAddress)
                            If byIndex <> 255 Then
                                'Change the device latest address with the original address
                                With lvwDevices.Items(byIndex)
                                    .Tag = byOldAddress
                                    .Text = byOldAddress.ToString("00")
                                End With
                            End If
                            'Change the devices address in the listview
                            With lvwDevices.SelectedItems(0)
                                .Tag = byNewAddress
                                .Text = byNewAddress.ToString("00")
                            End With
                        End If
                        lvwColumnSorter.Order = Windows.Forms.SortOrder.Ascending
                        lvwColumnSorter.SortColumn = 0
                        'Re-sort the device list
                        lvwDevices.Sort()
                    End If
                    Call SoundInst.PlaySoundFile("notify.wav")
                    Cursor.Current = Cursors.Default
                End If
            End If
        Else
            'Change the current address
            Cursor.Current = Cursors.WaitCursor
            ' MoveAddress is used when the new address is free. A failure only plays the alarm
            ' sound and leaves the list unchanged.
            blnOK = MoveAddress(byOldAddress, byNewAddress)
            If blnOK = False Then
                Call SoundInst.PlaySoundFile("alarm.wav")
            Else
                If My.Settings.DisplayStyle = 2 Then
                    Call RefreshListView()
                Else
                    With lvwDevices.SelectedItems(0)
                        .Tag = byNewAddress
                        .Text = byNewAddress.ToString("00")
                    End With
                End If
                lvwColumnSorter.Order = Windows.Forms.SortOrder.Ascending
                lvwColumnSorter.SortColumn = 0
                'Re-sort the device list
                lvwDevices.Sort()
                Call SoundInst.PlaySoundFile("notify.wav")
            End If
            Cursor.Current = Cursors.Default
        End If
    End Sub
	Private Sub butReplace_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles butReplace.Click
        Dim sMessage As String
        Dim sInput As String
        Dim byAddress As Byte

        ' Both timers send bus commands on each tick, so they are stopped before the replaced
        ' device is cleared.
        If tmrScan.Enabled Then tmrScan.Stop()
        If tmrIdentify.Enabled Then tmrIdentify.Stop()

        'Determine the default address
        If lvwDevices.SelectedItems.Count = 1 Then
            ' Without exactly one selected device, the suggested address stays 0.
            byAddress = lvwDevices.SelectedItems(0).Tag
        End If

        'Get the address of the device to change
        sMessage = "Enter the address for the device you want to replace."
        sInput = InputBox(sMessage, "Replace Address", byAddress.ToString)
        If sInput.Length = 0 Then Exit Sub

        'Convert the new address to a numeric value
        ' This prompt accepts any byte, 0 to 255, unlike the 0 to 63 range in DoChange.
        If Not Byte.TryParse(sInput, byAddress) Then
            sMessage = "Invalid device address." & vbCrLf & "Enter an address between 0 and 255."
            MessageBox.Show(sMessage, "Invalid Address", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        'Ask the user if they want to clear the address
        sMessage = "Do you really want to replace device " & byAddress.ToString("00") & "?"

        ' Answering No ends here, before anything is cleared.
        If MsgBox(sMessage, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Replace Device") = MsgBoxResult.No Then Return
        sMessage = "Physically replace the faulty device with a new device." & vbCrLf & "Click OK when completed."
        If MessageBox.Show(sMessage, "Replace Address", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            'Ask user for permission to clear device
            If QueryControlGear(byAddress) Then
                'User denied permission
                sMessage = "Device " & byAddress.ToString("00") & " has not been replaced." & vbCrLf & "Replacement has been cancelled."
                MsgBox(sMessage, MsgBoxStyle.Information)
                Return
            End If

            'Remove the faulty address from the controller
            ClearData(byAddress)

            'Remove the address and any other address information
            RemoveListItems(lvwDevices, byAddress)

            ' These two values make butFindNew assign the freed address to the first new device
            ' found and then stop.
            m_ReplaceMode = True
            m_FindNewStartAddress = byAddress
            'Find the new node with the required address
            butFindNew.PerformClick()

        End If

    End Sub
    Private Sub DoClear()

        Dim sMessage As String
        Dim blnRemove As Boolean
        Dim byAddress As Byte
        Dim dlgClearAddress As New frmAddress()

        'Ask the user which address needs clearing
        If lvwDevices.SelectedItems.Count = 0 Then
            'Pass invalid address to display all available addresses
            dlgClearAddress.Address = 255
        Else
            ' Tag holds the short address of the list item.
            byAddress = lvwDevices.FocusedItem.Tag
            dlgClearAddress.Address = byAddress
        End If

        If dlgClearAddress.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            byAddress = dlgClearAddress.Address
            ' 255 means all addresses. It comes back from the dialog when the user picks the all
            ' option, and it is the only case that sets blnRemove.
            If byAddress = 255 Then
                sMessage = "Do you really want to clear all addressed devices from the DALI line?"
                blnRemove = True
            Else
                sMessage = "Do you really want to clear the address '" & byAddress.ToString("00") & "' from the DALI line?"
            End If
        Else
            ' An empty message marks a cancelled dialog and ends the method below.
            sMessage = ""
        End If
        ' The dialog is disposed before the confirmation. Its address has already been copied to
        ' byAddress.
        dlgClearAddress.Dispose()

        If sMessage.Length = 0 Then Exit Sub

        If MessageBox.Show(sMessage, "Clear Address", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
            If blnRemove Then
                'Remove all the addresses from the controller
                RemoveShortAddress(255)
                'Remove all the address and any other address information
                ClearECGArray()
                ' Groups are cleared with the items so the rescan starts from an empty list.
                lvwDevices.Items.Clear()
                lvwDevices.Groups.Clear()
                ' After clearing all, the line is rescanned to show any gear that still answers.
                Call butScan.PerformClick()
            Else
                'Remove the faulty address from the controller
                RemoveShortAddress(byAddress)
                'Remove the address and any other address information
                ClearData(byAddress)
                ' Only the one list item is removed, and no rescan follows.
                RemoveListItems(lvwDevices, byAddress)
            End If
        End If

    End Sub

	
	''' <summary>
	''' Clicking the sorted column again reverses the order. Clicking a new column sorts it
	''' ascending.
	''' </summary>
	Private Sub lvwDevices_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lvwDevices.ColumnClick
		'Determine whether the column is the same as the last column clicked.
		If eventArgs.Column = lvwColumnSorter.SortColumn Then
			'Reverse the current sort direction for this column.
			If lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending Then
				lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Descending
			Else
				lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
			End If
		Else
			'Set the column number that is to be sorted; default to ascending.
			lvwColumnSorter.SortColumn = eventArgs.Column
			lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
		End If
		
		'Perform the sort with these new sort options.
		Me.lvwDevices.Sort()
		
	End Sub
	
	
	'Cursor keys allow the device to be selected in the list but the listview Click event is not triggered with a cursor key press
	Private Sub lvwDevices_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lvwDevices.KeyUp
        Dim byAddress As Byte
        ' Exceptions are ignored, for example when no item has focus.
        Try
            If eventArgs.KeyCode = System.Windows.Forms.Keys.Down Or eventArgs.KeyCode = System.Windows.Forms.Keys.Up Then
                'Identify the selected device
                byAddress = Convert.ToByte(lvwDevices.FocusedItem.Tag)
                Call Identify(byAddress)
            End If
        Catch ex As Exception
        End Try
	End Sub
	
	
	Private Sub lvwDevices_MouseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvwDevices.MouseClick
        ' The sleep below runs on the UI thread, so the form does not respond for DALI_DELAY.
        Try
            If eventArgs.Button = Windows.Forms.MouseButtons.Left Then
                'Identify the selected device
                m_SelectedAddress = Convert.ToByte(lvwDevices.FocusedItem.Tag)
                ' m_SelectedAddress is the address tmrIdentify flashes.
                Call Identify(m_SelectedAddress)
                'Delay to allow time for response to Identify command before querying the status
                System.Threading.Thread.Sleep(DALI_DELAY)
                Call RefreshListItems(m_SelectedAddress)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clicking the progress bar cancels whichever search timer is running. The two are checked
    ''' separately.
    ''' </summary>
    Private Sub pbSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pbScan.Click
        'Cancel the search
        Dim byArray() As Byte = Nothing
        Dim sMessage As String

        'Cancel the DALI search
        If tmrScan.Enabled Then
            tmrScan.Stop()
            Call m_Cyvetia.InhibitReset()
            If m_Enhanced Then
                sMessage = "The DALI search was cancelled." & vbCrLf & lvwDevicesEnhanced.Items.Count.ToString & " addressed DALI devices found."
            Else
                sMessage = "The DALI search was cancelled." & vbCrLf & lvwDevices.Items.Count.ToString & " addressed DALI devices found."
            End If
            MessageBox.Show(sMessage, "Search Cancelled", MessageBoxButtons.OK, MessageBoxIcon.Information)
            pbScan.Value = 0
        End If

        If tmrShortAddress.Enabled Then
            tmrShortAddress.Stop()
            Call m_Cyvetia.InhibitReset()
            'Terminate the short address searching
            Call DaliSend(3, &HA1, False, 0, byArray, False)
            ' In enhanced mode the count shown is the number of listed addressed devices, not
            ' m_NewDevices.
            If m_Enhanced Then
                sMessage = "The DALI search was cancelled." & vbCrLf & lvwDevicesEnhanced.Items.Count.ToString & " addressed DALI devices found."
            Else
                sMessage = "The DALI search for new devices was cancelled." & vbCrLf & m_NewDevices.ToString & " new DALI devices found."
            End If
            MessageBox.Show(sMessage, "Find new Cancelled", MessageBoxButtons.OK, MessageBoxIcon.Information)
            pbScan.Value = 0
        End If

    End Sub

    ''' <summary>
    ''' Handles one address per tick so the form stays responsive during a scan.
    ''' </summary>
    Private Sub tmrScan_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrScan.Tick
        'TimerScan is used to search for addressed devices
        Dim sMessage As String
        Dim lvwControl As ListView
        Dim iScanEndAddress As Integer

        If m_Enhanced = True Then
            iScanEndAddress = m_ScanEnhancedEndAddress
        Else
            iScanEndAddress = m_ScanEndAddress
        End If

        Try

            ' The end address is inclusive: the scan stops only once m_ScanAddress has passed it.
            If m_ScanAddress > iScanEndAddress Then
                'If the last address then make sure timer is disabled
                tmrScan.Stop()
                'Turn off the inhibit
                Call m_Cyvetia.InhibitReset()

                If m_Enhanced = True Then
                    lvwControl = lvwDevicesEnhanced
                Else
                    lvwControl = lvwDevices
                End If

                ' An empty result offers to go straight to the search for new devices.
                If lvwControl.Items.Count = 0 Then
                    sMessage = "No addressed devices were found on the DALI line." & vbCrLf & "Do you want to search for new devices?"
                    If MessageBox.Show(sMessage, "Search Completed", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        pbScan.Value = 0
                        pbScanEnhanced.Value = 0
                        butFindNew.PerformClick()
                    Else
                        pbScan.Value = 0
                        pbScanEnhanced.Value = 0
                    End If
                    Exit Sub
                End If
                'Display the results
                sMessage = "The search for DALI devices has completed." & vbCrLf & lvwControl.Items.Count.ToString & " addressed DALI devices found."
                MessageBox.Show(sMessage, "Search Completed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                pbScan.Value = 0
                pbScanEnhanced.Value = 0
            Else

                ' The bar shows addresses done, so address 63 gives 64, the Maximum set in
                ' DoScanEnhanced.
                Me.pbScan.Value = m_ScanAddress + 1

                If m_Enhanced = True Then
                    ' A value beyond pbScanEnhanced.Maximum throws, so that failure is ignored
                    ' here.
                    Try
                        Me.pbScanEnhanced.Value = m_ScanAddress + 1
                    Catch ex As Exception
                    End Try
                Else
                    Me.pbScan.Value = m_ScanAddress + 1
                End If

                Console.Write("Searching " & m_ScanAddress.ToString("00 "))
                'Perform the scan
                If m_Enhanced = True Then
                    ' A result of 2 adds no list item. Every other result adds the address.
                    If QueryDataEnhanced(m_ScanAddress, False) <> 2 Then Call CreateListItemEnhanced(lvwDevicesEnhanced, m_ScanAddress)
                Else
                    If QueryData(m_ScanAddress, False) <> 2 Then Call CreateListItem(lvwDevices, m_ScanAddress)
                End If
                ' Not reached if the scan throws, so the same address is tried again on the next
                ' tick.
                m_ScanAddress += 1
            End If
        Catch ex As Exception
            ' Errors end only this tick. The timer keeps running.
            Console.Write("tmrScan Bank ")
        End Try

    End Sub
    ''' <summary>
    ''' Repeats the identify action on each tick for m_SelectedAddress.
    ''' </summary>
    Private Sub tmrIdentify_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrIdentify.Tick
        'This timer is used to flash the currently selected device
        Dim byType As Byte
        Dim byLevel As Byte
        Dim byArray() As Byte = Nothing

        If m_Enhanced = True Then
            ' The timer stops itself in enhanced mode unless exactly one device is selected and
            ' EnhancedIdentify is nonzero.
            If lvwDevicesEnhanced.SelectedItems.Count = 1 And My.Settings.EnhancedIdentify <> 0 Then
                'Enhanced identification using an INSTANCE_IDENTIFY event to identify devices and its instances
                m_Cyvetia.Identify(m_SelectedAddress)
            Else
                tmrIdentify.Stop()
            End If
        Else
            byType = ECGArray(m_SelectedAddress).DeviceType
            ' Levels alternate each tick, so one on-off cycle takes two ticks.
            If m_FlashType Then
                'Flash the lamp on and off using a light level for each flash.
                If mnuIdentifyFlash.Checked Then
                    'Identify the device
                    If m_LastFlash Then
                        byLevel = 0
                        m_LastFlash = False
                    Else
                        byLevel = 5
                        m_LastFlash = True
                    End If
                    Call DaliSend(2, m_SelectedAddress, False, byLevel, byArray, False)
                End If
            Else
                'Put device search addressing in required state
                Call DaliSend(3, &HC1, False, byType, byArray, False)
                ' The device-type command goes out just before this addressed command.
                Call DaliSend(2, m_SelectedAddress, False, 240, byArray, True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the inhibit for the scan. tmrScan clears it once the last address has been scanned.
    ''' </summary>
    Private Sub DoScanEnhanced()
        'Enable enhanced scanning
        Call m_Cyvetia.Inhibit()

        'Disable the flashing of the selected device
        tmrIdentify.Stop()

        'Display progress bar
        pbScanEnhanced.Value = pbScanEnhanced.Minimum
        ' 64 matches the scan's last address of 63 plus one.
        pbScanEnhanced.Maximum = 64
        ' The scan timer starts only if StartScan returns True.
        If StartScan() = True Then
            m_ScanAddress = m_ScanStartAddress
            tmrScan.Start()
        End If

    End Sub
    ''' <summary>
    ''' Opens the find-new options unless in replace mode, then starts tmrShortAddress to assign
    ''' short addresses to devices that have none.
    ''' </summary>
    Private Sub DoFindNewEnhanced()
        'The purpose of this subroutine is not to identify all devices on the bus but to find 
        'all new devices which have not been assigned a short address
        Dim blnCancel As Boolean
        Dim bArray() As Byte

        'Ask the user if he want to specify the start address
        Dim dlgAddress As New frmFindNew()

        'Indicate that this is an enhanced function
        dlgAddress.Enhanced = True

        ' Prevent the TimerExtended timer control being triggered by USB commands sent by CYVETIA
        Call m_Cyvetia.InitFindNew()

        bArray = Nothing

        'Disable the timers associated with other functions
        If tmrScan.Enabled Then tmrScan.Stop()
        If tmrIdentify.Enabled Then tmrIdentify.Stop()

        pbScanEnhanced.Value = pbScanEnhanced.Minimum
        pbScanEnhanced.Maximum = 64
        pbScanEnhanced.Value = 0

        ' In replace mode the dialog is skipped. The start address set by butReplace_Click and the
        ' current identify style are used as they are.
        If m_ReplaceMode = False Then
            dlgAddress.nudAddress.Value = m_FindNewStartAddress

            'Setup the replace options
            If mnuIdentifyNone.Checked Then
                dlgAddress.optNone.Checked = True
            ElseIf mnuIdentifyMaxOff.Checked Then
                dlgAddress.optMaxOff.Checked = True
            ElseIf mnuIdentifyMaxMin.Checked Then
                dlgAddress.optMaxMin.Checked = True
            ElseIf mnuIdentifyMinMax.Checked Then
                dlgAddress.optMinMax.Checked = True
            End If

            'Show the find new options dialog box
            If dlgAddress.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then
                'Disable the TimerExtended timer whenever Timer is triggered after USB communication
                Call m_Cyvetia.InhibitReset()
                ' Cancelling undoes the InitFindNew call above by clearing the inhibit, and no bus
                ' commands are sent.
                blnCancel = True
            Else
                ' nudAddress is the user's chosen start address. It is kept in
                ' m_FindNewStartAddress for the next time this dialog opens.
                m_FindNewStartAddress = dlgAddress.nudAddress.Value
                'Identify selected
                If dlgAddress.optNone.Checked Then
                    Call SetIdentifyStyle(IdentifyEnum.IDENTIFY_NONE)
                ElseIf dlgAddress.optMaxOff.Checked Then
                    Call SetIdentifyStyle(IdentifyEnum.IDENTIFY_MAXOFF)
                ElseIf dlgAddress.optMaxMin.Checked Then
                    Call SetIdentifyStyle(IdentifyEnum.IDENTIFY_MAXMIN)
                ElseIf dlgAddress.optMinMax.Checked Then
                    Call SetIdentifyStyle(IdentifyEnum.IDENTIFY_MINMAX)
                Else
                    Call SetIdentifyStyle(IdentifyEnum.IDENTIFY_NONE)
                End If
            End If
        End If
        dlgAddress.Dispose()

        'Proceed with the operation
        If blnCancel = False Then
            'Setup import start variables
            m_SearchType = 1
            ' From here the order is fixed: enable commands, send the clear command with 255,
            ' initialise the random address, start the timer, then SetFullSearch. The WinForms
            ' timer ticks on this UI thread, so its first tick cannot run before this method
            ' returns.
            m_NewDevices = 0

            'Use a short address shot so as not to overwrite this address if it exists - short address initialisation uses a short address of 00
            If m_FindNewStartAddress = 0 Then
                ' NextShortAddressEnhanced is given the address before the start address. A start
                ' of 5 passes 4, and a start of 0 passes 255.
                m_ShortAddress = NextShortAddressEnhanced(255)
            Else
                m_ShortAddress = NextShortAddressEnhanced(m_FindNewStartAddress - 1)
            End If

            'Enable commands
            If m_Enhanced Then Call m_Cyvetia.EnableExtended()

            'Assign clear (profile) short address
            Call DaliSend(3, &HA5, False, 255, bArray, False)

            'Initialise the random address
            Call DaliSend(3, &HA7, False, 0, bArray, False)

            'Start the enhanced find new timer - stepping through the short address
            tmrShortAddress.Start()

            'Search for all new devices - assume that there are no address devices on the bus at this time and search for all new devices.
            Call SetFullSearch()
        End If

    End Sub
    ''' <summary>
    ''' The mode is checked on every tick, so the handler used follows the current value of
    ''' m_Enhanced.
    ''' </summary>
    Private Sub tmrShortAddress_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrShortAddress.Tick
        If m_Enhanced Then
            Call ShortAddressEnhanced()
        Else
            Call ShortAddress()
        End If
    End Sub
    Private Sub ShortAddress()
        Dim byArray() As Byte = Nothing
        Dim t As Exception

        'The purpose of this subroutine is not to identify all devices on the bus but to find 
        'all new devices which have not been assigned a short address

        If pbScan.Value + 1 = pbScan.Maximum Then
            ' The number of new devices is not known in advance, so the bar wraps back to its
            ' minimum instead of reaching its maximum.
            pbScan.Value = pbScan.Minimum
        Else
            pbScan.Value = pbScan.Value + 1
        End If

        'Detect the presence of devices that have not been assigned a short address
        Try
            ' Each tick runs one step of a three-stage search. Steps 1 and 2 settle the high byte,
            ' 3 and 4 the middle byte, and 5 and 6 the low byte. Each odd step sends one probe and
            ' one compare per tick until its top and bottom bounds meet.
            Select Case m_SearchType

                Case 1
                    'Send a random address out on the DALI line
                    m_Next = NextAddress()
                    'Send set random address command to all unaddressed DALI slave devices to allocate bottom 
                    Call DaliSend(3, &HB1, False, m_Next, byArray, False)
                    ' On the probe of 128, before any device has answered, the middle and low
                    ' search bytes are zeroed. The compare then tests m_Next followed by two zero
                    ' bytes.
                    If m_FFFound = False And m_Next = 128 Then
                        'Send set random address command to all unaddressed DALI slave devices to allocate middle 
                        Call DaliSend(3, &HB3, False, 0, byArray, False)
                        'Send set random address command to all unaddressed DALI slave devices to allocate top 
                        Call DaliSend(3, &HB5, False, 0, byArray, False)
                    End If

                    'The compare function is used first to see if a FFFFFF address exists and then 
                    'to see if addresses below this exist
                    Call DaliSend(3, &HA9, False, 0, byArray, False)
                    ' Only a three-byte reply is evaluated. Any other length leaves the bounds and
                    ' m_SearchType unchanged, so the same step repeats on the next tick. Bit 0 of
                    ' the first byte decides which bound moves: when it is set, the probe becomes
                    ' the new top; otherwise it becomes the new bottom.
                    If byArray.Length = 3 Then
                        If GetBit(byArray(0), 0) = True Then
                            m_H_Top = m_Next
                            m_FFFound = True
                            If m_H_Top = m_H_Bottom Then
                                m_H_Top = m_H_Top - 1
                                m_SearchType = 2
                                m_FFFound = False
                            End If

                        Else
                            'This is not required as the responses are analysed using the GetBit function above
                            'If the value sent is less than present values of the address then will get a yes answer
                            'and the top value will be decreased until the address being checked is in the middle
                            'range of the numbers

                            m_H_Bottom = m_Next
                            ' The high byte is settled once top and bottom are less than 2 apart.
                            ' For example, top 130 and bottom 129 differ by 1, so top is set to
                            ' 129 and the search moves on to step 2.
                            If CByte(m_H_Top - m_H_Bottom) < 2 Then
                                If CByte(m_H_Top - m_H_Bottom) = 1 Then
                                    m_SearchType = 2
                                    m_H_Top = m_H_Bottom
                                    m_FFFound = False
                                End If
                                If m_H_Top = m_H_Bottom Then
                                    m_SearchType = 2
                                End If
                            End If
                        End If
                    End If

                Case 2
                    m_FFFound = True
                    'END_1
                    ' Send out the high bit top byte and set random address
                    Call DaliSend(3, &HB1, False, m_H_Top, byArray, False)
                    ' The high search byte is now fixed at m_H_Top for the rest of the middle and
                    ' low byte search.
                    m_SearchType += 1

                Case 3
                    'Send a random address out on the DALI line
                    m_Next = NextAddress()
                    'Send out the high bit top byte
                    Call DaliSend(3, &HB3, False, m_Next, byArray, False)

                    'The compare function is used first to see if a FFFFFF address exists and then 
                    'to see if addresses below this exist
                    Call DaliSend(3, &HA9, False, 0, byArray, False)
                    If byArray.Length = 3 Then
                        If byArray.Length = 3 Then
                            If GetBit(byArray(0), 0) = True Then
                                m_M_Top = m_Next
                                m_FFFound = True
                                If m_M_Top = m_M_Bottom Then
                                    m_M_Top = m_M_Top - 1
                                    m_SearchType = 4
                                    m_FFFound = False
                                End If
                            Else
                                'QUERY_2 with NO response
                                If m_FFFound = True Then
                                    ' m_M_Bottom moves only after a device has already answered in
                                    ' this stage. Until then, a no-answer probe lowers m_M_Top
                                    ' instead.
                                    m_M_Bottom = m_Next
                                Else
                                    m_M_Top = m_Next
                                End If
                                If CByte(m_M_Top - m_M_Bottom) < 2 Then
                                    If CByte(m_M_Top - m_M_Bottom) = 1 Then
                                        m_SearchType = 4
                                        m_M_Top = m_M_Bottom
                                        m_FFFound = False
                                    End If
                                    If m_M_Top = m_M_Bottom Then
                                        m_SearchType = 4
                                    End If
                                End If
                            End If
                        End If
                    End If

                Case 4
                    m_FFFound = True
                    'Addresses still detected so program the next short address
                    Call DaliSend(3, &HB3, False, m_M_Top, byArray, False)
                    m_SearchType += 1

                Case 5
                    'Send a random address out on the DALI line
                    m_Next = NextAddress()
                    'Send out the high bit top byte
                    Call DaliSend(3, &HB5, False, m_Next, byArray, False)

                    'The compare function is used first to see if a FFFFFF address exists and then 
                    'to see if addresses below this exist
                    Call DaliSend(3, &HA9, False, 0, byArray, False)
                    If byArray.Length = 3 Then
                        If byArray.Length = 3 Then
                            If GetBit(byArray(0), 0) = True Then
                                m_L_Top = m_Next
                                m_FFFound = True
                                If m_L_Top = m_L_Bottom Then
                                    m_L_Top = m_L_Top - 1
                                    m_SearchType = 6
                                    m_FFFound = False
                                End If
                            Else
                                'QUERY_3 with NO response
                                If m_FFFound = True Then
                                    m_L_Bottom = m_Next
                                Else
                                    m_L_Top = m_Next
                                End If
                                If CByte(m_L_Top - m_L_Bottom) < 2 Then
                                    If CByte(m_L_Top - m_L_Bottom) = 1 Then
                                        m_SearchType = 6
                                        m_L_Top = m_L_Bottom
                                        m_FFFound = False
                                    End If
                                    If m_L_Top = m_L_Bottom Then
                                        m_SearchType = 6
                                    End If
                                End If
                            End If
                        End If
                    End If

                Case 6
                    'Addresses still detected so program the next short address
                    m_FFFound = False
                    ' The low byte is sent as m_L_Top + 1, not m_L_Top. When m_L_Top is 255 the
                    ' sum does not fit a byte, so CByte throws and the catch below stops the
                    ' search.
                    Call DaliSend(3, &HB5, False, CByte(m_L_Top + 1), byArray, False)
                    ' Try to set short address if possible
                    Call SetAddress()

                    ' Replace mode needs exactly one device, so the search ends after the first
                    ' address is set. Otherwise the state resets to step 1 and a full search
                    ' starts again for the next unaddressed device.
                    If m_ReplaceMode = True Then
                        'Replace mode is complete and one address has been found
                        tmrShortAddress.Stop()
                        'Send stop to DALI device so it does not move off to another random address
                        EndSearch()

                        'Turn off the inhibit
                        Call m_Cyvetia.InhibitReset()
                    Else
                        m_SearchType = 1
                        m_FFFound = False
                        Call SetFullSearch()
                    End If
            End Select

        Catch t
            'Display the error information
            Console.WriteLine("tmrShortAddress " & t.Message)

            'Turn off the inhibit
            tmrShortAddress.Stop()
            ' Any exception stops the timer and clears the inhibit, so a failed search does not
            ' keep sending on the bus.
            Call m_Cyvetia.InhibitReset()
        End Try

    End Sub
    ''' <summary>
    ''' Same search steps as ShortAddress. The only difference is that step 6 assigns the address
    ''' through SetAddressEnhanced.
    ''' </summary>
    Private Sub ShortAddressEnhanced()
        Dim byArray() As Byte = Nothing
        Dim t As Exception
        Dim t1 As Exception

        'The purpose of this subroutine is not to identify all devices on the bus but to find 
        'all new devices which have not been assigned a short address

        'Increment progress bar on the scanning tab
        Try
            ' A failure while stepping resets the bar. The search below runs either way.
            If pbScanEnhanced.Value + 1 = pbScanEnhanced.Maximum Then
                pbScanEnhanced.Value = pbScanEnhanced.Minimum
            Else
                pbScanEnhanced.Value = pbScanEnhanced.Value + 1
            End If
        Catch t
            'Reset the progress bar
            pbScanEnhanced.Value = pbScanEnhanced.Minimum
        End Try

        'Detect the presence of devices that have not been assigned a short address       
        Try
            Select Case m_SearchType

                Case 1
                    'Send a random address out on the DALI line
                    m_Next = NextAddress()
                    'Send set random address command to all unaddressed DALI slave devices to allocate bottom 
                    Call DaliSend(3, &HB1, False, m_Next, byArray, False)
                    If m_FFFound = False And m_Next = 128 Then
                        'Send set random address command to all unaddressed DALI slave devices to allocate middle 
                        Call DaliSend(3, &HB3, False, 0, byArray, False)
                        'Send set random address command to all unaddressed DALI slave devices to allocate top 
                        Call DaliSend(3, &HB5, False, 0, byArray, False)
                    End If

                    'The compare function is used first to see if a FFFFFF address exists and then 
                    'to see if addresses below this exist
                    Call DaliSend(3, &HA9, False, 0, byArray, False)
                    If byArray.Length = 3 Then
                        If GetBit(byArray(0), 0) Then
                            m_H_Top = m_Next
                            m_FFFound = True
                            If m_H_Top = m_H_Bottom Then
                                m_H_Top = m_H_Top - 1
                                m_SearchType = 2
                                m_FFFound = False
                            End If

                        Else
                            'This is not required as the responses are analysed using the GetBit function above
                            'If the value sent is less than present values of the address then will get a yes answer
                            'and the top value will be decreased until the address being checked is in the middle
                            'range of the numbers

                            m_H_Bottom = m_Next
                            If CByte(m_H_Top - m_H_Bottom) < 2 Then
                                If CByte(m_H_Top - m_H_Bottom) = 1 Then
                                    m_SearchType = 2
                                    m_H_Top = m_H_Bottom
                                    m_FFFound = False
                                End If
                                If m_H_Top = m_H_Bottom Then
                                    m_SearchType = 2
                                End If
                            End If
                        End If
                    End If

                Case 2
                    m_FFFound = True
                    'END_1
                    ' Send out the high bit top byte and set random address
                    Call DaliSend(3, &HB1, False, m_H_Top, byArray, False)
                    m_SearchType += 1

                Case 3
                    'Send a random address out on the DALI line
                    m_Next = NextAddress()
                    'Send out the high bit top byte
                    Call DaliSend(3, &HB3, False, m_Next, byArray, False)

                    'The compare function is used first to see if a FFFFFF address exists and then 
                    'to see if addresses below this exist
                    Call DaliSend(3, &HA9, False, 0, byArray, False)
                    If byArray.Length = 3 Then
                        If byArray.Length = 3 Then
                            If GetBit(byArray(0), 0) = True Then
                                m_M_Top = m_Next
                                m_FFFound = True
                                If m_M_Top = m_M_Bottom Then
                                    m_M_Top = m_M_Top - 1
                                    m_SearchType = 4
                                    m_FFFound = False
                                End If
                            Else
                                'QUERY_2 with NO response
                                If m_FFFound = True Then
                                    m_M_Bottom = m_Next
                                Else
                                    m_M_Top = m_Next
                                End If
                                If CByte(m_M_Top - m_M_Bottom) < 2 Then
                                    If CByte(m_M_Top - m_M_Bottom) = 1 Then
                                        m_SearchType = 4
                                        m_M_Top = m_M_Bottom
                                        m_FFFound = False
                                    End If
                                    If m_M_Top = m_M_Bottom Then
                                        m_SearchType = 4
                                    End If
                                End If
                            End If
                        End If
                    End If

                Case 4
                    m_FFFound = True
                    'Addresses still detected so program the next short address
                    Call DaliSend(3, &HB3, False, m_M_Top, byArray, False)
                    m_SearchType += 1

                Case 5
                    'Send a random address out on the DALI line
                    m_Next = NextAddress()
                    'Send out the high bit top byte
                    Call DaliSend(3, &HB5, False, m_Next, byArray, False)

                    'The compare function is used first to see if a FFFFFF address exists and then 
                    'to see if addresses below this exist
                    Call DaliSend(3, &HA9, False, 0, byArray, False)
                    If byArray.Length = 3 Then
                        If byArray.Length = 3 Then
                            If GetBit(byArray(0), 0) = True Then
                                m_L_Top = m_Next
                                m_FFFound = True
                                If m_L_Top = m_L_Bottom Then
                                    m_L_Top = m_L_Top - 1
                                    m_SearchType = 6
                                    m_FFFound = False
                                End If
                            Else
                                'QUERY_3 with NO response
                                If m_FFFound = True Then
                                    m_L_Bottom = m_Next
                                Else
                                    m_L_Top = m_Next
                                End If
                                If CByte(m_L_Top - m_L_Bottom) < 2 Then
                                    If CByte(m_L_Top - m_L_Bottom) = 1 Then
                                        m_SearchType = 6
                                        m_L_Top = m_L_Bottom
                                        m_FFFound = False
                                    End If
                                    If m_L_Top = m_L_Bottom Then
                                        m_SearchType = 6
                                    End If
                                End If
                            End If
                        End If
                    End If

                Case 6
                    'Addresses still detected so program the next short address
                    m_FFFound = False
                    Call DaliSend(3, &HB5, False, CByte(m_L_Top + 1), byArray, False)
                    ' Try to set short address if possible
                    Call SetAddressEnhanced()

                    ' Replace mode stops after one device, as in ShortAddress.
                    If m_ReplaceMode = True Then
                        'Replace mode is complete and one address has been found
                        tmrShortAddress.Stop()
                        'Send stop to DALI device so it does not move off to another random address
                        EndSearch()
                        'Turn off the inhibit
                        Call m_Cyvetia.InhibitReset()
                    Else
                        m_SearchType = 1
                        m_FFFound = False
                        Call SetFullSearch()
                    End If
            End Select
        Catch t1
            'Display the error information
            Console.WriteLine("tmrShortAddress " & t1.Message)

            'Turn off the inhibit
            tmrShortAddress.Stop()
            ' Any exception in the search stops the timer and clears the inhibit.
            Call m_Cyvetia.InhibitReset()
        End Try


    End Sub
	
	
End Class
