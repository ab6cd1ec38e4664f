Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ' Instance of the sound object to hold the system tones.

    ''' <summary>
    ''' Exchanges the cached fields of two control gear slots and pushes both back to m_DALILine, so
    ''' the list and the line data agree after a swap.
    ''' </summary>
    Private Sub SwapData(ByVal bytFrom As Byte, ByVal bytTo As Byte)

        'Swap devices in the ECG arrayconfiguration arrays
        Dim bytQueryTo As Byte
        Dim bytControlTo As Byte
        Dim bytStatusTo As Byte
        Dim bytStatus2To As Byte
        Dim bytVersionTo As Byte
        Dim iGroupsTo As Integer

        'Take a copy of the destination device
        bytQueryTo = ECGArray(bytTo).QueryResult
        bytControlTo = ECGArray(bytTo).DeviceType
        bytVersionTo = ECGArray(bytTo).Version
        bytStatusTo = ECGArray(bytTo).Status
        bytStatus2To = ECGArray(bytTo).Status2
        iGroupsTo = ECGArray(bytTo).Groups

        'Move the from device to the to device
        ECGArray(bytTo).QueryResult = ECGArray(bytFrom).QueryResult
        ECGArray(bytTo).DeviceType = ECGArray(bytFrom).DeviceType
        ECGArray(bytTo).Version = ECGArray(bytFrom).Version
        ECGArray(bytTo).Status = ECGArray(bytFrom).Status
        ECGArray(bytTo).Status2 = ECGArray(bytFrom).Status2
        ECGArray(bytTo).Groups = ECGArray(bytFrom).Groups

        'Move the to device to the from device
        ECGArray(bytFrom).QueryResult = bytQueryTo
        ECGArray(bytFrom).DeviceType = bytControlTo
        ECGArray(bytFrom).Version = bytVersionTo
        ECGArray(bytFrom).Status = bytStatusTo
        ECGArray(bytFrom).Status2 = bytStatus2To
        ECGArray(bytFrom).Groups = iGroupsTo

        'Update the records
        SetECG(bytFrom)
        SetECG(bytTo)

    End Sub


    ''' <summary>
    ''' Same exchange as SwapData, but on the enhanced device cache, pushed through SetECD.
    ''' </summary>
    Private Sub SwapDataEnhanced(ByVal bytFrom As Byte, ByVal bytTo As Byte)

        'Swap devices in the ECG arrayconfiguration arrays
        Dim bytQueryTo As Byte
        Dim bytControlTo As Byte
        Dim bytStatusTo As Byte
        Dim bytStatus2To As Byte
        Dim bytVersionTo As Byte
        Dim iGroupsTo As Integer


        'Take a copy of the destination device
        bytQueryTo = ECDArray(bytTo).QueryResult
        bytControlTo = ECDArray(bytTo).DeviceType
        bytVersionTo = ECDArray(bytTo).Version
        bytStatusTo = ECDArray(bytTo).Status
        bytStatus2To = ECDArray(bytTo).Status2
        iGroupsTo = ECDArray(bytTo).Groups

        'Move the from device to the to device
        ECDArray(bytTo).QueryResult = ECDArray(bytFrom).QueryResult
        ECDArray(bytTo).DeviceType = ECDArray(bytFrom).DeviceType
        ECDArray(bytTo).Version = ECDArray(bytFrom).Version
        ECDArray(bytTo).Status = ECDArray(bytFrom).Status
        ECDArray(bytTo).Status2 = ECDArray(bytFrom).Status2
        ECDArray(bytTo).Groups = ECDArray(bytFrom).Groups

        'Move the to device to the from device
        ECDArray(bytFrom).QueryResult = bytQueryTo
        ECDArray(bytFrom).DeviceType = bytControlTo
        ECDArray(bytFrom).Version = bytVersionTo
        ECDArray(bytFrom).Status = bytStatusTo
        ECDArray(bytFrom).Status2 = bytStatus2To
        ECDArray(bytFrom).Groups = iGroupsTo

        'Update the records
        SetECD(bytFrom)
        SetECD(bytTo)

    End Sub

    ''' <summary>
    ''' Clear all the control gear from the array
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearECGArray()

        Dim bytLoop As Integer

        'For each slave
        For bytLoop = 0 To 63
            'Clear the device
            ClearData(CByte(bytLoop))
        Next

    End Sub


    Private Sub ClearECDArray()

        Dim bytLoop As Integer

        'For each enhanced slave
        For bytLoop = 0 To 63
            'Clear the device
            ClearDataEnhanced(CByte(bytLoop))
        Next

    End Sub

    ''' <summary>
    ''' Clear a device from the array
    ''' </summary>
    ''' <param name="bytAddress"></param>
    ''' <remarks></remarks>
    Private Sub ClearData(ByVal bytAddress As Byte)

        'Clear the data from the array
#Disable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
        ECGArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND
#Enable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
        ' &HFF marks each byte field as unknown; Groups goes to 0, meaning no group membership.
        ECGArray(bytAddress).DeviceType = &HFF
        ECGArray(bytAddress).Version = &HFF
        ECGArray(bytAddress).Status = &HFF
        ECGArray(bytAddress).Status2 = &HFF
        ECGArray(bytAddress).Groups = 0
        ' The cleared record is pushed to m_DALILine too, or a later save would still hold the old
        ' device.
        SetECG(bytAddress)

    End Sub

    Private Sub ClearDataEnhanced(ByVal bytAddress As Byte)

        'Clear the data from the array
#Disable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
        ECDArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND
#Enable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
        ECDArray(bytAddress).DeviceType = &HFF
        ECDArray(bytAddress).Version = &HFF
        ECDArray(bytAddress).Status = &HFF
        ECDArray(bytAddress).Status2 = &HFF
        ECDArray(bytAddress).Groups = 0
        SetECD(bytAddress)

    End Sub

    ''' <summary>
    ''' Copy a device into the system
    ''' </summary>
    ''' <param name="btAddress"></param>
    ''' <remarks></remarks>
    ''' 
    Private Function PrimeECGObject(ByVal btAddress As Byte) As RenleLio.ECG

        Dim ecgTemp As New RenleLio.ECG

        ' Locate the missing device and update internal list
        'Copy slave data to external object and push
        ecgTemp.Address = btAddress
        ecgTemp.Extended = False
#Disable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
        ecgTemp.QueryResult = ECGArray(btAddress).QueryResult
#Enable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
        ecgTemp.DeviceType = ECGArray(btAddress).DeviceType
        ecgTemp.Groups = ECGArray(btAddress).Groups
        ecgTemp.SerialNumber = ECGArray(btAddress).SerialNumber
        ecgTemp.Status = ECGArray(btAddress).Status
        ecgTemp.Status2 = ECGArray(btAddress).Status2
        ecgTemp.Version = ECGArray(btAddress).Version

        Return ecgTemp

    End Function

    ''' <summary>
    ''' Builds the extended record for an enhanced device.
    ''' </summary>
    Private Function PrimeECDObject(btAddress As Byte) As RenleLio.ECG

        Dim ecgTemp As RenleLio.ECG

        ' An existing record from the line is reused so its other data is kept. If the lookup
        ' throws, a fresh record is used and only the fields below are set.
        Try
            ecgTemp = m_DALILine.GetECGs(btAddress, True)
        Catch ex As Exception
            ecgTemp = New RenleLio.ECG
        End Try

        Dim btVersion As Short
        Dim btFirmware As Short
        Dim btFirmware2 As Short

        ' Locate the missing device and update internal list
        'Copy slave data to external object and push
        ecgTemp.Address = btAddress
        ecgTemp.Extended = True
#Disable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
        ecgTemp.QueryResult = ECDArray(btAddress).QueryResult
#Enable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
        ecgTemp.DeviceType = ECDArray(btAddress).DeviceType
        ecgTemp.Groups = ECDArray(btAddress).Groups
        ecgTemp.SerialNumber = ECDArray(btAddress).SerialNumber
        ecgTemp.Status = ECDArray(btAddress).Status
        ecgTemp.Status2 = ECDArray(btAddress).Status2
        ecgTemp.Version = ECDArray(btAddress).Version

        'We store the CYVETIA version in the main and extended version fields as version and firmware.
        btFirmware = ECDArray(btAddress).Firmware
        btFirmware2 = ECDArray(btAddress).Firmware2
        ' Firmware is the high byte and Firmware2 the low byte. For example, Firmware 2 and
        ' Firmware2 5 give (2 << 8) + 5 = 517, which is &H0205.
        btVersion = (btFirmware << 8) + btFirmware2
#Disable Warning BC42016 ' Conversion from 'Short' to 'UInteger' may lose precision
        ecgTemp.VersionNumber = btVersion
#Enable Warning BC42016 ' Conversion from 'Short' to 'UInteger' may lose precision
#Disable Warning BC42016 ' Conversion from 'Short' to 'UInteger' may lose precision
        ecgTemp.ExtendedVersion = ECDArray(btAddress).ExtendedVersion
#Enable Warning BC42016 ' Conversion from 'Short' to 'UInteger' may lose precision
        ecgTemp.SwitchCount = ECDArray(btAddress).SwitchCount
        ecgTemp.SlaveType = ECDArray(btAddress).SlaveType 'V2.2.4 store the type of enhanced slave

        Return ecgTemp

    End Function


    ''' <summary>
    ''' Copies cache slot btAddress into m_DALILine. ClearData, SwapData and the other edits all go
    ''' through here.
    ''' </summary>
    Private Sub SetECG(ByVal btAddress As Byte)

        Dim ecg As RenleLio.ECG

        ' Locate the missing device and update internal list
        'Copy slave data to external object and push
        ecg = PrimeECGObject(btAddress)
        m_DALILine.AddECGs(ecg)

    End Sub

    Private Sub SetECD(ByVal btAddress As Byte)

        Dim ecg As RenleLio.ECG
        ' Locate the missing device and update internal list
        'Copy slave data to external object and push
        ecg = PrimeECDObject(btAddress)
        m_DALILine.AddECGs(ecg)

    End Sub

    ''' <summary>
    ''' Load the device data from the internal structure
    ''' </summary>
    ''' <param name="btAddress"></param>
    ''' <remarks></remarks>
    Private Sub PrimeInternalECG(ByVal btAddress As Byte)

        With m_DALILine.ECGList(btAddress)
#Disable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
            ECGArray(btAddress).QueryResult = .QueryResult
#Enable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
            ECGArray(btAddress).DeviceType = .DeviceType
            ECGArray(btAddress).Groups = .Groups
            ECGArray(btAddress).SerialNumber = .SerialNumber
            ECGArray(btAddress).Status = .Status
            ECGArray(btAddress).Status2 = .Status2
            ECGArray(btAddress).Version = .Version
        End With

    End Sub


    ''' <summary>
    ''' Loads an enhanced slot from the line data, including the first four targets of profile 0 as
    ''' EnhancedGroups(0) to (3).
    ''' </summary>
    Private Sub PrimeInternalECD(ByVal btAddress As Byte)

        Dim ecdItem As RenleLio.ECG = m_DALILine.ECDList(btAddress)

        With ecdItem
#Disable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
            ECDArray(btAddress).QueryResult = .QueryResult
#Enable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
            ECDArray(btAddress).DeviceType = .DeviceType
            ECDArray(btAddress).Groups = .Groups
            ECDArray(btAddress).SerialNumber = .SerialNumber
            ECDArray(btAddress).Status = .Status
            ECDArray(btAddress).Status2 = .Status2
            ECDArray(btAddress).Version = .Version
            'V2.2.4 fix firmware version
#Disable Warning BC42016 ' Conversion from 'UInteger' to 'Short' may lose precision
            ECDArray(btAddress).VersionNumber = .VersionNumber
#Enable Warning BC42016 ' Conversion from 'UInteger' to 'Short' may lose precision
#Disable Warning BC42016 ' Conversion from 'UInteger' to 'Short' may lose precision
            ECDArray(btAddress).ExtendedVersion = .ExtendedVersion
#Enable Warning BC42016 ' Conversion from 'UInteger' to 'Short' may lose precision
            ECDArray(btAddress).SwitchCount = .SwitchCount
            ECDArray(btAddress).SlaveType = .SlaveType
            ' Profiles may not have been read from the device yet. Any exception leaves
            ' EnhancedGroups as they were while the scalar fields above stay updated.
            Try
                'Update the groups collection
                If TypeOf ecdItem Is RenleLio.CyvetiaSwitchECD Then
                    With CType(ecdItem, RenleLio.CyvetiaSwitchECD)
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(0) = .Profiles(0).SwitchTargets(0).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(1) = .Profiles(0).SwitchTargets(1).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(2) = .Profiles(0).SwitchTargets(2).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(3) = .Profiles(0).SwitchTargets(3).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                    End With
                End If
                If TypeOf ecdItem Is RenleLio.CyvetiaSensorECD Then
                    With CType(ecdItem, RenleLio.CyvetiaSensorECD)
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(0) = .Profiles(0).SensorTargets(0).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(1) = .Profiles(0).SensorTargets(1).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(2) = .Profiles(0).SensorTargets(2).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(3) = .Profiles(0).SensorTargets(3).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                    End With
                End If
                If TypeOf ecdItem Is RenleLio.CyvetiaPEECD Then
                    With CType(ecdItem, RenleLio.CyvetiaSensorECD)
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(0) = .Profiles(0).SensorTargets(0).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(1) = .Profiles(0).SensorTargets(1).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(2) = .Profiles(0).SensorTargets(2).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(3) = .Profiles(0).SensorTargets(3).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                    End With
                End If
                If TypeOf ecdItem Is RenleLio.CyvetiaDC0402ECD Then
                    With CType(ecdItem, RenleLio.CyvetiaDC0402ECD)
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(0) = .Profiles(0).Profiles(0).SwitchTargets(0).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(1) = .Profiles(0).Profiles(0).SwitchTargets(1).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(2) = .Profiles(0).Profiles(0).SwitchTargets(2).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
#Disable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                        ECDArray(btAddress).EnhancedGroups(3) = .Profiles(0).Profiles(0).SwitchTargets(3).Target
#Enable Warning BC42016 ' Conversion from 'Group' to 'Byte' may lose precision
                    End With
                End If


            Catch ex As Exception
                'not yet read
            End Try
        End With

    End Sub

    ''' <summary>
    ''' Merge the data from the internal structure
    ''' </summary>
    ''' <param name="btAddress"></param>
    ''' <remarks></remarks>
    Private Sub MergeInternalECG(ByVal btAddress As Byte)

        With m_DALILine.ECGList(btAddress)
            If ECGArray(btAddress).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND Then
#Disable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
                ECGArray(btAddress).QueryResult = .QueryResult
#Enable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
                ECGArray(btAddress).DeviceType = .DeviceType
                ECGArray(btAddress).Groups = .Groups
                ECGArray(btAddress).SerialNumber = .SerialNumber
                ECGArray(btAddress).Status = .Status
                ECGArray(btAddress).Status2 = .Status2
                ECGArray(btAddress).Version = .Version
                ECGArray(btAddress).VersionNumber = .VersionNumber
                ECGArray(btAddress).ExtendedVersion = .ExtendedVersion
            End If
        End With
    End Sub

    ''' <summary>
    ''' Enhanced version of MergeInternalECG. It also copies version, switch count and slave type,
    ''' but only into slots the scan did not find.
    ''' </summary>
    Private Sub MergeInternalECD(ByVal btAddress As Byte)

        With m_DALILine.ECDList(btAddress)
            If ECDArray(btAddress).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND Then
#Disable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
                ECDArray(btAddress).QueryResult = .QueryResult
#Enable Warning BC42016 ' Conversion from 'Integer' to 'Byte' may lose precision
                ECDArray(btAddress).DeviceType = .DeviceType
                ECDArray(btAddress).Groups = .Groups
                ECDArray(btAddress).SerialNumber = .SerialNumber
                ECDArray(btAddress).Status = .Status
                ECDArray(btAddress).Status2 = .Status2
                ECDArray(btAddress).Version = .Version
#Disable Warning BC42016 ' Conversion from 'UInteger' to 'Short' may lose precision
                ECDArray(btAddress).VersionNumber = .VersionNumber
#Enable Warning BC42016 ' Conversion from 'UInteger' to 'Short' may lose precision
#Disable Warning BC42016 ' Conversion from 'UInteger' to 'Short' may lose precision
                ECDArray(btAddress).ExtendedVersion = .ExtendedVersion
#Enable Warning BC42016 ' Conversion from 'UInteger' to 'Short' may lose precision
                ECDArray(btAddress).SwitchCount = .SwitchCount
                ECDArray(btAddress).SlaveType = .SlaveType
            End If
        End With
    End Sub

    ''' <summary>
    ''' Stops scanning, identify and selection polling when the page is left, so none of them keeps
    ''' running behind another page.
    ''' </summary>
    Private Sub wizAnalyzeEnhanced_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles wizAnalyzeEnhanced.Leave

        ' The progress bar is reset only if a scan was actually running.
        If tmrScan.Enabled Then
            tmrScan.Stop()
            pbScanEnhanced.Value = 0
        End If
        tmrIdentify.Stop()
        tmrPollSelect.Enabled = False
    End Sub

    ''' <summary>
    ''' Asks for an address, confirms, then clears one enhanced device or, with address 255, all of
    ''' them.
    ''' </summary>
    Private Sub DoClearEnhanced()

        Dim wizParent As frmAddress
        Dim strText As String
        Dim bAllDevices As Boolean
        Dim bytAddress As Byte

        wizParent = New frmAddress

        bAllDevices = False
        ' With nothing selected the dialog opens with 255, which here means all devices.
        If lvwDevicesEnhanced.SelectedItems.Count = 0 Then
            wizParent.Address = 255
        Else
            bytAddress = lvwDevicesEnhanced.FocusedItem.Tag
            wizParent.Address = bytAddress
        End If

        If wizParent.ShowDialog(Me) = DialogResult.OK Then

            bytAddress = wizParent.Address
            If bytAddress = 255 Then
                strText = "Do you really want to clear all addressed devices from the DALI line?"
                bAllDevices = True
            Else
                strText = "Do you really want to clear the address '" + bytAddress.ToString("00") + "' from the DALI line?"
            End If
        Else
            ' An empty text marks a cancelled dialog and makes the method exit after the dialog is
            ' disposed.
            strText = ""
        End If

        wizParent.Dispose()

        If strText.Length = 0 Then Exit Sub

        If MessageBox.Show(strText, "Clear Address", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            If bAllDevices Then
                ' After clearing every address the cache and list are emptied and a new scan is
                ' started, so the list is rebuilt from what is actually on the line.
                RemoveShortAddressEnhanced(255)

                ClearECDArray()

                lvwDevicesEnhanced.Items.Clear()
                lvwDevicesEnhanced.Groups.Clear()
                butScan.PerformClick()
            Else
                ' Single clear: the line, the cache slot and the list rows for that address are
                ' updated together.
                RemoveShortAddressEnhanced(bytAddress)
                ClearDataEnhanced(bytAddress)
                RemoveListItems(lvwDevicesEnhanced, bytAddress)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Changes the address of the one selected enhanced device. If the target is free the device is
    ''' moved. If it is in use, the device is swapped with it, or duplicated onto it when Ctrl is
    ''' held.
    ''' </summary>
    Private Sub DoChanceEnhanced()

        Dim bytNewAddress As Byte
        Dim bytOldAddress As Byte
        Dim bytIndex As Byte
        Dim strText As String
        Dim strReply As String

        If lvwDevicesEnhanced.SelectedItems.Count <> 1 Then
            strText = "To change the address of a device you must select one device from the " + lblDevicesTitle.Text + " list."
            MessageBox.Show(strText, "Change Address", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        bytOldAddress = lvwDevicesEnhanced.SelectedItems(0).Tag
        strText = "Enter the new address for the device " + bytOldAddress.ToString + "."
        strReply = InputBox(strText, "Change Address", bytOldAddress.ToString)
        If strReply.Length = 0 Then Exit Sub
        ' Only 0 to 63 are accepted because that is the short address range the arrays cover.
        If Not Byte.TryParse(strReply, bytNewAddress) OrElse bytNewAddress > 63 Then
            strText = "Invalid address." + vbCrLf + "Enter an address between 0 and 63."
            MessageBox.Show(strText, "Invalid Address", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        If bytNewAddress = bytOldAddress Then
            strText = "The new address is the same as the old address." + vbCrLf + "No action has been taken."
            MessageBox.Show(strText, "Change Address", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The line itself is queried, not the list, to learn whether the new address is taken.
        If m_Cyvetia.QueryAddressEnhanced(bytNewAddress) Then
            'Address already exists
            If (Control.ModifierKeys And Keys.Control) <> 0 Then
                'Cyvetia doesn't change the address, it duplicates it
                strText = "Address " + bytNewAddress.ToString + " already exists." + vbCrLf + "Do you want to create a duplicate address " + bytNewAddress.ToString + "?"
                ' Defaults to No, so pressing Enter does not create a duplicate.
                If MessageBox.Show(strText, "Duplicate Address", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    Cursor.Current = Cursors.WaitCursor

                    MoveAddressEnhanced(bytOldAddress, bytNewAddress)

                    'Clear the current control type
                    ECDArray(bytNewAddress).QueryResult = clsECG.ResultEnum.RESULT_ERROR

                    ' Display style 2 rebuilds the whole list. The other styles only retag the
                    ' selected row in place.
                    If My.Settings.DisplayStyle = 2 Then
                        RefreshListViewEnhanced()
                    Else
                        With lvwDevicesEnhanced.SelectedItems(0)
                            .Tag = bytNewAddress
                            .Text = bytNewAddress.ToString("00")
                        End With

                    End If
                    'Sort the List box
                    lvwColumnSorter.Order = SortOrder.Ascending
                    lvwColumnSorter.SortColumn = 0

                    lvwDevicesEnhanced.Sort()
                    SoundInst.PlaySoundFile("notify.wav")
                    Cursor.Current = Cursors.Default
                End If
            Else
                'Cyvetia swaps the addresses
                strText = "Address " + bytNewAddress.ToString + " already exists." + vbCrLf + "Do you want to swap address " + bytOldAddress.ToString + " with address " + bytNewAddress.ToString + "?"
                If MessageBox.Show(strText, "Swap Addresses", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Cursor.Current = Cursors.WaitCursor
                    ' On failure the list is left untouched, so it still shows the addresses
                    ' before the attempt.
                    If Not SwapAddressEnhanced(bytOldAddress, bytNewAddress) Then
                        Cursor.Current = Cursors.Default
                        strText = "Swapping address " + bytOldAddress.ToString + " with address " + bytNewAddress.ToString + " failed!"
                        MessageBox.Show(strText, "Address Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        If My.Settings.DisplayStyle = 2 Then
                            RefreshListViewEnhanced()
                        Else
                            ' FindIndex returns 255 when no row has the address. Otherwise that
                            ' row takes the old address, mirroring the swap on the line.
                            bytIndex = FindIndex(lvwDevicesEnhanced, bytNewAddress)
                            If bytIndex <> 255 Then
                                With lvwDevicesEnhanced.Items(bytIndex)
                                    .Tag = bytOldAddress
                                    .Text = bytOldAddress.ToString("00")
                                End With
                            End If
                            With lvwDevicesEnhanced.SelectedItems(0)
                                .Tag = bytNewAddress
                                .Text = bytNewAddress.ToString("00")
                            End With

                        End If
                        'Sort the List box
                        lvwColumnSorter.Order = SortOrder.Ascending
                        lvwColumnSorter.SortColumn = 0

                        lvwDevicesEnhanced.Sort()
                    End If
                    SoundInst.PlaySoundFile("notify.wav")
                    Cursor.Current = Cursors.Default
                End If
            End If
        Else
            Cursor.Current = Cursors.WaitCursor
            ' A free target gets a plain move. Failure plays the alarm sound and leaves the list
            ' unchanged.
            If Not MoveAddressEnhanced(bytOldAddress, bytNewAddress) Then
                SoundInst.PlaySoundFile("alarm.wav")
            Else
                If My.Settings.DisplayStyle = 2 Then
                    RefreshListViewEnhanced()
                Else
                    With lvwDevicesEnhanced.SelectedItems(0)
                        .Tag = bytNewAddress
                        .Text = bytNewAddress.ToString("00")
                    End With
                End If
                'Sort the List box
                lvwColumnSorter.Order = SortOrder.Ascending
                lvwColumnSorter.SortColumn = 0
                lvwDevicesEnhanced.Sort()
                SoundInst.PlaySoundFile("notify.wav")
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' The file name is the value from ExtractIPAddress, an underscore, the loop index and ".xml".
    ''' For example, loop index 0 gives "&lt;name&gt;_0.xml". The load uses the same pattern, so
    ''' both must change together.
    ''' </summary>
    Private Sub butSaveFile_Click(sender As Object, e As EventArgs)
        ' Any save error is reported in a message box.
        Try
            Dim path As String = My.Settings.ProjectFolder + "/"
            Dim sName As String = ExtractIPAddress()
            m_DALILine.PageHomeSave(m_DALILine, path & sName & "_" & cboLoop.SelectedIndex.ToString & ".xml")
        Catch ex As Exception
            MessageBox.Show("The line data could not be saved." & vbCrLf & ex.Message, "Save File", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub butLoadFile_Click(sender As Object, e As EventArgs)
        Try
            Dim path As String = My.Settings.ProjectFolder + "/"
            Dim sName As String = ExtractIPAddress()
            ' The whole line object is replaced. Both caches are then refilled from it and both
            ' lists rebuilt, so the screen shows the file contents.
            m_DALILine = m_DALILine.PageHomeLoad(path & sName & "_" & cboLoop.SelectedIndex.ToString & ".xml")
            LoadECGFromFile()
            LoadECDFromFile()
            RefreshListView()
            RefreshListViewEnhanced()
        Catch ex As Exception
            MessageBox.Show("The line data could not be loaded." & vbCrLf & ex.Message, "Load File", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub mnuControlDisplayE_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuControlDisplayE.Click

        SetDisplayStyleEnhanced(DisplayEnum.DISPLAY_NONE)

    End Sub

    Private Sub mnuDisplayDeviceTypeE_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDisplayDeviceTypeE.Click

        SetDisplayStyleEnhanced(DisplayEnum.DISPLAY_DEVICETYPE)

    End Sub

    Private Sub mnuDisplayGroupE_Click(ByVal sender As Object, ByVal e As EventArgs)

        SetDisplayStyleEnhanced(DisplayEnum.DISPLAY_GROUP)

    End Sub

    Private Sub mnuControlPropertiesE_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuControlPropertiesE.Click

        EnhancedProperties()

    End Sub

    ''' <summary>
    ''' Opens the sensor editor for the one selected row in lvwConfigEnhanced, or in the list given.
    ''' The page object is created and given the shared comms and line data before the selection
    ''' check.
    ''' </summary>
    Private Sub EnhancedProperties(Optional ByVal lvwList As ListView = Nothing)
        Dim bytAddress As Byte
        Dim bytDeviceType As Byte
        Dim SensorPage As New SensorEdit.SensorMain

        SensorPage.Cyvetia = Me.m_Cyvetia
        SensorPage.DALILine = Me.m_DALILine

        'Check for one device selected
        If lvwList Is Nothing Then lvwList = lvwConfigEnhanced
        If lvwList.SelectedItems.Count <> 1 Then
            Beep()
            Exit Sub
        End If

        ' The row Tag holds the short address, which indexes ECDArray directly.
        bytAddress = lvwList.SelectedItems(0).Tag
        SensorPage.ShortAddress = bytAddress
        bytDeviceType = ECDArray(bytAddress).DeviceType
        Console.WriteLine("Selected " & bytAddress.ToString & " " & bytDeviceType.ToString)

        SensorPage.VersionNumber = ECDArray(bytAddress).VersionNumber
        SensorPage.SerialNumber = ECDArray(bytAddress).SerialNumber

        SensorPage.SlaveType = ECDArray(bytAddress).SlaveType
        SensorPage.Peek = My.Settings.ShowQuickConfig
        SensorPage.SwitchCount = ECDArray(bytAddress).SwitchCount

        'Switch allows the user to select a DC0402 or the event switch page
        If bytDeviceType = RenleLio.DeviceCode.DALI_CYVETIA_SWITCH Then
            ' The extended switch page is used for a DC0402 or a two-switch device.
            Dim ProEvent As Boolean = (ECDArray(bytAddress).IsDC0402 Or ECDArray(bytAddress).SwitchCount = 2)
            SensorPage.ShowSwitch(ProEvent)
            ' The slave type is read back because the switch page can change it while open.
            ECDArray(bytAddress).SlaveType = SensorPage.SlaveType
        ElseIf bytDeviceType = RenleLio.DeviceCode.DALI_CYVETIA_SENSOR Then
            SensorPage.ShowSensor()
        ElseIf bytDeviceType = RenleLio.DeviceCode.DALI_CYVETIA_PIR Then
            SensorPage.ShowPIR()
        ElseIf bytDeviceType = RenleLio.DeviceCode.DALI_CYVETIA_PE Then
            SensorPage.ShowPe()
        End If

    End Sub

    Private Sub mnuControlRefreshSelectionE_Click(ByVal sender As Object, ByVal e As EventArgs)

        If Not (m_Connected) Then
            Beep()
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        ' The refresh re-reads the data first. The fast-scan setting in effect is then recorded
        ' before the list is redrawn.
        RefreshSelectedDataEnhanced(True)
        m_ScanWasFastScan = My.Settings.FastScan
        RefreshListViewEnhanced()

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub mnuControlRefreshE_Click(ByVal sender As Object, ByVal e As EventArgs)

        If Not (m_Connected) Then
            Beep()
            Exit Sub
        End If

        ' Errors during refresh are swallowed, so the cursor is always restored below.
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            RefreshSelectedDataEnhanced(True)
            m_ScanWasFastScan = My.Settings.FastScan
            RefreshListViewEnhanced()
        Catch ex As Exception

        End Try
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Clicking the progress bar cancels whichever operation is running: a scan, a find of new
    ''' devices, or both.
    ''' </summary>
    Private Sub pbScanEnhanced_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pbScanEnhanced.Click

        Dim strMessage As String
        Dim bytData() As Byte = Nothing

        If tmrScan.Enabled Then
            tmrScan.Stop()
            strMessage = "The DALI search was cancelled." & vbCrLf & lvwDevicesEnhanced.Items.Count.ToString & " addressed DALI devices found."
            MessageBox.Show(strMessage, "Search Cancelled", MessageBoxButtons.OK, MessageBoxIcon.Information)
            pbScan.Value = 0
            pbScanEnhanced.Value = 0
        End If

        ' A find for new devices was running. Its timer is stopped first so no further step is
        ' sent after the stop command.
        If tmrShortAddress.Enabled Then

            tmrShortAddress.Stop()
            m_Cyvetia.InhibitReset()

            'Stop the find
            DaliSend(3, 161, False, 0, bytData, False)

            'Flush the reply
            m_Cyvetia.InhibitReset()

            ' m_NewDevices holds the count reached before the cancel.
            strMessage = "The DALI search for new devices was cancelled." & vbCrLf & m_NewDevices.ToString & " new DALI devices found."
            MessageBox.Show(strMessage, "Find new Cancelled", MessageBoxButtons.OK, MessageBoxIcon.Information)
            pbScan.Value = 0
            pbScanEnhanced.Value = 0

        End If

    End Sub

    ''' <summary>
    ''' Same refresh as the menu entries, triggered from the analyse page button.
    ''' </summary>
    Private Sub butAnalyzeRefreshEnhanced_Click(sender As Object, e As EventArgs) Handles butAnalyzeRefreshEnhanced.Click

        If Not (m_Connected) Then
            Beep()
            Exit Sub
        End If

        Try
            Cursor.Current = Cursors.WaitCursor

            RefreshSelectedDataEnhanced(True)
            m_ScanWasFastScan = My.Settings.FastScan
            RefreshListViewEnhanced()

        Catch ex As Exception

        End Try

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Clears the selection on the gateway and removes the highlight from the lists.
    ''' </summary>
    Private Sub mnuSelectionClear_Click(sender As Object, e As EventArgs)
        m_Cyvetia.SelectionClear()
        EnhancedClearHighlight()
    End Sub

    Private Sub mnuSelectionFind_Click(sender As Object, e As EventArgs)

        Dim bytAddress As Byte
        Dim bytMyAddress As Byte

        ' The raw value from the gateway is decoded into a short address.
        bytAddress = m_Cyvetia.SelectionFind()
        Console.WriteLine("Selected address raw = " & bytAddress.ToString)
        ' The old highlight is cleared even when nothing valid is found.
        EnhancedClearHighlight()
        bytMyAddress = m_Cyvetia.DecodeSelect(bytAddress)
        ' Only 0 to 63 is a short address. Any other decoded value means no device is selected and
        ' nothing is highlighted.
        If bytMyAddress < 64 Then
            Console.WriteLine("Selected address = " & bytMyAddress.ToString)

            EnhancedSelected(bytMyAddress)

        End If

    End Sub

    ''' <summary>
    ''' User has selected a slave on the other instance
    ''' Find and select slave
    ''' </summary>
    ''' <param name="bytAddress"></param>
    ''' <remarks></remarks>
    Private Function EnhancedSelected(ByVal bytAddress As Byte) As Boolean
        EnhancedSelected = False
        ' Page index 6 shows lvwConfigEnhanced. Every other page searches lvwDevicesEnhanced.
        If Me.DaliWizard.PageIndex = 6 Then
            'We are on ID page

            For Each itemSelected As ListViewItem In lvwConfigEnhanced.Items
                If itemSelected.Tag = bytAddress Then
                    itemSelected.Selected = True
                    itemSelected.Focused = True
                    ' Focus moves to the list only on the ID page.
                    lvwConfigEnhanced.Focus()
                    Return True
                End If
            Next

        Else
            'We are on ToolPage
            For Each lvw As ListViewItem In lvwDevicesEnhanced.Items
                If lvw.Tag = bytAddress Then
                    lvw.Selected = True
                    lvw.Focused = True
                    Return True
                End If
            Next
        End If

    End Function

End Class
