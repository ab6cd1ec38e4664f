' Quick-configuration handlers on the main form that send settings to one device, or to all
' devices, through m_Cyvetia. Each per-device handler needs exactly one selected row in
' lvwConfigEnhanced and takes the device address from that row's Tag; with any other selection
' count it beeps and does nothing, except for factory reset, which offers to reset all devices.
' The target helpers call SwitchSelectSet before any SensorTargetsRead or SensorTargetsWrite, so
' each read or write lands under the select value set just before it: 1 for sensor targets and 0
' for switch targets. Helper failures are shown in a message box and leave earlier writes in
' place. The other handlers pass control to file load and save, inhibit and controller-mode
' routines.
Imports System.Linq
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Enum DisplayEnum As Byte
        DISPLAY_NONE = 0
        DISPLAY_DEVICETYPE = 1
        DISPLAY_GROUP = 2
    End Enum
    Private Enum IdentifyEnum As Byte
        IDENTIFY_NONE = 0
        IDENTIFY_MAXOFF = 1
        IDENTIFY_MAXMIN = 2
        IDENTIFY_MINMAX = 3
        IDENTIFY_FLASH = 4
        IDENITFY_PHYSICAL = 5
        IDENTIFY_ENHANCED = 6
    End Enum

    Private Delegate Sub AddToLoopDelegate(ByVal LoopA As String, ByVal LoopB As String)
    Private Delegate Sub AddTIPComboDelegate(ByVal IP As String)

    ''' <summary>
    ''' These are the Windows WM_DEVICECHANGE wParam event codes. They are Integer-backed so they
    ''' can be compared directly with a message's WParam once it is converted to Integer.
    ''' </summary>
    Public Enum WM_DEVICECHANGE_WPPARAMS As Integer
        DBT_CONFIGCHANGECANCELED = &H19
        DBT_CONFIGCHANGED = &H18
        DBT_CUSTOMEVENT = &H8006
        DBT_DEVICEARRIVAL = &H8000
        DBT_DEVICEQUERYREMOVE = &H8001
        DBT_DEVICEQUERYREMOVEFAILED = &H8002
        DBT_DEVICEREMOVECOMPLETE = &H8004
        DBT_DEVICEREMOVEPENDING = &H8003
        DBT_DEVICETYPESPECIFIC = &H8005
        DBT_DEVNODES_CHANGED = &H7
        DBT_QUERYCHANGECONFIG = &H17
        DBT_USERDEFINED = &HFFFF
    End Enum


    ''' <summary>
    ''' The all-devices branch is taken for zero or for several selected rows, and it passes 255 as
    ''' the address. With exactly one row selected, only that row's address is reset.
    ''' </summary>
    Private Sub mnuFactoryReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFactoryReset.Click
        If (lvwConfigEnhanced.SelectedItems.Count <> 1) Then
            If (MessageBox.Show("Do you want to reset all Devices back to its factory default? After a factory reset please read the new setting from the devices", "Factory Reset", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes) Then
                m_Cyvetia.FactoryReset(255)
            End If
            Return
        End If
        Dim bytDevice As Byte

        ' The row Tag holds the device address. CByte throws if the Tag value is outside 0 to 255.
        bytDevice = CByte(lvwConfigEnhanced.SelectedItems(0).Tag)

        If (MessageBox.Show("Do you want to reset Device:" + bytDevice.ToString + " back to its factory default? After a factory reset please read the new setting from the device", "Factory Reset", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes) Then
            m_Cyvetia.FactoryReset(bytDevice)
        End If
    End Sub

    ''' <summary>
    ''' Writes 0 to both the last-on setting and the triggered-by-others setting. The clear handler
    ''' below writes 15 to the same two settings, in the same order.
    ''' </summary>
    Private Sub mnuQC_LastOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuQC_LastOn.Click
        Dim bytDevice As Byte

        If (lvwConfigEnhanced.SelectedItems.Count <> 1) Then
            Beep()
            Return
        End If
        bytDevice = CByte(lvwConfigEnhanced.SelectedItems(0).Tag)
        ' Any exception from the writes is reported, and the cursor is reset on both paths.
        Try
            Cursor.Current = Cursors.WaitCursor
            m_Cyvetia.SensorLastOnWrite(bytDevice, 0)
            m_Cyvetia.SensorTriggeredByOthersWrite(bytDevice, 0)
        Catch excpt As Exception
            MessageBox.Show("Writing the last-on settings to Device:" + bytDevice.ToString + " failed. " + excpt.Message, "Last On")
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub mnuClearLastOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearLastOn.Click
        Dim bytDevice As Byte

        If (lvwConfigEnhanced.SelectedItems.Count <> 1) Then
            Beep()
            Return
        End If
        bytDevice = CByte(lvwConfigEnhanced.SelectedItems(0).Tag)
        Try
            Cursor.Current = Cursors.WaitCursor
            ' The value 15 replaces the 0 written by mnuQC_LastOn_Click. If the second write
            ' throws, the first one stays applied.
            m_Cyvetia.SensorLastOnWrite(bytDevice, 15)
            m_Cyvetia.SensorTriggeredByOthersWrite(bytDevice, 15)
        Catch excpt As Exception
            MessageBox.Show("Clearing the last-on settings of Device:" + bytDevice.ToString + " failed. " + excpt.Message, "Last On")
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub mnuQC_AuxProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuQC_AuxProfile.Click
        Dim bytDev As Byte

        If (lvwConfigEnhanced.SelectedItems.Count <> 1) Then
            Beep()
            Return
        End If
        bytDev = CByte(lvwConfigEnhanced.SelectedItems(0).Tag)
        ' All device writes and error reporting happen inside SetupSwitchProfileSeq.
        SetupSwitchProfileSeq(bytDev)
    End Sub

    Private Sub cmdCQ_AskPermission_Enabled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCQ_AskPermission_Enabled.Click
        Dim bytDevice As Byte

        If (lvwConfigEnhanced.SelectedItems.Count <> 1) Then
            Beep()
            Return
        End If
        bytDevice = CByte(lvwConfigEnhanced.SelectedItems(0).Tag)
        ' The four ask-permission handlers pair Off or On with 0 or 255. These calls are not
        ' inside a Try, so an exception from the device call leaves the handler unhandled.
        m_Cyvetia.EnableAskPermmisionOff(bytDevice, 0)
    End Sub

    Private Sub cmdCQ_AskPermission_Disable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCQ_AskPermission_Disable.Click
        Dim bytDevice As Byte

        If (lvwConfigEnhanced.SelectedItems.Count <> 1) Then
            Beep()
            Return
        End If
        bytDevice = CByte(lvwConfigEnhanced.SelectedItems(0).Tag)
        ' 255 is the counterpart to the 0 written by the Enabled handler.
        m_Cyvetia.EnableAskPermmisionOff(bytDevice, 255)
    End Sub

    Private Sub cmdCQ_AskPermission_Enabled_On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCQ_AskPermission_Enabled_On.Click
        Dim bytDevice As Byte

        If (lvwConfigEnhanced.SelectedItems.Count <> 1) Then
            Beep()
            Return
        End If
        bytDevice = CByte(lvwConfigEnhanced.SelectedItems(0).Tag)
        ' Same as the Off variant, but it goes through EnableAskPermmisionOn.
        m_Cyvetia.EnableAskPermmisionOn(bytDevice, 0)
    End Sub

    Private Sub cmdCQ_AskPermission_Disabled_Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCQ_AskPermission_Disabled_Off.Click
        Dim bytDevice As Byte

        If (lvwConfigEnhanced.SelectedItems.Count <> 1) Then
            Beep()
            Return
        End If
        bytDevice = CByte(lvwConfigEnhanced.SelectedItems(0).Tag)
        ' 255 is the counterpart to the 0 written by the Enabled_On handler.
        m_Cyvetia.EnableAskPermmisionOn(bytDevice, 255)
    End Sub

    Private Sub mnuDoubleSensor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDoubleSensor.Click
        Dim bytDevice As Byte

        If (lvwConfigEnhanced.SelectedItems.Count <> 1) Then
            Beep()
            Return
        End If
        bytDevice = CByte(lvwConfigEnhanced.SelectedItems(0).Tag)
        ' Passing all-zero targets makes DoubleSensorTargets read the current targets from the
        ' device itself.
        DoubleSensorTargets(bytDevice, 0, 0, 0, 0)
    End Sub

    Private Sub mnuDoubleSwitch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDoubleSwitch.Click
        Dim bytDevice As Byte

        If (lvwConfigEnhanced.SelectedItems.Count <> 1) Then
            Beep()
            Return
        End If
        bytDevice = CByte(lvwConfigEnhanced.SelectedItems(0).Tag)
        DoubleSwitchTargets(bytDevice, 0, 0, 0, 0)
    End Sub

    Private Sub mnuDoubleSensorSwitch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDoubleSensorSwitch.Click
        Dim bytDevice As Byte
        Dim Target1 As Byte
        Dim Target2 As Byte
        Dim Target3 As Byte
        Dim Target4 As Byte

        If (lvwConfigEnhanced.SelectedItems.Count <> 1) Then
            Beep()
            Return
        End If
        bytDevice = CByte(lvwConfigEnhanced.SelectedItems(0).Tag)
        ' The code relies on SensorTargetsRead filling the four targets for slot 0 under select 1.
        ' Because the targets are passed ByVal, each helper starts from these same values, and
        ' changes made by DoubleSensorTargets do not reach DoubleSwitchTargets. Example: reading
        ' 12,0,0,0 leads each helper to write 12,12,0,0, sensor under select 1 and switch under
        ' select 0. If Target1 is read as 0, each helper does its own read under its own select
        ' value.
        m_Cyvetia.SwitchSelectSet(bytDevice, True, 1)
        m_Cyvetia.SensorTargetsRead(bytDevice, 0, True, Target1, Target2, Target3, Target4)
        DoubleSensorTargets(bytDevice, Target1, Target2, Target3, Target4)
        DoubleSwitchTargets(bytDevice, Target1, Target2, Target3, Target4)

    End Sub

    ''' <summary>
    ''' Sets sequence trigger 85, copies one target list into all four target slots under select 0,
    ''' then writes the same profile sequence to slots 0 to 3. A failing call skips the rest,
    ''' reports the error and leaves earlier writes in place.
    ''' </summary>
    Private Sub SetupSwitchProfileSeq(ByVal bytAddress As Byte)
        Dim Target1 As Byte
        Dim Target2 As Byte
        Dim Target3 As Byte
        Dim Target4 As Byte

        Try
            Cursor.Current = Cursors.WaitCursor
            m_Cyvetia.SwitchSequenceTriggerWrite(bytAddress, 85)

            ' A nonzero first cached group in ECDArray is taken as a valid cached list, and all
            ' four cached groups are used. Otherwise the list is read from the device under select
            ' 1.
            If (ECDArray(bytAddress).EnhancedGroups(0) > 0) Then
                Target1 = ECDArray(bytAddress).EnhancedGroups(0)
                Target2 = ECDArray(bytAddress).EnhancedGroups(1)
                Target3 = ECDArray(bytAddress).EnhancedGroups(2)
                Target4 = ECDArray(bytAddress).EnhancedGroups(3)
            Else
                m_Cyvetia.SwitchSelectSet(bytAddress, True, 1)
                m_Cyvetia.SensorTargetsRead(bytAddress, 0, True, Target1, Target2, Target3, Target4)
            End If
            ' Select 0 must be set before the writes. Without it, the writes would go under select
            ' 1, which may still be active from the read in the Else branch.
            m_Cyvetia.SwitchSelectSet(bytAddress, True, 0)
            m_Cyvetia.SensorTargetsWrite(bytAddress, 0, True, Target1, Target2, Target3, Target4)
            m_Cyvetia.SensorTargetsWrite(bytAddress, 1, True, Target1, Target2, Target3, Target4)
            m_Cyvetia.SensorTargetsWrite(bytAddress, 2, True, Target1, Target2, Target3, Target4)
            m_Cyvetia.SensorTargetsWrite(bytAddress, 3, True, Target1, Target2, Target3, Target4)

            ' All four slots receive the same argument list. A failure partway through leaves the
            ' earlier slots written.
            m_Cyvetia.ProfileSequenceWrite(bytAddress, 0, 251, 0, 5, 0, 254)
            m_Cyvetia.ProfileSequenceWrite(bytAddress, 1, 251, 0, 5, 0, 254)
            m_Cyvetia.ProfileSequenceWrite(bytAddress, 2, 251, 0, 5, 0, 254)
            m_Cyvetia.ProfileSequenceWrite(bytAddress, 3, 251, 0, 5, 0, 254)


        Catch excpt As Exception
            MessageBox.Show("Setting up the switch profile sequence on Device:" + bytAddress.ToString + " failed. " + excpt.Message, "Switch Profile")
        End Try
        ' The cursor is reset after the Try block, so both the success path and the error path
        ' reach this step.
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies Target1 into the first zero slot among Target2 to Target4, then writes that list to
    ''' slots 0 to 3 under select 0. Examples: 12,0,0,0 becomes 12,12,0,0, and 12,7,0,0 becomes
    ''' 12,7,12,0.
    ''' </summary>
    Private Sub DoubleSwitchTargets(ByVal bytAddress As Byte, ByVal Target1 As Byte, ByVal Target2 As Byte, ByVal Target3 As Byte, ByVal Target4 As Byte)
        Try
            Cursor.Current = Cursors.WaitCursor
            m_Cyvetia.SwitchSelectSet(bytAddress, True, 0)
            ' A zero Target1 means the caller supplied no list, so the current one is read under
            ' the select value just set.
            If (Target1 = 0) Then
                m_Cyvetia.SensorTargetsRead(bytAddress, 0, True, Target1, Target2, Target3, Target4)
            End If
            ' The check is repeated because the read can still return a zero Target1. When that
            ' happens, there is nothing to duplicate and nothing is written.
            If (Target1 = 0) Then
                Return
            End If
            If (Target2 = 0) Then
                Target2 = Target1
            ElseIf (Target3 = 0) Then
                Target3 = Target1
            ElseIf (Target4 = 0) Then
                Target4 = Target1
            Else
                ' All four slots are already nonzero, so there is no room for a copy and no write
                ' is done.
                Return
            End If
            ' The same list goes to all four slots. A failure partway through leaves the earlier
            ' slots written.
            m_Cyvetia.SensorTargetsWrite(bytAddress, 0, True, Target1, Target2, Target3, Target4)
            m_Cyvetia.SensorTargetsWrite(bytAddress, 1, True, Target1, Target2, Target3, Target4)
            m_Cyvetia.SensorTargetsWrite(bytAddress, 2, True, Target1, Target2, Target3, Target4)
            m_Cyvetia.SensorTargetsWrite(bytAddress, 3, True, Target1, Target2, Target3, Target4)
        Catch excpt As Exception
            MessageBox.Show("Duplicating the switch targets on Device:" + bytAddress.ToString + " failed. " + excpt.Message, "Switch Targets")
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Works the same way as DoubleSwitchTargets, with the same fill rule and the same early
    ''' returns. The differences are that it selects 1 instead of 0 before reading and writing, and
    ''' that its error text differs.
    ''' </summary>
    Private Sub DoubleSensorTargets(ByVal bytAddress As Byte, ByVal Target1 As Byte, ByVal Target2 As Byte, ByVal Target3 As Byte, ByVal Target4 As Byte)
        Try
            Cursor.Current = Cursors.WaitCursor
            m_Cyvetia.SwitchSelectSet(bytAddress, True, 1)
            If (Target1 = 0) Then
                m_Cyvetia.SensorTargetsRead(bytAddress, 0, True, Target1, Target2, Target3, Target4)
            End If
            If (Target1 = 0) Then
                Return
            End If
            If (Target2 = 0) Then
                Target2 = Target1
            ElseIf (Target3 = 0) Then
                Target3 = Target1
            ElseIf (Target4 = 0) Then
                Target4 = Target1
            Else
                Return
            End If
            m_Cyvetia.SensorTargetsWrite(bytAddress, 0, True, Target1, Target2, Target3, Target4)
            m_Cyvetia.SensorTargetsWrite(bytAddress, 1, True, Target1, Target2, Target3, Target4)
            m_Cyvetia.SensorTargetsWrite(bytAddress, 2, True, Target1, Target2, Target3, Target4)
            m_Cyvetia.SensorTargetsWrite(bytAddress, 3, True, Target1, Target2, Target3, Target4)
        Catch excpt As Exception
            MessageBox.Show("Duplicating the sensor targets on Device:" + bytAddress.ToString + " failed. " + excpt.Message, "Sensor Targets")
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The inhibit calls take no device address and do not depend on the list selection.
    ''' </summary>
    Private Sub mnuResetInhibit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuResetInhibit.Click
        m_Cyvetia.InhibitReset()
    End Sub

    Private Sub mnuSetInhibit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetInhibit.Click
        m_Cyvetia.Inhibit()
    End Sub

    Private Sub mnuFastScanEnabled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub mnuECGLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuECGLoad.Click
        FileLoad()
    End Sub

    Private Sub mnuECGSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuECGSave.Click
        FileSave()
    End Sub

    Private Sub mnuEnhancedDTR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnhancedDTR.Click
        ' The dialog is created before the selection check, so it is disposed on both paths. A
        ' form shown with ShowDialog is not disposed when it closes.
        Dim frmAdvDTR As New dlgAdvancedDTR
        Dim Address As Byte
        If (lvwConfigEnhanced.SelectedItems.Count <> 1) Then
            Beep()
            frmAdvDTR.Dispose()
            Return
        End If
        Address = CByte(lvwConfigEnhanced.SelectedItems(0).Tag)
        ' The device type comes from the cached ECDArray entry for this address, not from reading
        ' the device.
        frmAdvDTR.Prime(m_Cyvetia, Address, ECDArray(Address).DeviceType)
        frmAdvDTR.ShowDialog()
        frmAdvDTR.Dispose()
    End Sub

    Private Sub mnuControllerRunMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuControllerRunMode.Click
        SetControllerMode(True)
    End Sub

    Private Sub mnuControllerStopMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuControllerStopMode.Click
        SetControllerMode(False)
    End Sub

    ''' <summary>
    ''' Each pair of run and stop handlers calls the same SetControllerMode. This handler and the
    ''' stop handler below also serve the enhanced menu items named in their Handles clauses.
    ''' </summary>
    Private Sub mnuControllerRunModeE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuControllerRunModeE.Click, mnuEnhancedControllerRunMode.Click
        SetControllerMode(True)
    End Sub

    Private Sub mnuControllerStopModeE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuControllerStopModeE.Click, mnuEnhancedControllerStopMode.Click
        SetControllerMode(False)
    End Sub

End Class
