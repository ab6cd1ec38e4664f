' Drives the configuration views of the main form. It keeps each level and fade box in step
' between raw and percent display, sorts and selects devices in the configuration list, and scans
' short addresses one per timer tick. It opens level and fade dialogs and sends the chosen values
' through StoreConfiguration or StoreScene, and queries a device's groups, parameters and extended
' commands through DaliSend. Most level boxes keep their raw byte in the tooltip; the arc level
' box keeps it in Tag, and the settings and scene boxes use Tag for their parameter or scene
' number. A nonzero pbConfig.Value means a scan or query is running, and the scene, settings and
' fade handlers refuse to edit while it is set.
Imports System.Math

Imports DaliComm.DaliComm
Imports UtilityLibrary.Utility
Imports Sensors

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Re-renders every level and fade box in the newly chosen mode. Each box's raw byte is read
    ''' back from its tooltip, not parsed from its text, so switching modes back and forth never
    ''' carries a rounding error from the percent text into the value.
    ''' </summary>
    Private Sub chkPercent_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPercent.CheckStateChanged

        '
        'account for all places that have levels, so that they can be converted between percentage mode and normal mode
        '
        EnableLevelBox(txtMaxLevel, txtMaxLevel.Enabled, Convert.ToByte(ToolTips.GetToolTip(txtMaxLevel)), "Previous")
        EnableLevelBox(txtMinLevel, txtMinLevel.Enabled, Convert.ToByte(ToolTips.GetToolTip(txtMinLevel)), "Previous")
        ' The system failure box passes "Current" where the other level boxes pass "Previous".
        ' These are the same words txtSettings_Click offers through UseMask for this box and the
        ' power on box.
        EnableLevelBox(txtSysFail, txtSysFail.Enabled, Convert.ToByte(ToolTips.GetToolTip(txtSysFail)), "Current")
        EnableLevelBox(txtPowerOn, txtPowerOn.Enabled, Convert.ToByte(ToolTips.GetToolTip(txtPowerOn)), "Previous")
        '
        EnableFadeBox(txtFadeTime, txtFadeTime.Enabled, Convert.ToByte(ToolTips.GetToolTip(txtFadeTime)), 0)
        ' The last argument picks the fade kind: 0 for fade time and 1 for fade rate. The same
        ' values are used by txtFadeTime_Click, txtFadeRate_Click and QueryParameters.
        EnableFadeBox(txtFadeRate, txtFadeRate.Enabled, Convert.ToByte(ToolTips.GetToolTip(txtFadeRate)), 1)
        '
        '
        If chkPercent.Checked Then
            lblFadeTime.Text = "Fade Time: (sec)"
            lblFadeRate.Text = "Fade Rate: (steps/sec)"
            ' The arc level's raw value lives in Tag, set by sldArc_Scroll and txtArcLevel_Click.
            ' The IsNumeric test skips conversion while no level has been set yet.
            If IsNumeric(txtArcLevel.Tag) Then
                txtArcLevel.Text = ArcLevelPercent(CByte(txtArcLevel.Tag), "0.000", "-")
            End If
            ' txtPhysicalMin is enabled only after QueryParameters got a reply, so an enabled box
            ' is known to hold a raw byte in its tooltip.
            If txtPhysicalMin.Enabled Then
                txtPhysicalMin.Text = ArcLevelPercent(Convert.ToByte(ToolTips.GetToolTip(txtPhysicalMin)), "0.000", "-")
            End If
        Else
            lblFadeTime.Text = "Fade Time:"
            lblFadeRate.Text = "Fade Rate:"
            ' Raw mode shows the Tag value as it is, undoing the percent text written above.
            txtArcLevel.Text = txtArcLevel.Tag.ToString
            If txtPhysicalMin.Enabled Then
                txtPhysicalMin.Text = CStr(Convert.ToByte(ToolTips.GetToolTip(txtPhysicalMin)))
            End If
        End If
    End Sub

    ''' <summary>
    ''' A click on the column already sorted flips the order, and a click on another column always
    ''' starts ascending. For example, two clicks on column 2 give ascending then descending, and a
    ''' following click on column 0 gives ascending again.
    ''' </summary>
    Private Sub lvwConfig_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwConfig.ColumnClick
        '
        Beep()
        '
        If e.Column = lvwConfigSorter.SortColumn Then
            '
            If (lvwConfigSorter.Order = Windows.Forms.SortOrder.Ascending) Then
                lvwConfigSorter.Order = Windows.Forms.SortOrder.Descending
            Else
                lvwConfigSorter.Order = Windows.Forms.SortOrder.Ascending
            End If
            '
        Else
            '
            lvwConfigSorter.SortColumn = e.Column
            lvwConfigSorter.Order = Windows.Forms.SortOrder.Ascending
            '
        End If
        '
        lvwConfig.Sort()
        '
    End Sub

    ''' <summary>
    ''' A left click cancels any running scan and clears the progress bar, so the busy check in the
    ''' edit handlers passes again. It then refreshes the clicked device's row, and loads its
    ''' sections when exactly one item is selected. Any exception, for example when no item has
    ''' focus, is swallowed and the click does nothing more.
    ''' </summary>
    Private Sub lvwConfig_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwConfig.MouseClick

        Try

            If e.Button = Windows.Forms.MouseButtons.Left Then
                If tmrConfig.Enabled Then
                    tmrConfig.Stop()
                    pbConfig.Value = 0
                End If
                ' The focused item's Tag holds the device's short address as a byte.
                Dim bytAddress As Byte = Convert.ToByte(lvwConfig.FocusedItem.Tag)
                RefreshListItems(bytAddress)
                ' With several items selected, only the row refresh happens, because there is no
                ' single device whose sections could be shown.
                If 1 = lvwConfig.SelectedItems.Count Then
                    cboAddrType.SelectedIndex = 1                    'Set the Address Type to "Short Address"
                    QuerySection(bytAddress)
                End If
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Enables the Edit and Clear buttons from the device type and command stored in the focused
    ''' row's ExtendedItem. For type 7 with command 243, Edit is enabled and Clear is disabled.
    ''' Types other than 1 and 7 leave both buttons as they were. Errors, such as no focused row,
    ''' are ignored.
    ''' </summary>
    Private Sub lvwExtended_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwExtended.Click
        '
        Try
            Dim bytCommand As Byte
            Dim bytDeviceType As Byte
            Dim e_Item As ExtendedItem = CType(lvwExtended.FocusedItem.Tag, ExtendedItem)
            '
            bytCommand = e_Item.m_Command
            bytDeviceType = e_Item.m_DeviceType
            '
            Select Case bytDeviceType
                Case 1
                    Select Case bytCommand
                        Case 4, 5, 6, 7
                            butExtendedEdit.Enabled = True
                            butExtendedClear.Enabled = True
                        Case 246
                            butExtendedEdit.Enabled = True
                            butExtendedClear.Enabled = False
                        Case Else
                            butExtendedEdit.Enabled = False
                            butExtendedClear.Enabled = False
                    End Select
                ' For type 7, the fallback calls DisableExtendedEdits, which has the same effect
                ' as the Case Else of type 1.
                Case 7
                    Select Case bytCommand
                        Case 242, 243, 244, 245, 246, 247
                            butExtendedEdit.Enabled = True
                            butExtendedClear.Enabled = False
                        Case Else
                            Call DisableExtendedEdits()
                    End Select
            End Select
            '
        Catch ex As Exception
            '
        End Try
        '
    End Sub

    ''' <summary>
    ''' Turns off both extended edit buttons, so no edit or clear can run until a row that allows it
    ''' is clicked.
    ''' </summary>
    Private Sub DisableExtendedEdits()
        '
        butExtendedEdit.Enabled = False
        butExtendedClear.Enabled = False
        '
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the option losing its check and for the one gaining it. The
    ''' Checked test makes only the newly chosen option apply its style. The same applies to the
    ''' next two handlers.
    ''' </summary>
    Private Sub optDisplayNone_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDisplayNone.CheckedChanged
        If optDisplayNone.Checked Then SetDisplayStyle(DisplayEnum.DISPLAY_NONE)
    End Sub

    Private Sub optDisplayDeviceTypes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDisplayDeviceTypes.CheckedChanged
        If optDisplayDeviceTypes.Checked Then SetDisplayStyle(DisplayEnum.DISPLAY_DEVICETYPE)
    End Sub

    Private Sub optDisplayGroups_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDisplayGroups.CheckedChanged
        If optDisplayGroups.Checked Then SetDisplayStyle(DisplayEnum.DISPLAY_GROUP)
    End Sub

    ''' <summary>
    ''' Clicking the progress bar cancels a running scan. The reported count is the number of list
    ''' items, which is the devices found before the cancel.
    ''' </summary>
    Private Sub pbConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbConfig.Click
        '
        If tmrConfig.Enabled Then
            tmrConfig.Stop()
            pbConfig.Value = 0
            MsgBox("The DALI search was cancelled." & vbNewLine & lvwConfig.Items.Count.ToString & " addressed DALI devices found.", _
                   MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Search Cancelled")
        End If
        '
    End Sub

    ''' <summary>
    ''' Switching tabs stops any scan, titles the view from the tab's Name, and reloads the focused
    ''' device through QuerySection, so the new tab does not show data left from a previous
    ''' selection. An unknown tab name still gets a title.
    ''' </summary>
    Private Sub tabConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabConfig.Click
        '
        If tmrConfig.Enabled Then
            tmrConfig.Stop()
            pbConfig.Value = 0
        End If
        '
        Dim strConfigTitle As String
        Select Case tabConfig.SelectedTab.Name
            Case "tpGroups"
                strConfigTitle = "Configure Groups"
            Case "tpScenes"
                strConfigTitle = "Configure Scenes"
            Case "tpSettings"
                strConfigTitle = "Configure Settings"
            Case "tpControl"
                strConfigTitle = "Control Functionality Test"
            Case "tpExtended"
                strConfigTitle = "Extended Commands"
            Case Else
                strConfigTitle = "Configure Unknown"
        End Select
        '
        lblConfigureTitle.Text = strConfigTitle
        '
        If IsNothing(lvwConfig.FocusedItem) Then
            '
        Else
            Dim bytAddress As Byte = Convert.ToByte(lvwConfig.FocusedItem.Tag)
            QuerySection(bytAddress)
        End If
        '
    End Sub

    ''' <summary>
    ''' Keeps the slider position in three places. The text may be percent, the tooltip holds the
    ''' raw string, and Tag holds the raw number that chkPercent_CheckStateChanged and
    ''' txtArcLevel_Click read back.
    ''' </summary>
    Private Sub sldArc_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sldArc.Scroll
        '
        If chkPercent.Checked Then
            txtArcLevel.Text = ArcLevelPercent(CByte(sldArc.Value), "0.000", "-")
        Else
            txtArcLevel.Text = sldArc.Value.ToString
        End If
        '
        ToolTips.SetToolTip(txtArcLevel, sldArc.Value.ToString)
        txtArcLevel.Tag = sldArc.Value
        '
    End Sub

    ''' <summary>
    ''' Probes one short address per tick so the form stays responsive during a scan. m_ScanAddress
    ''' advances by one each tick, and the scan stops on the first tick where it passes
    ''' m_ScanEndAddress. For a scan of 0 to 63, the tick for address 63 sets the bar to 64, and the
    ''' next tick sees 64 &gt; 63 and stops both timers.
    ''' </summary>
    Private Sub tmrConfig_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrConfig.Tick

        Dim bytResp As Byte() = Nothing

        '
        If m_ScanAddress > m_ScanEndAddress Then
            'stop the DALI Search
            tmrScan.Stop()
            tmrConfig.Stop()
            pbConfig.Value = 0

        Else
            '
            pbConfig.Value = m_ScanAddress + 1
            '
            If QueryData(m_ScanAddress, False) = 1 Then
                '
                'a short address device was found, add a new item to the list view
                CreateListItem(lvwConfig, m_ScanAddress)
                '
            End If
            '
            m_ScanAddress += 1
        End If
    End Sub

    ''' <summary>
    ''' Opens the level dialog seeded with the arc level in Tag. On OK it updates Tag and redraws
    ''' the box. Nothing is sent to the device here; the new level is only kept in the box.
    ''' </summary>
    Private Sub txtArcLevel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArcLevel.Click

        Dim bytLevel As Byte

        Dim formArcLevel As New frmArcLevel
        '
        If lvwConfig.SelectedItems.Count = 0 Then
            Beep()
            ' The dialog is created before this check, so it is disposed here on the early exit.
            formArcLevel.Dispose()
            Exit Sub
        End If
        '
        bytLevel = Convert.ToByte(txtArcLevel.Tag)
        '
        formArcLevel.Text = "ARC Level"
        formArcLevel.ArcLevel = bytLevel
        If (formArcLevel.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            '
            bytLevel = formArcLevel.ArcLevel
            txtArcLevel.Tag = bytLevel
            '
            EnableLevelBox(txtArcLevel, True, bytLevel, "Previous")
            '
            txtArcLevel.SelectAll() 'select content of text box
            '
        End If
        formArcLevel.Dispose()
        '
    End Sub

    ''' <summary>
    ''' One handler serves all sixteen scene boxes. Each box's Tag is its zero-based scene number,
    ''' and its tooltip is its raw level. A confirmed level is drawn into the box and sent with
    ''' StoreScene. For example, txtScene3 has Tag 3, so its dialog is titled "Scene 4".
    ''' </summary>
    Private Sub txtScenes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScene0.Click, txtScene1.Click, _
                                                                                             txtScene10.Click, txtScene11.Click, _
                                                                                             txtScene12.Click, txtScene13.Click, _
                                                                                             txtScene14.Click, txtScene15.Click, _
                                                                                             txtScene2.Click, txtScene3.Click, _
                                                                                             txtScene4.Click, txtScene5.Click, _
                                                                                             txtScene6.Click, txtScene7.Click, _
                                                                                             txtScene8.Click, txtScene9.Click
        Dim bytScene As Byte
        Dim bytLevel As Byte

        Dim formArcLevel As New frmArcLevel
        '
        If pbConfig.Value > 0 Then
            Beep()
            Exit Sub
        End If
        '
        Dim txtBox As TextBox = DirectCast(CType(sender, Control), TextBox)
        '
        txtBox.SelectAll()
        bytScene = CByte(txtBox.Tag)
        bytLevel = Convert.ToByte(ToolTips.GetToolTip(txtBox))
        '
        Dim strText As String = "Scene " & CStr(bytScene + 1)
        '
        formArcLevel.Text = strText
        formArcLevel.ArcLevel = bytLevel
        If (formArcLevel.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            '
            bytLevel = formArcLevel.ArcLevel
            ' A level of 255 is drawn with the box disabled, and any other level with it enabled.
            ' The value is stored either way.
            If 255 = bytLevel Then
                EnableLevelBox(txtBox, False, bytLevel, "Previous")
            Else
                EnableLevelBox(txtBox, True, bytLevel, "Previous")
            End If
            txtBox.SelectAll() 'select content of text box
            '
            StoreScene(bytScene, bytLevel, False)
            '
        End If
        formArcLevel.Dispose()
        '
    End Sub

    ''' <summary>
    ''' Handles the maximum, minimum, power on and system failure boxes. Each box's Tag is its
    ''' configuration parameter number, which picks the dialog title and, for 44 and 45, an extra
    ''' mask choice in the dialog. The tooltip supplies the starting level. On OK the box is redrawn
    ''' and the value is sent with StoreConfiguration under the same parameter number.
    ''' </summary>
    Private Sub txtSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxLevel.Click, txtMinLevel.Click, txtPowerOn.Click, txtSysFail.Click
        '
        Dim bytCFG_Param As Byte
        Dim bytLevel As Byte
        Dim bytMask As Byte
        Dim txtBox As TextBox
        Dim formArcLevel As New frmArcLevel
        Dim strFrom As String = String.Empty
        '
        If pbConfig.Value > 0 Then
            Beep()
            Exit Sub
        End If
        '
        If IsNothing(lvwConfig.FocusedItem) Then
            Beep()
            Exit Sub
        End If
        '
        txtBox = CType(CType(sender, Control), TextBox)
        bytCFG_Param = CByte(txtBox.Tag)
        '
        txtBox.SelectAll() 'select content of text box
        '
        bytMask = 254
        Select Case bytCFG_Param
            Case 42
                strFrom = "Maximum Level"
            Case 43
                strFrom = "Minimum Level"
            Case 44
                strFrom = "System Failure Level"
                ' The mask labels match the "Current" and "Previous" words passed to
                ' EnableLevelBox for these two boxes, here and in chkPercent_CheckStateChanged.
                formArcLevel.UseMask("Current Level")
            Case 45
                strFrom = "Power ON Level"
                formArcLevel.UseMask("Previous Level")
            Case 46
                strFrom = "Fade Time"
                bytMask = 7
            Case 47
                strFrom = "Fade Rate"
                bytMask = 7
        End Select
        '
        bytLevel = Convert.ToByte(ToolTips.GetToolTip(txtBox))
        '
        formArcLevel.Text = strFrom
        formArcLevel.ArcLevel = bytLevel
        If (formArcLevel.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            '
            bytLevel = formArcLevel.ArcLevel
            ' Redraws the box with the same fade kind or mask word used when it was filled, so the
            ' percent toggle keeps converting it the same way.
            Select Case bytCFG_Param
                Case 46
                    EnableFadeBox(txtBox, True, bytLevel, 0)
                Case 47
                    EnableFadeBox(txtBox, True, bytLevel, 1)
                Case 44
                    EnableLevelBox(txtBox, True, bytLevel, "Current")
                Case 45
                    'POWER_ON Level 
                    EnableLevelBox(txtBox, True, bytLevel, "Previous")
                Case Else
                    EnableLevelBox(txtBox, True, bytLevel, "Previous")
            End Select

            txtBox.SelectAll() 'select content of text box
            '
            StoreConfiguration(bytCFG_Param, bytLevel, False)
            '
        End If
        '
        formArcLevel.Dispose()
        '
    End Sub

    ''' <summary>
    ''' The maximum level box's menu: each item's Tag is the arc level of its percentage, stored as
    ''' the maximum level of the devices configured.
    ''' </summary>
    Private Sub mnuPercent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPercent1.Click, mnuPercent2.Click, mnuPercent3.Click, mnuPercent4.Click, mnuPercent5.Click, mnuPercent6.Click, mnuPercent7.Click, mnuPercent8.Click, mnuPercent9.Click, mnuPercent10.Click
        Dim bytLevel As Byte = CByte(DirectCast(sender, ToolStripMenuItem).Tag)
        EnableLevelBox(txtMaxLevel, True, bytLevel, "Previous")
        ' txtMaxLevel's Tag is its configuration parameter number, as for the boxes handled by
        ' txtSettings_Click, so the menu's level is stored as that parameter.
        StoreConfiguration(CByte(txtMaxLevel.Tag), bytLevel, False)
    End Sub

    ''' <summary>
    ''' Edits the fade rate through frmFade, with the same busy and focus checks as the other
    ''' settings. The confirmed value is redrawn as fade kind 1 and stored under the box's Tag
    ''' parameter number.
    ''' </summary>
    Private Sub txtFadeRate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFadeRate.Click
        '
        Dim bytCFG_Param As Byte
        Dim bytLevel As Byte
        Dim bytMask As Byte
        Dim txtBox As TextBox
        Dim formFade As New frmFade
        '
        If pbConfig.Value > 0 Then
            Beep()
            Exit Sub
        End If
        '
        If IsNothing(lvwConfig.FocusedItem) Then
            Beep()
            Exit Sub
        End If
        '
        txtBox = DirectCast(CType(sender, Control), TextBox)
        bytCFG_Param = CByte(txtBox.Tag)
        '
        txtBox.SelectAll() 'select content of text box
        '
        Dim strText As String = "Fade Rate"
        bytMask = 7
        '
        bytLevel = Convert.ToByte(ToolTips.GetToolTip(txtBox))
        '
        formFade.Text = strText
        ' The dialog is primed for fade rate before the current value is assigned. The fade time
        ' handler keeps the same order.
        formFade.PrimeFadeRate()
        formFade.FadeRate = bytLevel
        If (formFade.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            '
            bytLevel = formFade.FadeRate
            EnableFadeBox(txtBox, True, bytLevel, 1)
            '
            txtBox.SelectAll() 'select content of text box
            '
            StoreConfiguration(bytCFG_Param, bytLevel, False)
            '
        End If
        '
        formFade.Dispose()
        '
    End Sub

    ''' <summary>
    ''' Edits the fade time the same way as txtFadeRate_Click, but primes the dialog for fade time
    ''' and redraws the box as fade kind 0.
    ''' </summary>
    Private Sub txtFadeTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFadeTime.Click
        '
        Dim bytCFG_Param As Byte
        Dim bytLevel As Byte
        Dim bytMask As Byte
        Dim txtBox As TextBox
        Dim formFade As New frmFade
        '
        If pbConfig.Value > 0 Then
            Beep()
            Exit Sub
        End If
        '
        If IsNothing(lvwConfig.FocusedItem) Then
            Beep()
            Exit Sub
        End If
        '
        txtBox = DirectCast(CType(sender, Control), TextBox)
        bytCFG_Param = CByte(txtBox.Tag)
        '
        txtBox.SelectAll() 'select content of text box
        '
        Dim strText As String = "Fade Time"
        bytMask = 7
        '
        bytLevel = Convert.ToByte(ToolTips.GetToolTip(txtBox))
        '
        formFade.Text = strText
        formFade.PrimeFadeTime()
        formFade.FadeTime = bytLevel
        If (formFade.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            '
            bytLevel = formFade.FadeTime
            EnableFadeBox(txtBox, True, bytLevel, 0)
            '
            txtBox.SelectAll() 'select content of text box
            '
            StoreConfiguration(bytCFG_Param, bytLevel, False)
            '
        End If
        '
        formFade.Dispose()
        '
    End Sub

    ''' <summary>
    ''' InputBox returns an empty string both on Cancel and when OK is pressed on an empty field, so
    ''' both count as cancelled. Any other input yields a byte: non-numbers become 254, and numbers
    ''' are clamped to 0..255. For example, "300" gives 255, "-5" gives 0, "abc" gives 254, and
    ''' "12.6" rounds through CByte to 13.
    ''' </summary>
    Private Function GetLevel(ByVal Prompt As String, ByVal Title As String, ByRef bytLevel As Byte) As Boolean
        '
        'displays a dialog that prompts for a valid byte value (0..255)
        '
        'returns False if the dialog is canceled
        '
        'returns True if the dialog returns a value, and updates bytLevel
        '
        Dim strValue As String
        '
        strValue = InputBox(Prompt, Title, bytLevel.ToString)
        If strValue.Length = 0 Then 'cancel was pressed
            Return False
        Else
            'validate value
            If Not IsNumeric(strValue) Then
                'value was not a number
                bytLevel = 254
            ElseIf Val(strValue) < 0.0 Then
                bytLevel = 0
            ElseIf Val(strValue) > 255.0 Then
                bytLevel = 255
            Else
                bytLevel = CByte(Val(strValue))
            End If
            Return True
        End If
        '
    End Function

    ''' <summary>
    ''' Sends the device type in a first frame, then the query command to the address. A reply of
    ''' three bytes returns its middle byte. With no reply, or a reply of another length, the
    ''' function ends without a Return, so VB returns the Byte default of 0.
    ''' </summary>
    Private Function ExtendedQuery(ByVal bytAddress As Byte, ByVal bytDeviceType As Byte, ByVal bytCmd As Byte) As Byte
        '
        Dim bytResp As Byte() = Nothing
        '
        DaliSend(3, 193, True, bytDeviceType, bytResp, False)
        DaliSend(2, bytAddress, False, bytCmd, bytResp, False)
        '
        If IsNothing(bytResp) Then
            '
        ElseIf bytResp.Length = 3 Then
            Return bytResp(1)
        End If
        '
    End Function

    ''' <summary>
    ''' Rebuilds both extended combo boxes for a device type. Each ListItem pairs the upper-cased
    ''' text from ExtendedCmdText with its command code. The "GENERAL" query entry uses code 255 for
    ''' types 0, 3 and 6, and 241 for types 1 and 2, while type 7 has none. Type 0 and type 6 get
    ''' query entries only. Any type without a Case, such as 4, leaves both lists empty and both
    ''' buttons disabled.
    ''' </summary>
    Private Sub PrimeExtendedCommands(ByVal DeviceType As Byte)
        '
        'Populates extended command ComboBox from extended command items
        '
        Dim c_Item As ListItem
        '
        cboExtendedQuery.Items.Clear()
        butExtendedQuery.Enabled = False
        cboExtendedCmd.Items.Clear()
        butExtendedCmd.Enabled = False
        '
        Select Case DeviceType
            Case 0
                c_Item = New ListItem("GENERAL", 255)
                cboExtendedQuery.Items.Add(c_Item)
            Case 1 'Fluorescent Lighting
                c_Item = New ListItem("GENERAL", 241)
                cboExtendedQuery.Items.Add(c_Item)
                'add commands that are used by this DeviceType and have an associated query command
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 251, 255).ToUpper, 251)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 250, 255).ToUpper, 250)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 253, 255).ToUpper, 253)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 252, 255).ToUpper, 252)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 242, 255).ToUpper, 242)
                cboExtendedQuery.Items.Add(c_Item)
                '
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 240, 255).ToUpper, 240)
                cboExtendedCmd.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 224, 255).ToUpper, 224)
                cboExtendedCmd.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 225, 255).ToUpper, 225)
                cboExtendedCmd.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 226, 255).ToUpper, 226)
                cboExtendedCmd.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 227, 255).ToUpper, 227)
                cboExtendedCmd.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 228, 255).ToUpper, 228)
                cboExtendedCmd.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 229, 255).ToUpper, 229)
                cboExtendedCmd.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 230, 255).ToUpper, 230)
                cboExtendedCmd.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 231, 255).ToUpper, 231)
                cboExtendedCmd.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 232, 255).ToUpper, 232)
                cboExtendedCmd.Items.Add(c_Item)
            Case 2 'HID Lamp
                ' add GENERAL commands that have a query command
                ' there is no shown query command that uses extended command code = 0
                c_Item = New ListItem("GENERAL", 241)
                cboExtendedQuery.Items.Add(c_Item)
                '
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 250, 255).ToUpper, 250)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 253, 255).ToUpper, 253)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 251, 255).ToUpper, 251)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 252, 255).ToUpper, 252)
                cboExtendedQuery.Items.Add(c_Item)
                '
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 240, 255).ToUpper, 240)
                cboExtendedCmd.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 224, 255).ToUpper, 224)
                cboExtendedCmd.Items.Add(c_Item)
            Case 3 'DT3
                'Add commands that are used by this DeviceType and have an associated query command
                c_Item = New ListItem("GENERAL", 255)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 240, 255).ToUpper, 240)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 241, 255).ToUpper, 241)
                cboExtendedQuery.Items.Add(c_Item)
                'add Extended commands
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 224, 255).ToUpper, 224)
                cboExtendedCmd.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 225, 255).ToUpper, 225)
                cboExtendedCmd.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 226, 255).ToUpper, 226)
                cboExtendedCmd.Items.Add(c_Item)
            Case 6
                c_Item = New ListItem("GENERAL", 255)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 240, 255).ToUpper, 240)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 241, 255).ToUpper, 241)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 252, 255).ToUpper, 252)
                cboExtendedQuery.Items.Add(c_Item)
            Case 7
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 240, 255).ToUpper, 240)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 241, 255).ToUpper, 241)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 254, 255).ToUpper, 254)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 247, 255).ToUpper, 247)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 249, 255).ToUpper, 249)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 250, 255).ToUpper, 250)
                cboExtendedQuery.Items.Add(c_Item)
                c_Item = New ListItem(modDali.ExtendedCmdText(DeviceType, 224, 255).ToUpper, 224)
                cboExtendedCmd.Items.Add(c_Item)
        End Select
        '
        If cboExtendedQuery.Items.Count > 0 Then
            cboExtendedQuery.SelectedIndex = 0
            butExtendedQuery.Enabled = True
        End If
        '
        If cboExtendedCmd.Items.Count > 0 Then
            cboExtendedCmd.SelectedIndex = 0
            butExtendedCmd.Enabled = True
        End If
        '
    End Sub

    ''' <summary>
    ''' Device type 234 relabels the six settings boxes with occupancy sensor meanings, and every
    ''' other type gets the standard lighting labels. chkPercent_CheckStateChanged later overwrites
    ''' the two fade labels with its own text whatever the device type is.
    ''' </summary>
    Private Sub PrimeSettingsText(ByVal bytDeviceType As Byte)
        '
        If bytDeviceType = 234 Then
            '
            lblMax.Text = "On Level:"
            lblMin.Text = "Warning Level:"
            lblSysFail.Text = "Occ Sensor Type:"
            lblPowerOn.Text = "Switch Configuration:"
            lblFadeTime.Text = "Occupancy Period:"
            lblFadeRate.Text = "Warning Period:"
            '
        Else
            '
            lblMax.Text = "Maximum Level:"
            lblMin.Text = "Minimum Level:"
            lblSysFail.Text = "System Fail Level:"
            lblPowerOn.Text = "Power On Level:"
            lblFadeTime.Text = "Fade Time (sec):"
            lblFadeRate.Text = "Fade Rate (steps/sec):"
            '
        End If
        '
    End Sub

    ''' <summary>
    ''' Reads group membership with two queries, 192 and 193. Bit i of the first reply's data byte
    ''' sets chkGrp i, and bit i of the second sets chkGrp i+8. For example, a first reply byte of
    ''' &amp;H05 checks groups 0 and 2 and clears groups 1 and 3 to 7. A missing reply beeps and
    ''' leaves those eight boxes unchanged. The bar goes 1, then 2, then back to 0.
    ''' </summary>
    Private Sub QueryGroups(ByVal bytAddress As Byte)
        '
        '
        Dim bytResp As Byte() = Nothing
        '
        pbConfig.Maximum = 2
        pbConfig.Value = (pbConfig.Maximum \ 2)
        '
        DaliSend(2, bytAddress, False, 192, bytResp, False)
        If IsNothing(bytResp) Then
            '
            Beep()
            '
        ElseIf bytResp.Length = 3 Then
            '
            chkGrp0.Checked = GetBit(bytResp(1), 0)
            chkGrp1.Checked = GetBit(bytResp(1), 1)
            chkGrp2.Checked = GetBit(bytResp(1), 2)
            chkGrp3.Checked = GetBit(bytResp(1), 3)
            chkGrp4.Checked = GetBit(bytResp(1), 4)
            chkGrp5.Checked = GetBit(bytResp(1), 5)
            chkGrp6.Checked = GetBit(bytResp(1), 6)
            chkGrp7.Checked = GetBit(bytResp(1), 7)
            '
        End If
        '
        pbConfig.Value = pbConfig.Maximum
        '
        DaliSend(2, bytAddress, False, 193, bytResp, False)
        If IsNothing(bytResp) Then
            '
            Beep()
            '
        ElseIf bytResp.Length = 3 Then
            '
            chkGrp8.Checked = GetBit(bytResp(1), 0)
            chkGrp9.Checked = GetBit(bytResp(1), 1)
            chkGrp10.Checked = GetBit(bytResp(1), 2)
            chkGrp11.Checked = GetBit(bytResp(1), 3)
            chkGrp12.Checked = GetBit(bytResp(1), 4)
            chkGrp13.Checked = GetBit(bytResp(1), 5)
            chkGrp14.Checked = GetBit(bytResp(1), 6)
            chkGrp15.Checked = GetBit(bytResp(1), 7)
            '
        End If
        '
        pbConfig.Value = 0
        '
    End Sub

    ''' <summary>
    ''' Runs six queries in a fixed order, and each reply's middle byte fills one box. A missing
    ''' reply is written to the console with the query's name and the address, and that box is left
    ''' as it was. With Maximum 6, Maximum \ 5 is 1, so the bar steps through 1 to 5, then 6 * (6 \
    ''' 6) = 6, then back to 0.
    ''' </summary>
    Private Sub QueryParameters(ByVal bytAddress As Byte)
        '
        Dim bytResp As Byte() = Nothing
        '
        pbConfig.Maximum = 6
        '
        pbConfig.Value = 1 * (pbConfig.Maximum \ 5)
        'Get Maximum Level
        DaliSend(2, bytAddress, False, 161, bytResp, False)
        If IsNothing(bytResp) Then
            Console.WriteLine("CMD_QUERY_MAX_LEVEL " & bytAddress.ToString)
        ElseIf bytResp.Length = 3 Then
            EnableLevelBox(txtMaxLevel, True, bytResp(1), "Previous")
        End If
        '
        pbConfig.Value = 2 * (pbConfig.Maximum \ 5)
        'Get Minimum Level
        DaliSend(2, bytAddress, False, 162, bytResp, False)
        If IsNothing(bytResp) Then
            Console.WriteLine("CMD_QUERY_MIN_LEVEL " & bytAddress.ToString)
        ElseIf bytResp.Length = 3 Then
            EnableLevelBox(txtMinLevel, True, bytResp(1), "Previous")
        End If
        '
        pbConfig.Value = 3 * (pbConfig.Maximum \ 5)
        'Get Power On Level
        DaliSend(2, bytAddress, False, 163, bytResp, False)
        If IsNothing(bytResp) Then
            Console.WriteLine("CMD_QUERY_POWERON_LEVEL " & bytAddress.ToString)
        ElseIf bytResp.Length = 3 Then
            EnableLevelBox(txtPowerOn, True, bytResp(1), "Previous")
        End If
        '
        pbConfig.Value = 4 * (pbConfig.Maximum \ 5)
        'Get System Failure Level
        DaliSend(2, bytAddress, False, 164, bytResp, False)
        If IsNothing(bytResp) Then
            Console.WriteLine("CMD_QUERY_SYSFAILLEVEL " & bytAddress.ToString)
        ElseIf bytResp.Length = 3 Then
            EnableLevelBox(txtSysFail, True, bytResp(1), "Current")
        End If
        '
        pbConfig.Value = 5 * (pbConfig.Maximum \ 5)
        'Get Fade Time and Fade Rate
        DaliSend(2, bytAddress, False, 165, bytResp, False)
        If IsNothing(bytResp) Then
            Console.WriteLine("CMD_QUERY_FADETIME_FADERATE " & bytAddress.ToString)
        ElseIf bytResp.Length = 3 Then
            ' One reply byte packs both fade values: the upper nibble is the time and the lower
            ' nibble is the rate. For example, &H73 gives (&H70) / 16 = 7 for the time and 3 for
            ' the rate. The division is exact because the masked value is a multiple of 16.
            EnableFadeBox(txtFadeTime, True, CByte((bytResp(1) And &HF0) / 16), 0) 'fade time bits set to MSB's
            EnableFadeBox(txtFadeRate, True, CByte(bytResp(1) And &HF), 1) 'fade rate bits set to LSB's
        End If
        '
        pbConfig.Value = 6 * (pbConfig.Maximum \ 6)
        'query physical minimum output level
        DaliSend(2, bytAddress, False, 154, bytResp, False)
        If IsNothing(bytResp) Then
            Console.WriteLine("CMD_QUERY_PHYSICAL_MINIMUMLEVEL " & bytAddress.ToString)
        ElseIf bytResp.Length = 3 Then
            ' The tooltip keeps the raw byte and Enabled marks the box as filled.
            ' chkPercent_CheckStateChanged depends on both to convert this box later.
            If chkPercent.Checked Then
                txtPhysicalMin.Text = ArcLevelPercent(bytResp(1), "0.000", "-")
            Else
                txtPhysicalMin.Text = bytResp(1).ToString
            End If
            txtPhysicalMin.BackColor = System.Drawing.SystemColors.Info
            ToolTips.SetToolTip(txtPhysicalMin, bytResp(1).ToString)
            txtPhysicalMin.Enabled = True
        End If
        '
        pbConfig.Value = 0
        '
    End Sub

End Class
