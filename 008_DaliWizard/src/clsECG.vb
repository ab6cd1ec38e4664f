' Holds one device's query outcome and the fields read from its replies: type, version, status,
' groups, firmware, serial number and switch count. DeviceTypeCode gives the four-switch variant
' of one switch type its own code. Initialise marks the record as having no known type.
Option Strict On
Public Class clsECG
    Public Enum ResultEnum As Byte
        RESULT_OK = 0
        RESULT_FOUND = 1
        RESULT_NOTFOUND = 2
        RESULT_ERROR = 3
        RESULT_RESERVED = 4
        RESULT_MISSING = 5
        RESULT_COMMS_ERROR = 6
        ''' <summary>
        ''' Each result gets a fixed byte value, so a result can be stored or compared as a single
        ''' byte.
        ''' </summary>
        RESULT_NOVALID = 7 ' answered, but its data could not be read: the slot is left as it was
    End Enum
    ''' <summary>
    ''' Stays NOTFOUND until a result is stored.
    ''' </summary>
    Public QueryResult As ResultEnum = ResultEnum.RESULT_NOTFOUND

    Public Enum SCI_HEADER As Byte
        SCI_OK = &H50 'ECG message OK, no data
        SCI_DATA = &H51 ' ECG data
        SCI_NO = &H52 ' No such device
        SCI_ERROR = &H53 ' Error
        SCI_NO_RESPONSE = &H0 ' No response
    End Enum
    Public Enum SCI_ERROR As Byte
        RESULT_CRC = 1
        RESULT_BUS_SHORT = 2
        RESULT_RECEIVE_ERROR = 3
        RESULT_NO_REPLY = 4
    End Enum
    Public DeviceType As Byte
    Public Version As Byte
    Public Status As Byte
    Public Status2 As Byte
    Public Groups As UInt16
    Public Firmware As Byte
    Public Firmware2 As Byte
    Public VersionNumber As Int16
    Public ExtendedVersion As Int16
    Public SerialNumber As UInt32
    Public SwitchCount As Byte
    ''' <summary>
    ''' Starts at 255; Initialise leaves it alone.
    ''' </summary>
    Public SlaveType As Byte = 255
    ''' <summary>
    ''' Five bytes, 0 to 4; Initialise clears only 0 to 3.
    ''' </summary>
    Public EnhancedGroups(4) As Byte
    Public LastOn As Byte
    ''' <summary>
    ''' Any device with four switches counts, whatever its DeviceType.
    ''' </summary>
    Public Function IsDC0402() As Boolean
        Return Me.SwitchCount = 4
    End Function
    Public ReadOnly Property DeviceTypeCode() As Integer
        Get
            ' The four-switch variant gets 256, which is outside Byte range and cannot equal any
            ' DeviceType. The same type with 2 switches returns its DeviceType unchanged.
            If DeviceType = RenleLio.DeviceCode.DALI_CYVETIA_SWITCH And SwitchCount = 4 Then
                Return 256
            End If
            Return DeviceType
        End Get
    End Property
    ''' <summary>
    ''' Type 255 marks the record as unknown. SwitchCount, SlaveType and EnhancedGroups(4) keep
    ''' their previous values.
    ''' </summary>
    Public Sub Initialise()
        DeviceType = 255
        EnhancedGroups(0) = 0
        EnhancedGroups(1) = 0
        EnhancedGroups(2) = 0
        EnhancedGroups(3) = 0
    End Sub
End Class
