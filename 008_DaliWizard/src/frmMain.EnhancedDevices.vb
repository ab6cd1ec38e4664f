' Adds the handlers for the enhanced-device side of the main wizard form. Addresses are read from
' the Tag of a selected list item and passed to the m_Cyvetia object to set or read profiles,
' identify a device, read status or poll for a physically selected device. ECDArray holds one
' entry per short address 0 to 63, and the code keeps two views of it in step: lvwDevicesEnhanced
' and lvwConfigEnhanced. The shared flags m_Enhanced and m_Connected decide which standard or
' enhanced routine a button runs and which controls are enabled. Configuration files are loaded,
' merged, saved and cleared through m_DALILine, after which both views are rebuilt.
Imports System.IO
Imports System.ComponentModel
Imports DeviceData
Imports DaliComm
Imports UtilityLibrary

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Walks the items in order and returns True at the first one whose Tag equals the address. An
    ''' empty list, or no match, leaves the result False.
    ''' </summary>
    Private Function EnhancedFind(ByVal lvwListView As ListView, ByVal bytAddress As Byte) As Boolean
        EnhancedFind = False
        For Each liItem As ListViewItem In lvwListView.Items
            If liItem.Tag = bytAddress Then
                EnhancedFind = True
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Deselects every item in both enhanced lists. The selection handlers call it before
    ''' highlighting a device, so no earlier highlight is left behind.
    ''' </summary>
    Private Sub EnhancedClearHighlight()
        For Each liItem As ListViewItem In lvwDevicesEnhanced.Items
            liItem.Selected = False
        Next
        For Each liItem As ListViewItem In lvwConfigEnhanced.Items
            liItem.Selected = False
        Next
    End Sub


    ''' <summary>
    ''' Needs exactly one selected device; otherwise it beeps and does nothing. ProfileGet returns a
    ''' zero-based profile and one is added for display, so a device in profile 0 shows "Current
    ''' Profile = 1".
    ''' </summary>
    Private Sub mnuDisplayCurrentProfile_Click(sender As System.Object, e As System.EventArgs) Handles mnuDisplayCurrentProfile.Click
        If lvwDevicesEnhanced.SelectedItems.Count <> 1 Then
            Beep()
            Return
        End If
        Dim bytAddress As Byte
        bytAddress = lvwDevicesEnhanced.SelectedItems(0).Tag
        Dim bytProfile As Byte
        bytProfile = m_Cyvetia.ProfileGet(bytAddress)
        bytProfile += 1
        MessageBox.Show("Current Profile = " + bytProfile.ToString)
    End Sub

    ''' <summary>
    ''' Menu entry "Set profile 1" sends the zero-based value 0. The three handlers below send 1, 2
    ''' and 3 for profiles 2 to 4.
    ''' </summary>
    Private Sub mnuSetProfile_Click(sender As System.Object, e As System.EventArgs) Handles mnuSetProfile1.Click
        If lvwDevicesEnhanced.SelectedItems.Count <> 1 Then
            Beep()
            Return
        End If
        Dim bytAddress As Byte
        bytAddress = lvwDevicesEnhanced.SelectedItems(0).Tag
        m_Cyvetia.ProfileSet(bytAddress, 0)
    End Sub

    Private Sub mnuSetProfile2_Click(sender As System.Object, e As System.EventArgs) Handles mnuSetProfile2.Click
        If lvwDevicesEnhanced.SelectedItems.Count <> 1 Then
            Beep()
            Return
        End If
        Dim bytAddress As Byte
        bytAddress = lvwDevicesEnhanced.SelectedItems(0).Tag
        m_Cyvetia.ProfileSet(bytAddress, 1)
    End Sub

    Private Sub mnuSetProfile3_Click(sender As System.Object, e As System.EventArgs) Handles mnuSetProfile3.Click
        If lvwDevicesEnhanced.SelectedItems.Count <> 1 Then
            Beep()
            Return
        End If
        Dim bytAddress As Byte
        bytAddress = lvwDevicesEnhanced.SelectedItems(0).Tag
        m_Cyvetia.ProfileSet(bytAddress, 2)
    End Sub

    Private Sub mnuSetProfile4_Click(sender As System.Object, e As System.EventArgs) Handles mnuSetProfile4.Click
        If lvwDevicesEnhanced.SelectedItems.Count <> 1 Then
            Beep()
            Return
        End If
        Dim bytAddress As Byte
        bytAddress = lvwDevicesEnhanced.SelectedItems(0).Tag
        m_Cyvetia.ProfileSet(bytAddress, 3)
    End Sub


    ''' <summary>
    ''' Collects every short address from 0 to 63 whose ECDArray entry is RESULT_NOTFOUND. Each
    ''' address is written as two digits, so address 5 becomes "05". The add dialog is primed with
    ''' this list so it only offers unused addresses.
    ''' </summary>
    Private Function BuildEnhancedFreeList() As ArrayList
        Dim alList As New ArrayList
        For idx As Integer = 0 To 63
            If ECDArray(idx).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND Then
                alList.Add(idx.ToString("00"))
            End If
        Next
        Return alList
    End Function


    ''' <summary>
    ''' Works on the configuration list, not the device list. After confirmation it only marks the
    ''' ECDArray entry as not found and then redraws both views, so the entry drops out of them.
    ''' </summary>
    Private Sub mnuEnhancedDeleteDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If lvwConfigEnhanced.SelectedItems.Count <> 1 Then
            Beep()
            Return
        End If
        Dim bytAddress As Byte
        bytAddress = lvwConfigEnhanced.SelectedItems(0).Tag

        Dim strMessage As String
        strMessage = "Do you really want to delete device " & bytAddress.ToString & " from the configuration file."
        If MessageBox.Show(strMessage, "Device list", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            ECDArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND
            RefreshBothEnhancedViews()
        End If

    End Sub

    Private Sub mnuDevicesVerify_Click(sender As System.Object, e As System.EventArgs)
        VerifyEnhancedView()
    End Sub

    ''' <summary>
    ''' Re-queries each device in the list and colours it by the result. A query result of 1 resets
    ''' the item to black; any other value paints it COLOR_ERROR and makes the final message report
    ''' failure.
    ''' </summary>
    Private Sub VerifyEnhancedView()
        pbScanEnhanced.Value = pbScanEnhanced.Minimum
        ' The bar cycles through 0 to 63 rather than tracking real progress. When Value+1 reaches
        ' 64 it wraps to Minimum, so a list of 70 items wraps once. Any exception from setting
        ' Value is swallowed so that the progress display cannot stop the verification.
        pbScanEnhanced.Maximum = 64
        Dim boolFailure As Boolean = False
        For Each liItem As ListViewItem In lvwDevicesEnhanced.Items
            Try
                If pbScanEnhanced.Value + 1 = pbScanEnhanced.Maximum Then
                    pbScanEnhanced.Value = pbScanEnhanced.Minimum
                Else
                    pbScanEnhanced.Value += 1
                End If
            Catch ex As Exception
            End Try
            ' The item's Tag holds the device address, and that address is the value passed to
            ' QueryDataEnhanced.
            Dim intLength As Integer = liItem.Tag

            If QueryDataEnhanced(intLength, True) <> 1 Then
                liItem.ForeColor = COLOR_ERROR
                boolFailure = True
            Else
                liItem.ForeColor = Color.Black
            End If
        Next
        SoundInst.PlaySoundFile("notify.wav")
        If boolFailure = True Then
            MessageBox.Show("Failed verification", "Verify")
        Else
            MessageBox.Show("Pass verification", "Verify")
        End If
        ' Resets the bar after the result message has been dismissed, because MessageBox.Show
        ' blocks until then.
        pbScanEnhanced.Value = 0
    End Sub


    ''' <summary>
    ''' Bus-dependent buttons follow m_Connected. m_Enhanced is set before the jump to wizard page 6
    ''' so that later shared handlers run in enhanced mode.
    ''' </summary>
    Private Sub cmdEnhanced_Click(sender As System.Object, e As System.EventArgs) Handles cmdEnhanced.Click
        butReplaceEnhanced.Enabled = m_Connected
        pbScanEnhanced.Enabled = m_Connected
        butAnalyzeRefreshEnhanced.Enabled = m_Connected
        m_Enhanced = True
        Me.DaliWizard.PageIndex = 6
    End Sub

    Private Sub butReplaceEnhanced_Click(sender As System.Object, e As System.EventArgs) Handles butReplaceEnhanced.Click
        VerifyEnhancedView()
    End Sub

    ''' <summary>
    ''' Entering the enhanced analysis page enables every device command only when a connection
    ''' exists, then rebuilds the device list. m_Enhanced is forced True here as well, so the flag
    ''' is correct even when the page is reached without cmdEnhanced.
    ''' </summary>
    Private Sub wizAnalyzeEnhanced_Enter(sender As System.Object, e As System.EventArgs) Handles wizAnalyzeEnhanced.Enter
        m_Enhanced = True
        butReplaceEnhanced.Enabled = m_Connected
        pbScanEnhanced.Enabled = m_Connected
        butAnalyzeRefreshEnhanced.Enabled = m_Connected
        cmdIdendifyEnhanced.Enabled = m_Connected
        cmdSelectEnhanced.Enabled = m_Connected
        cmdSetProfile1.Enabled = m_Connected
        cmdSetProfile2.Enabled = m_Connected
        cmdSetProfile3.Enabled = m_Connected
        cmdSetProfile4.Enabled = m_Connected
        cmdGetProfile.Enabled = m_Connected
        cmdStatus.Enabled = m_Connected
        RefreshListViewEnhanced()
    End Sub

    Private Sub lvwDevicesEnhanced_DoubleClick(sender As Object, e As System.EventArgs) Handles lvwDevicesEnhanced.DoubleClick
        EnhancedProperties(lvwDevicesEnhanced)
    End Sub

    ''' <summary>
    ''' Moving through the list with the arrow keys identifies the newly focused device. KeyUp is
    ''' used, so FocusedItem is already the new item when this runs.
    ''' </summary>
    Private Sub lvwDevicesEnhanced_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lvwDevicesEnhanced.KeyUp
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Then
            Dim bytAddress As Byte
            bytAddress = Convert.ToByte(lvwDevicesEnhanced.FocusedItem.Tag)
            IdentifyEnhanced(bytAddress)
        End If
    End Sub

    Private Sub lvwDevicesEnhanced_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_SelectedAddress = Convert.ToByte(lvwDevicesEnhanced.FocusedItem.Tag)
            IdentifyEnhanced(m_SelectedAddress)
        End If
    End Sub


    ''' <summary>
    ''' Refreshes one device's row after querying it. RESULT_NOVALID exits without touching the
    ''' list.
    ''' </summary>
    Private Sub RefreshListItemsEnhanced(ByVal bytAddress As Byte)
        Dim clsResult As Byte
        Dim liLabel As ListViewItem

        Dim lvwListView As New ListView
        lvwListView = lvwDevicesEnhanced
        clsResult = QueryDataEnhanced(bytAddress, True)
        If clsResult = clsECG.ResultEnum.RESULT_NOVALID Then Exit Sub

        ' When sorted by device type, every row whose Tag matches the address is updated. In any
        ' other display style only the focused row is updated. A RESULT_NOTFOUND only logs and
        ' beeps; the row stays in the list.
        If My.Settings.DisplayStyle = DisplayEnum.DISPLAY_DEVICETYPE Then
            For Each liLabel In lvwListView.Items
                If liLabel.Tag = bytAddress.ToString Then
                    If clsResult = clsECG.ResultEnum.RESULT_NOTFOUND Then
                        Console.WriteLine("RefreshListItems: Remove")
                        Beep()
                    Else
                        UpdateListItem(lvwListView, liLabel, bytAddress)
                    End If
                End If
            Next liLabel
        Else
            liLabel = lvwListView.FocusedItem
            If clsResult = clsECG.ResultEnum.RESULT_NOTFOUND Then
                Console.WriteLine("RefreshListItems: Remove")
                Beep()
            Else
                UpdateListItem(lvwListView, liLabel, bytAddress)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Proposes a file name for the open and save dialogs. When an IP address is available the name
    ''' is built from it and the loop index, so an IP text X with loop index 2 gives "X_2.xml".
    ''' Without one it reuses the last file name. If neither exists, or anything throws, it falls
    ''' back to the "*.xml" pattern.
    ''' </summary>
    Private Function ExtractFileName() As String

        Dim strFile As String
        strFile = "*.xml"
        Try
            Dim strIPAddress As String
            strIPAddress = ExtractIPAddress()
            If strIPAddress.Length < 1 Then
                If m_FileName.Length > 0 Then
                    strFile = m_FileName
                Else
                    strFile = "*.xml"
                End If
            Else
                strFile = strIPAddress & "_" & cboLoop.SelectedIndex.ToString & ".xml"
            End If
        Catch ex As Exception
            strFile = "*.xml"
        End Try
        Return strFile
    End Function

    ''' <summary>
    ''' Always stores IDENTIFY_MAXMIN in the settings. The menu check marks only change when "None"
    ''' was checked, so a checked MinMax or MaxOff entry keeps its mark even though the setting is
    ''' now MaxMin.
    ''' </summary>
    Private Sub mnuEnhancedIdentifyOn_Click(sender As System.Object, e As System.EventArgs) Handles mnuEnhancedIdentifyOn.Click
        My.Settings.IdentifyStyle = IdentifyEnum.IDENTIFY_MAXMIN
        If mnuIdentifyNone.Checked Then
            mnuIdentifyMaxMin.Checked = True
            mnuIdentifyNone.Checked = False
            mnuIdentifyMinMax.Checked = False
            mnuIdentifyMaxOff.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Stores IDENTIFY_NONE and moves the check mark to the "None" entry unless it is already
    ''' there.
    ''' </summary>
    Private Sub mnuEnhancedIdentifyOff_Click(sender As System.Object, e As System.EventArgs) Handles mnuEnhancedIdentifyOff.Click
        My.Settings.IdentifyStyle = IdentifyEnum.IDENTIFY_NONE
        If Not mnuIdentifyNone.Checked Then
            mnuIdentifyMaxMin.Checked = False
            mnuIdentifyMaxOff.Checked = False
            mnuIdentifyMinMax.Checked = False
            mnuIdentifyNone.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' The On/Off pair has no state of its own. Each time the menu opens, it mirrors whether
    ''' mnuIdentifyNone is checked.
    ''' </summary>
    Private Sub mnuEnhancedMenu_Popup(sender As System.Object, e As System.EventArgs) Handles mnuEnhancedMenu.Popup
        If mnuIdentifyNone.Checked Then
            mnuEnhancedIdentifyOn.Checked = False
            mnuEnhancedIdentifyOff.Checked = True
        Else
            mnuEnhancedIdentifyOn.Checked = True
            mnuEnhancedIdentifyOff.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Tab 0 is the standard gear page and any other tab is the enhanced one. m_Enhanced is set
    ''' before each Do* routine runs, so the routine and anything it triggers see the matching mode.
    ''' The next three buttons follow the same rule.
    ''' </summary>
    Private Sub butScan_Click(sender As System.Object, e As System.EventArgs) Handles butScan.Click
        If tabAnalyze.SelectedIndex = 0 Then
            m_Enhanced = False
            DoScan()
        Else
            m_Enhanced = True
            DoScanEnhanced()
        End If
    End Sub

    Private Sub butFindNew_Click(sender As System.Object, e As System.EventArgs) Handles butFindNew.Click
        If tabAnalyze.SelectedIndex = 0 Then
            m_Enhanced = False
            DoFindNew()
        Else
            m_Enhanced = True
            DoFindNewEnhanced()
        End If
    End Sub

    Private Sub butAddress_Click(sender As System.Object, e As System.EventArgs) Handles butAddress.Click
        If tabAnalyze.SelectedIndex = 0 Then
            m_Enhanced = False
            DoChange()
        Else
            m_Enhanced = True
            DoChanceEnhanced()
        End If
    End Sub

    Private Sub butClearAddresses_Click(sender As System.Object, e As System.EventArgs) Handles butClearAddresses.Click
        If tabAnalyze.SelectedIndex = 0 Then
            m_Enhanced = False
            DoClear()
        Else
            m_Enhanced = True
            DoClearEnhanced()
        End If
    End Sub

    ''' <summary>
    ''' Returns the Tag of the single selected item, or 255 with a beep when zero or several items
    ''' are selected. Because 255 is above the highest short address, callers only need the test
    ''' "address &lt; 64" to reject a missing selection.
    ''' </summary>
    Private Function GetEnhancedAddress(ByVal lvScreen As ListView) As Byte
        GetEnhancedAddress = 255
        If lvScreen.SelectedItems.Count <> 1 Then
            Beep()
            Exit Function
        End If
        Dim bytAddress As Byte
        bytAddress = lvScreen.SelectedItems(0).Tag
        GetEnhancedAddress = bytAddress
    End Function

    ''' <summary>
    ''' Sends the zero-based profile 0 (shown to the user as profile 1) to the device selected in
    ''' the configuration list. The next three buttons send 1 to 3.
    ''' </summary>
    Private Sub cmdSetProfile1_Click(sender As System.Object, e As System.EventArgs) Handles cmdSetProfile1.Click
        Dim bytAddress As Byte
        bytAddress = GetEnhancedAddress(lvwConfigEnhanced)

        If bytAddress < 64 Then
            m_Cyvetia.ProfileSet(bytAddress, 0)
        End If
    End Sub

    Private Sub cmdSetProfile2_Click(sender As System.Object, e As System.EventArgs) Handles cmdSetProfile2.Click
        Dim bytAddress As Byte
        bytAddress = GetEnhancedAddress(lvwConfigEnhanced)
        If bytAddress < 64 Then
            m_Cyvetia.ProfileSet(bytAddress, 1)
        End If
    End Sub

    Private Sub cmdSetProfile3_Click(sender As System.Object, e As System.EventArgs) Handles cmdSetProfile3.Click
        Dim bytAddress As Byte
        bytAddress = GetEnhancedAddress(lvwConfigEnhanced)
        If bytAddress < 64 Then
            m_Cyvetia.ProfileSet(bytAddress, 2)
        End If
    End Sub

    Private Sub cmdSetProfile4_Click(sender As System.Object, e As System.EventArgs) Handles cmdSetProfile4.Click
        Dim bytAddress As Byte
        bytAddress = GetEnhancedAddress(lvwConfigEnhanced)
        If bytAddress < 64 Then
            m_Cyvetia.ProfileSet(bytAddress, 3)
        End If
    End Sub

    ''' <summary>
    ''' Shows the profile as one more than the zero-based value that ProfileGet returns, so a device
    ''' in profile 2 displays "Current Profile 3".
    ''' </summary>
    Private Sub cmdGetProfile_Click(sender As System.Object, e As System.EventArgs) Handles cmdGetProfile.Click
        Dim bytAddress As Byte
        bytAddress = GetEnhancedAddress(lvwConfigEnhanced)
        If bytAddress < 64 Then
            Dim bytProfile As Byte
            bytProfile = m_Cyvetia.ProfileGet(bytAddress)
            bytProfile += 1
            txtCurrentProfile.Text = "Current Profile " + bytProfile.ToString
        End If
    End Sub

    Private Sub cmdIdendifyEnhanced_Click(sender As System.Object, e As System.EventArgs) Handles cmdIdendifyEnhanced.Click
        Dim bytAddress As Byte
        bytAddress = GetEnhancedAddress(lvwConfigEnhanced)
        If bytAddress < 64 Then
            m_Cyvetia.Identify(bytAddress)
        End If
    End Sub

    Private Sub cmdSelectEnhanced_Click(sender As System.Object, e As System.EventArgs) Handles cmdSelectEnhanced.Click
        ' The old selection is cleared before polling starts, so the first tick cannot report a
        ' stale pick. If any step throws, the error is shown and the timer may stay off.
        Try
            m_Cyvetia.SelectionClear()
            EnhancedClearHighlight()
            m_SelectStart = Date.Now
            tmrPollSelect.Enabled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Select")
        End Try
    End Sub

    ''' <summary>
    ''' Runs until a device has been selected or thirty minutes have passed since m_SelectStart.
    ''' Each tick clears the highlights and decodes the raw value from SelectionFind. A decoded
    ''' address of 0 to 63 highlights that device and stops the timer. Any other value keeps
    ''' polling, so nothing stays highlighted until a hit arrives.
    ''' </summary>
    Private Sub tmrPollSelect_Tick(sender As System.Object, e As System.EventArgs) Handles tmrPollSelect.Tick
        Dim bytAddressRaw As Byte
        bytAddressRaw = m_Cyvetia.SelectionFind()
        Console.WriteLine("Selected address raw = " + bytAddressRaw.ToString)
        EnhancedClearHighlight()
        Dim bytAddress As Byte
        bytAddress = m_Cyvetia.DecodeSelect(bytAddressRaw)
        If bytAddress < 64 Then
            Console.WriteLine("Selected address = " + bytAddress.ToString)
            EnhancedSelected(bytAddress)
            tmrPollSelect.Enabled = False
        End If
        ' Time out after thirty minutes
        If (Date.Now - m_SelectStart).TotalMinutes >= 30 Then
            tmrPollSelect.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Polling is stopped first so that no select tick fires while the properties dialog is open.
    ''' </summary>
    Private Sub cmdConfigureOptionsEnhanced_Click(sender As System.Object, e As System.EventArgs) Handles cmdConfigureOptionsEnhanced.Click
        tmrPollSelect.Enabled = False
        EnhancedProperties()
    End Sub

    Private Sub munEADisplayByNone_Click(sender As System.Object, e As System.EventArgs) Handles munEADisplayByNone.Click
        SetDisplayStyleEnhanced(DisplayEnum.DISPLAY_NONE)
    End Sub

    Private Sub mnuAEDisplayByType_Click(sender As System.Object, e As System.EventArgs) Handles mnuAEDisplayByType.Click
        SetDisplayStyleEnhanced(DisplayEnum.DISPLAY_DEVICETYPE)
    End Sub

    ''' <summary>
    ''' Performs the same settings and check-mark change as mnuEnhancedIdentifyOn_Click, including
    ''' leaving a non-None check alone.
    ''' </summary>
    Private Sub mnuAEIdentifyOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        My.Settings.IdentifyStyle = IdentifyEnum.IDENTIFY_MAXMIN
        If mnuIdentifyNone.Checked Then
            mnuIdentifyMaxMin.Checked = True
            mnuIdentifyNone.Checked = False
            mnuIdentifyMinMax.Checked = False
            mnuIdentifyMaxOff.Checked = False
        End If
    End Sub

    Private Sub mnuAEIdentifyOff_Click(sender As System.Object, e As System.EventArgs)
        My.Settings.IdentifyStyle = IdentifyEnum.IDENTIFY_NONE
        If Not mnuIdentifyNone.Checked Then
            mnuIdentifyMaxMin.Checked = False
            mnuIdentifyMaxOff.Checked = False
            mnuIdentifyMinMax.Checked = False
            mnuIdentifyNone.Checked = True
        End If
    End Sub

    Private Sub mnuAESelectionClear_Click(sender As System.Object, e As System.EventArgs)
        m_Cyvetia.SelectionClear()
        EnhancedClearHighlight()
    End Sub

    ''' <summary>
    ''' Runs a single poll step with the same decode and highlight as tmrPollSelect_Tick, but
    ''' without a timer or a timeout.
    ''' </summary>
    Private Sub mnuAESelectionFind_Click(sender As System.Object, e As System.EventArgs)
        Dim bytAddressRaw As Byte
        bytAddressRaw = m_Cyvetia.SelectionFind()
        Console.WriteLine("Selected address raw = " + bytAddressRaw.ToString)
        EnhancedClearHighlight()
        Dim bytAddress As Byte
        bytAddress = m_Cyvetia.DecodeSelect(bytAddressRaw)
        If bytAddress < 64 Then
            Console.WriteLine("Selected address = " + bytAddress.ToString)
            EnhancedSelected(bytAddress)
        End If
    End Sub

    ''' <summary>
    ''' Starts selection polling the same way as cmdSelectEnhanced, but without the error handling
    ''' around it.
    ''' </summary>
    Private Sub mnuAESelection_Click(sender As System.Object, e As System.EventArgs)
        m_Cyvetia.SelectionClear()
        EnhancedClearHighlight()
        m_SelectStart = Date.Now
        tmrPollSelect.Enabled = True
    End Sub

    ''' <summary>
    ''' A left click stores the focused device's address in m_SelectedAddress, which is shared
    ''' across the form, and then identifies that device.
    ''' </summary>
    Private Sub lvwDevicesEnhanced_MouseClick_1(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lvwDevicesEnhanced.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_SelectedAddress = Convert.ToByte(lvwDevicesEnhanced.FocusedItem.Tag)
            IdentifyEnhanced(m_SelectedAddress)
        End If
    End Sub

    Private Sub lvwConfigEnhanced_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lvwConfigEnhanced.MouseClick

    End Sub

    Private Sub lvwConfigEnhanced_DoubleClick(sender As Object, e As System.EventArgs) Handles lvwConfigEnhanced.DoubleClick
        EnhancedProperties()
    End Sub

    ''' <summary>
    ''' Setting value 0 is shown as "Disabled"; SetEnhancedIdentifyMenu uses the same mapping.
    ''' tmrIdentify is stopped here, while the check marks only move if Disabled was not already
    ''' checked.
    ''' </summary>
    Private Sub mnuAEIdentifyDisabled_Click(sender As System.Object, e As System.EventArgs) Handles mnuAEIdentifyDisabled.Click
        My.Settings.EnhancedIdentify = 0
        tmrIdentify.Stop()
        If Not mnuAEIdentifyDisabled.Checked Then
            mnuAEIdentifyEnabled.Checked = False
            mnuAEIdentifyPhysical.Checked = False
            mnuAEIdentifyDisabled.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Setting value 6 is shown as "Enabled". The check marks are always set directly here.
    ''' </summary>
    Private Sub mnuAEIdentifyEnabled_Click(sender As System.Object, e As System.EventArgs) Handles mnuAEIdentifyEnabled.Click
        My.Settings.EnhancedIdentify = 6
        mnuAEIdentifyEnabled.Checked = True
        mnuAEIdentifyPhysical.Checked = False
        mnuAEIdentifyDisabled.Checked = False
    End Sub

    ''' <summary>
    ''' Setting value 5 is shown as "Physical". Besides moving the check mark, it clears the
    ''' device-side selection and starts selection polling with a fresh thirty-minute window. It
    ''' stops tmrIdentify in the same step.
    ''' </summary>
    Private Sub mnuAEIdentifyPhysical_Click(sender As System.Object, e As System.EventArgs) Handles mnuAEIdentifyPhysical.Click
        My.Settings.EnhancedIdentify = 5

        m_Cyvetia.SelectionClear()
        EnhancedClearHighlight()
        m_SelectStart = Date.Now
        tmrPollSelect.Enabled = True
        tmrIdentify.Stop()
        mnuAEIdentifyEnabled.Checked = False
        mnuAEIdentifyPhysical.Checked = True
        mnuAEIdentifyDisabled.Checked = False
    End Sub

    ''' <summary>
    ''' Rebuilds the three check marks from the stored setting. A value other than 0, 5 or 6 leaves
    ''' the marks as they are.
    ''' </summary>
    Private Sub SetEnhancedIdentifyMenu()
        If My.Settings.EnhancedIdentify = 0 Then
            mnuAEIdentifyEnabled.Checked = False
            mnuAEIdentifyPhysical.Checked = False
            mnuAEIdentifyDisabled.Checked = True
        ElseIf My.Settings.EnhancedIdentify = 6 Then
            mnuAEIdentifyEnabled.Checked = True
            mnuAEIdentifyPhysical.Checked = False
            mnuAEIdentifyDisabled.Checked = False
        ElseIf My.Settings.EnhancedIdentify = 5 Then
            mnuAEIdentifyEnabled.Checked = False
            mnuAEIdentifyPhysical.Checked = True
            mnuAEIdentifyDisabled.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' boolStandard is always True, so on tab 0 the Replace button simply follows m_Connected. On
    ''' the enhanced tab it is always disabled. The tab choice also sets m_Enhanced and the page
    ''' description.
    ''' </summary>
    Private Sub tabAnalyze_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles tabAnalyze.SelectedIndexChanged
        Dim boolStandard As Boolean
        Dim strDescriptionStandard As String
        Dim strDescriptionEnhanced As String
        boolStandard = True
        strDescriptionStandard = "Search the DALI line for electronic control gear including ballasts, emergency lights, transformers, drivers, dimmers, relay modules etc."
        strDescriptionEnhanced = "Search the DALI line for Lorsalix electronic control devices including switches, multi-sensors, input modules etc."
        If tabAnalyze.SelectedIndex = 0 Then
            wizAnalyze.Description = strDescriptionStandard
            butReplace.Enabled = m_Connected And boolStandard
            m_Enhanced = False
        Else
            wizAnalyze.Description = strDescriptionEnhanced
            butReplace.Enabled = False
            m_Enhanced = True
        End If
    End Sub

    Private Sub mnuEnhancedSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FileSave()
    End Sub

    ''' <summary>
    ''' The proposed name from ExtractFileName is only a default, because the user may pick another
    ''' file. m_FileName keeps only the SafeFileName, without the folder, and ExtractFileName reuses
    ''' it next time there is no IP address.
    ''' </summary>
    Private Sub FileLoad()
        Dim dlgFile As New OpenFileDialog
        Dim strFile As String
        ' Errors are reported, and a cancelled dialog leaves the current configuration untouched.
        Try
            strFile = ExtractFileName()
            dlgFile.Filter = "Configuration files (*.xml)|*.xml"
            dlgFile.FileName = strFile
            If dlgFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                strFile = dlgFile.FileName
                m_FileName = dlgFile.SafeFileName
                ' The loaded line replaces m_DALILine before the ECG and ECD arrays are rebuilt
                ' and both kinds of view are refreshed. ScanECDGroups is switched on for loads but
                ' not for merges.
                m_DALILine = m_DALILine.PageHomeLoad(strFile)
                My.Settings.ScanECDGroups = True
                LoadECGFromFile()
                LoadECDFromFile()
                RefreshListView()
                RefreshBothEnhancedViews()

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Load")
        End Try
    End Sub

    ''' <summary>
    ''' Same dialog flow as FileLoad, but the file's gear and devices are merged into the arrays
    ''' with MergeECGFromFile and MergeECDFromFile instead of replacing them. ScanECDGroups is left
    ''' unchanged.
    ''' </summary>
    Private Sub FileMerge()
        Dim dlgFile As New OpenFileDialog
        Dim strFile As String
        Try
            strFile = ExtractFileName()
            dlgFile.Filter = "Configuration files (*.xml)|*.xml"
            dlgFile.FileName = strFile
            If dlgFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                strFile = dlgFile.FileName
                m_FileName = dlgFile.SafeFileName
                m_DALILine = m_DALILine.PageHomeLoad(strFile)
                MergeECGFromFile()
                MergeECDFromFile()
                RefreshListView()
                RefreshBothEnhancedViews()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Merge")
        End Try
    End Sub

    ''' <summary>
    ''' m_DALILine is saved to the path the user confirmed. Cancelling the dialog saves nothing. Any
    ''' exception is shown under the title "Save".
    ''' </summary>
    Private Sub FileSave()
        Dim dlgFile As New SaveFileDialog
        Dim strFile As String
        Try
            strFile = ExtractFileName()
            dlgFile.Filter = "Configuration files (*.xml)|*.xml"
            dlgFile.DefaultExt = "xml"
            If (strFile.Length = 0) Then
                strFile = m_FileName
            End If
            dlgFile.FileName = strFile
            If dlgFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                strFile = dlgFile.FileName
                m_DALILine.PageHomeSave(m_DALILine, strFile)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Save")
        End Try
    End Sub

    ''' <summary>
    ''' Recreates both arrays and redraws both views before resetting the device and gear lists held
    ''' in m_DALILine. The file name in m_FileName is kept.
    ''' </summary>
    Private Sub FileClear()
        CreateECGArray()
        CreateEDGArray()
        RefreshListView()
        RefreshListViewEnhanced()
        m_DALILine.ResetECDList()
        m_DALILine.ResetECGList()
    End Sub

    Private Sub mnuEnhancedLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FileLoad()
    End Sub

    ''' <summary>
    ''' Each of these four menu handlers serves both the enhanced menu and the configuration menu,
    ''' so both menus share the same file operations.
    ''' </summary>
    Private Sub mnuClearEnhanced_Click(sender As System.Object, e As System.EventArgs) Handles mnuClearEnhanced.Click, mnuConfigClear.Click
        FileClear()
    End Sub

    Private Sub mnuLoadEnhanced_Click(sender As System.Object, e As System.EventArgs) Handles mnuLoadEnhanced.Click, mnuConfigLoad.Click
        FileLoad()
    End Sub

    Private Sub mnuMergeEnhanced_Click(sender As System.Object, e As System.EventArgs) Handles mnuMergeEnhanced.Click, mnuConfigMerge.Click
        FileMerge()
    End Sub

    Private Sub mnuSaveEnhance_Click(sender As System.Object, e As System.EventArgs) Handles mnuSaveEnhance.Click, mnuConfigSave.Click
        FileSave()
    End Sub

    ''' <summary>
    ''' Only the addresses that BuildEnhancedFreeList reports as unused are offered. After OK, the
    ''' chosen entry is given fixed firmware and version values and marked RESULT_FOUND, so it
    ''' appears in the views.
    ''' </summary>
    Private Sub mnuEADeviceAdd_Click(sender As System.Object, e As System.EventArgs) Handles mnuEADeviceAdd.Click
        Dim frmDlgECGAdd As New dlgAddNew
        Dim sensorForm As New SensorEdit.SensorMain()
        Dim alList As ArrayList
        alList = BuildEnhancedFreeList()
        frmDlgECGAdd.Prime(alList)
        If frmDlgECGAdd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim addr As Integer
            Dim intType As Integer
            intType = frmDlgECGAdd.DeviceType
            addr = frmDlgECGAdd.Address
            ' Type 256 is stored as DALI_CYVETIA_SWITCH. The branch further down gives it four
            ' switches, where a plain switch gets two.
            If intType = 256 Then
                ECDArray(addr).DeviceType = RenleLio.DeviceCode.DALI_CYVETIA_SWITCH
            Else
                ECDArray(addr).DeviceType = intType

            End If

            ECDArray(addr).Firmware = 1
            ECDArray(addr).Firmware2 = 2
            ECDArray(addr).VersionNumber = 258
            ECDArray(addr).ExtendedVersion = 0
            ECDArray(addr).QueryResult = clsECG.ResultEnum.RESULT_FOUND
            sensorForm.ShortAddress = addr
            sensorForm.VersionNumber = 512
            sensorForm.Cyvetia = m_Cyvetia
            sensorForm.DALILine = m_DALILine
            sensorForm.Peek = My.Settings.ShowQuickConfig
            Dim liGroup As RenleLio.ECG
            ' GetECGs is called with True for the chosen address. The returned group object has
            ' its switch count and version set by the branch below, alongside the sensor editor.
            liGroup = m_DALILine.GetECGs(addr, True)

            ' The branch tests the type returned by the dialog, not the stored DeviceType. Type
            ' 256 therefore reaches its own branch, which gives 4 switches and version 260, while
            ' a plain switch gets 2 switches and version 514. Any type not listed keeps version
            ' 512 and opens no editor page.
            If intType = RenleLio.DeviceCode.DALI_CYVETIA_SWITCH Then
                liGroup.SwitchCount = 2
                liGroup.Version = 1
                liGroup.VersionNumber = 514
                sensorForm.VersionNumber = 514
                ECDArray(addr).DeviceType = RenleLio.DeviceCode.DALI_CYVETIA_SWITCH
                ECDArray(addr).SwitchCount = 2
                sensorForm.SwitchCount = 2
                sensorForm.ShowSwitch(True)
            ElseIf intType = RenleLio.DeviceCode.DALI_CYVETIA_PIR Then
                liGroup.VersionNumber = 517
                sensorForm.VersionNumber = 517
                sensorForm.ShowPIR()
            ElseIf intType = RenleLio.DeviceCode.DALI_CYVETIA_SENSOR Then
                liGroup.VersionNumber = 518
                sensorForm.VersionNumber = 518
                sensorForm.ShowSensor()
            ElseIf intType = RenleLio.DeviceCode.DALI_CYVETIA_PE Then
                liGroup.VersionNumber = 518
                sensorForm.VersionNumber = 518
                sensorForm.ShowPe()
            ElseIf intType = 256 Then
                liGroup.VersionNumber = 260
                sensorForm.VersionNumber = 260
                liGroup.SwitchCount = 4
                liGroup.Version = 1
                ECDArray(addr).DeviceType = RenleLio.DeviceCode.DALI_CYVETIA_SWITCH
                ECDArray(addr).SwitchCount = 4
                sensorForm.SwitchCount = 4
                sensorForm.ShowSwitch(True)
            End If

            ' After the editor has run, the device list is rebuilt from the file data and the
            ' enhanced view is redrawn.
            LoadECDFromFile()
            RefreshListViewEnhanced()
        End If
        frmDlgECGAdd.Dispose()

    End Sub

    ''' <summary>
    ''' Works on the device list. Unlike mnuEnhancedDeleteDevice_Click, it marks both the ECDArray
    ''' entry and the matching m_DALILine.ECDList group as not found before redrawing the views.
    ''' </summary>
    Private Sub mnuEADeviceDelete_Click(sender As System.Object, e As System.EventArgs) Handles mnuEADeviceDelete.Click
        If lvwDevicesEnhanced.SelectedItems.Count <> 1 Then
            Beep()
            Return
        End If
        Dim bytAddress As Byte
        bytAddress = lvwDevicesEnhanced.SelectedItems(0).Tag

        Dim strMessage As String
        strMessage = "Do you really want to delete device " & bytAddress.ToString & " from the configuration file."
        If MessageBox.Show(strMessage, "Device list", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            ECDArray(bytAddress).QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND
            Dim liGroup As RenleLio.ECG
            liGroup = m_DALILine.ECDList(bytAddress)
            liGroup.QueryResult = clsECG.ResultEnum.RESULT_NOTFOUND
            RefreshBothEnhancedViews()
        End If
    End Sub

    Private Sub mnuAEVerify_Click(sender As System.Object, e As System.EventArgs) Handles mnuAEVerify.Click
        VerifyEnhancedView()
    End Sub

    ''' <summary>
    ''' The level control is only usable while filtering is switched on.
    ''' </summary>
    Private Sub chkFilter_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkFilter.CheckedChanged
        If chkFilter.Checked Then
            nudLevel.Enabled = True
        Else
            nudLevel.Enabled = False
        End If

    End Sub

    Private Sub mnuEnhancedAnalyze_Popup(sender As System.Object, e As System.EventArgs) Handles mnuEnhancedAnalyze.Popup

    End Sub

    ''' <summary>
    ''' Disables seven named timers at once; tmrIdentify is not among them.
    ''' </summary>
    Private Sub StopAllTimers()
        tmrConfig.Enabled = False
        tmrCycle.Enabled = False
        tmrPollSelect.Enabled = False
        tmrPorts.Enabled = False
        tmrScan.Enabled = False
        tmrShortAddress.Enabled = False
        tmrTarget.Enabled = False
    End Sub

    ''' <summary>
    ''' Changing the loop raises m_ClearLists. The loop index is also part of the file name that
    ''' ExtractFileName proposes.
    ''' </summary>
    Private Sub cboLoop_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboLoop.SelectedIndexChanged
        m_ClearLists = True
    End Sub

    Private Sub frmMain_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    Private Sub DaliWizard_Load(sender As System.Object, e As System.EventArgs) Handles DaliWizard.Load

    End Sub

    ''' <summary>
    ''' Reads a status byte from the device selected in the configuration list and shows it in the
    ''' status dialog. bytStatus starts at 0, and its value after SensorStatusRead is what Prime
    ''' receives. The dialog result is ignored.
    ''' </summary>
    Private Sub cmdStatus_Click(sender As System.Object, e As System.EventArgs) Handles cmdStatus.Click
        Dim form As New SensorEdit.dlgStatus
        Dim bytAddress As Byte
        bytAddress = GetEnhancedAddress(lvwConfigEnhanced)
        If bytAddress < 64 Then
            Dim bytStatus As Byte
            m_Cyvetia.SensorStatusRead(bytAddress, bytStatus)
            form.Prime(bytStatus, 0)
            If form.ShowDialog = Windows.Forms.DialogResult.OK Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' The Identify entry in the Control menu is only visible and enabled while the wizard shows
    ''' page 3.
    ''' </summary>
    Private Sub mnuControl_Popup(sender As System.Object, e As System.EventArgs) Handles mnuControl.Popup
        If DaliWizard.PageIndex = 3 Then
            mnuControlIdentify.Enabled = True
            mnuControlIdentify.Visible = True
        Else
            mnuControlIdentify.Enabled = False
            mnuControlIdentify.Visible = False
        End If
    End Sub

End Class
