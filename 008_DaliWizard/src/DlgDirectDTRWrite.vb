' A dialog for sending single DALI commands to one device over a Comms connection and showing what
' it answers. Prime must run first: it stores the connection, short address and device type that
' the button handlers use. Each handler that uses the connection checks first that one has been
' primed and otherwise does nothing; the upgrade broadcast instead runs inside a Try. Query
' replies pass through AnswerText, so a device that stays silent leaves an empty box. ExtendedItem
' pairs a device type and a command byte with a caption.
Imports RenleLio

Public Class dlgAdvancedDTR
    Private _socket As Comms
    Private _addr As Byte
    Private _devicetype As Byte

    ''' <summary>
    ''' Calling this again retargets the same dialog instance at another device, and it re-evaluates
    ''' which controls apply to that device type.
    ''' </summary>
    Public Sub Prime(ByVal socket As Comms, ByVal addr As Byte, ByVal devicetype As Byte)
        _socket = socket
        _addr = addr
        _devicetype = devicetype

        ' Only the DALI_CYVETIA_PE device type gets the current-lux group; for any other type the
        ' group stays disabled.
        If _devicetype = DeviceCode.DALI_CYVETIA_PE Then
            gbCurrentLux.Enabled = True
        Else
            gbCurrentLux.Enabled = False
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
cmdClose.Click
        ' Hiding instead of closing keeps the instance and its primed fields for the next Show.
        Me.Hide()
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            cmdClear.Click
        If Not IsNothing(_socket) Then
            ' This write carries no device address, unlike the other handlers here.
            _socket.WriteDTR(0)
        End If
    End Sub

    ''' <summary>The value a query read, or an empty box when the device didn't answer.</summary>
    Private Shared Function AnswerText(ByVal Result As Comms.DaliReturn, ByVal Data As Byte) As String
        ' Only a DaliData result counts as an answer. For example, if Data is left at 0 with any
        ' other result, the box shows "" rather than "0".
        If Result = Comms.DaliReturn.DaliData Then Return Data.ToString
        Return ""
    End Function

    Private Sub cmdRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            cmdRead.Click
        Dim Data As Byte
        If Not IsNothing(_socket) Then
            ' Data starts at 0 and is shown only when the query reports DaliData.
            Dim Result As Comms.DaliReturn = _socket.QueryEnhancedDTR(_addr, Data)
            txtCurrentValue.Text = AnswerText(Result, Data)
        End If
    End Sub

    Private Sub cmdReadAdvancedValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            cmdReadAdvancedValue.Click
        Dim Data As Byte
        If Not IsNothing(_socket) Then
            Dim Result As Comms.DaliReturn = _socket.QueryAdvancedValue(_addr, Data)
            txtAdvanceValue.Text = AnswerText(Result, Data)
        End If
    End Sub

    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
     cmdReset.Click
        If Not IsNothing(_socket) Then
            _socket.ResetECD(_addr)
        End If
    End Sub

    Private Sub cmdResetInhibit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            cmdResetInhibit.Click
        Dim DTR As Short = 0
        If Not IsNothing(_socket) Then
            _socket.InhibitReset()
        End If
    End Sub

    Private Sub cmdInhibit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            cmdInhibit.Click
        If Not IsNothing(_socket) Then
            _socket.Inhibit(_addr)
        End If
    End Sub

    Private Sub cmdWriteLegacy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            cmdWriteLegacy.Click
        Dim DTVal As Byte
        If Not IsNothing(_socket) Then
            'Set DTR 3 to the legacy advanced variable
            _socket.SetDTR3(_addr, 138)
            'Read the current value to set DTR1
            _socket.GetAdvancedVariable(_addr)
            ' The checkbox maps to 1 when ticked and 0 when clear; that value is written as the
            ' advanced variable.
            If chkLegacy.Checked Then
                DTVal = 1
            Else
                DTVal = 0
            End If
            _socket.SetAdvancedVariable(_addr, DTVal)
        End If

    End Sub

    Private Sub cmdReadlegacy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
     cmdReadlegacy.Click
        If Not IsNothing(_socket) Then
            'Set DTR 3 to the legacy advanced variable
            _socket.SetDTR3(_addr, 138)
            Dim LegacyMode As Byte
            LegacyMode = _socket.GetAdvancedVariable(_addr)
            ' Only exactly 1 ticks the box; any other value, such as 0 or 2, clears it.
            If LegacyMode = 1 Then
                chkLegacy.Checked = True
            Else
                chkLegacy.Checked = False
            End If
        End If

    End Sub

    Private Sub cmdCurrentLux_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCurrentLux.Click
        Dim _lux As Decimal
        If Not IsNothing(_socket) Then
            _socket.SensorPECurrentLux(_addr, 1000, _lux)
            txtLux.Text = _lux.ToString(0)
        End If

    End Sub

    Private Sub cmdUpgrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpgrade.Click
        Try
            ' Any failure here is caught and reported to the user.
            _socket.BroadcastSensorUpgrade()
        Catch ex As Exception
            MessageBox.Show("Sensor upgrade failed: " & ex.Message)
        End Try

    End Sub
End Class

''' <summary>
''' Plain holder with public fields; the caption defaults to an empty string when omitted.
''' </summary>
Public Class ExtendedItem
    Public m_DeviceType As Byte
    Public m_Command As Byte
    Public m_Caption As String
    Public Sub New(ByVal DeviceType As Byte, ByVal Command As Byte, Optional ByVal Caption As String = "")
        m_DeviceType = DeviceType
        m_Command = Command
        m_Caption = Caption
    End Sub
End Class
