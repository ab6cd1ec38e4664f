''' <summary>
''' Converts raw DALI values into display text, and converts percent text back into arc level bytes.
''' Arc levels follow a logarithmic curve where byte 1 is 0.1% and byte 254 is 100%: ArcLevel
''' computes it, and ArcLevelPercent inverts it for LevelText and other callers. Status, failure and
''' emergency bytes are read as bitmaps through GetBit, each set bit adding a ", name" piece whose
''' leading separator is cut off at the end. StatusText calls FailureStatusText, which looks up each
''' bit name in the bit sub-tables of ExtendedCmdText, so editing one of these three changes what
''' the others show. The module keeps no state, so its functions can be called in any order.
''' </summary>
Module modDali
    ''' <summary>
    ''' Device type codes 0 to 10 as the gear reports them. DeviceTypeText, StatusText,
    ''' ExtendedCmdText and FailureStatusText switch on these values, and ExtendedCmdText has
    ''' command tables only for 0, 1, 2, 3, 6 and 7.
    ''' </summary>
    Public Const DALI_DEVICETYPE_FLUORESCENT As Byte = 0
    Public Const DALI_DEVICETYPE_EMERGENCY As Byte = 1
    Public Const DALI_DEVICETYPE_DISCHARGE As Byte = 2
    Public Const DALI_DEVICETYPE_HALOGEN As Byte = 3

    Public Const DALI_DEVICETYPE_INCANDESCENT As Byte = 4
    Public Const DALI_DEVICETYPE_CONVERTER As Byte = 5

    Public Const DALI_DEVICETYPE_LED As Byte = 6
    Public Const DALI_DEVICETYPE_SWITCHING As Byte = 7

    Public Const DALI_DEVICETYPE_COLOURCONTROL As Byte = 8
    Public Const DALI_DEVICETYPE_SEQUENCER As Byte = 9
    Public Const DALI_DEVICETYPE_OPTICAL As Byte = 10

    ''' <summary>
    ''' These two codes lie outside 0 to 10. DALI_DEVICETYPE_DC200_OSI is &amp;HEA, which is at or
    ''' above &amp;H80, so StatusText handles it in its second branch rather than as a control gear
    ''' bitmap.
    ''' </summary>
    Public Const DALI_DEVICETYPE_DC200 As Byte = 18
    Public Const DALI_DEVICETYPE_DC200_OSI As Byte = &HEA

    ''' <summary>
    ''' Lies outside the Byte range, so it can only be passed where the device type is an Integer,
    ''' as in DeviceTypeText. StatusText and ExtendedCmdText take a Byte and can never receive it.
    ''' </summary>
    Public Const DALI_DC0402_VIRTUAL As Integer = &H100

    Public Const MASKTEXT_SYSTEMFAIL As String = "Current"
    Public Const MASKTEXT_PWRON As String = "Previous"

    ''' <summary>
    ''' Tests one bit by building the mask 2 ^ BitNum, with bit 0 the least significant. BitNum 31
    ''' or more makes CInt overflow, so the usable bits are 0 to 30; every caller in this module
    ''' uses 0 to 7. Example: Value &amp;H14 with BitNum 2 builds mask 4, and 20 And 4 is 4, so the
    ''' result is True.
    ''' </summary>
    Public Function GetBit(ByVal Value As Integer, ByVal BitNum As Byte) As Boolean
        Dim int As Integer = CInt(Math.Pow(2R, CDbl(BitNum)))
        Return ((Value And int) <> 0)

    End Function

    ''' <summary>
    ''' Returns Value with one bit forced on or off and the others unchanged. BitNum must be 0 to
    ''' 15, because Convert.ToUInt16 throws OverflowException for 2 ^ 16 and above. Example: Value 5
    ''' with bit 1 set gives 7, and Value 5 with bit 0 cleared gives 4.
    ''' </summary>
    Public Function SetBit(ByVal Value As UInt16, ByVal BitNum As Byte, ByVal SetClear As Boolean) As UInt16
        Dim uInt As UInt16

        ' Both branches build the same mask and differ only in how they combine it with Value.
        If SetClear Then
            uInt = Convert.ToUInt16(Math.Pow(2R, CDbl(BitNum)))
            Return CType(Value Or uInt, UInt16)
        Else
            uInt = Convert.ToUInt16(Math.Pow(2R, CDbl(BitNum)))
            ' Not of the mask keeps every bit except BitNum, so the And clears only that bit.
            Return CType(Value And (Not uInt), UInt16)
        End If

    End Function

    ''' <summary>
    ''' Parses a level entered either as a bare number or with a trailing percent sign, so "50" and
    ''' "50%" both give 50. Any other text gives 0, including an empty string and text with the sign
    ''' anywhere but at the end.
    ''' </summary>
    Public Function ValP(ByVal sPercent As String) As Double
        If IsNumeric(sPercent) Then Return Val(sPercent)
        ' Only the final character is removed. Val then reads the rest up to the first character
        ' it cannot parse, so "12.5 %" still yields 12.5.
        If Right(sPercent, 1) = "%" Then Return Val(Left(sPercent, Len(sPercent) - 1))
        Return 0R
    End Function


    ''' <summary>
    ''' Classifies a byte array by the low two bits of its first byte, and only pattern 1 looks at
    ''' the second byte. Examples: first byte &amp;H07 (low bits 3) gives 2; first byte &amp;H05
    ''' gives 1 when the second byte is &amp;HFF, and 0 otherwise.
    ''' </summary>
    Public Function Found(ByVal bytData() As Byte) As Byte
        ' Only a missing array returns &HFF. An empty array throws IndexOutOfRangeException when
        ' element 0 is read, and pattern 1 also needs a second element.
        If IsNothing(bytData) Then Return &HFF

        ' And 3 keeps only bits 0 and 1, so the four Case values cover every possible byte.
        Select Case bytData(0) And 3
            Case 0  ' OSI + CLIPSAL
                Return 0
            Case 1  ' ECG 1.0?
                If bytData(1) = &HFF Then
                    Return 1
                Else
                    Return 0
                End If
            Case 2
                Return 0
            Case 3  ' ECG 2.0+1.0?
                Return 2
        End Select
    End Function

    ''' <summary>
    ''' Uses the same low-two-bit split as Found but returns the pattern itself, 0 to 3. The
    ''' exception is pattern 3 with a second byte of 2, which returns &amp;HFF, the same value used
    ''' for a missing array. The second byte is read before the Select, so the array needs at least
    ''' two elements whatever its first byte is.
    ''' </summary>
    Public Function AnalyzeFound(ByVal bytData() As Byte) As Byte
        Dim bytCode2 As Byte

        If IsNothing(bytData) Then Return &HFF

        bytCode2 = bytData(1)
        Select Case bytData(0) And 3
            Case 0  ' OSI + CLIPSAL
                Return 0
            Case 1  ' ECG 1.0?
                Return 1
            Case 2
                Return 2
            Case 3  ' ECG 2.0+1.0?
                ' Example: bytes &H03, &H02 give &HFF, while bytes &H03, &H01 give 3.
                If bytCode2 = 2 Then
                    Return &HFF ' SPECIAL one off
                Else
                    Return 3
                End If
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Converts percent text to a level byte with level = (log10(p) + 1) * 253 / 3 + 1, so 0.1%
    ''' maps to 1, 1% to 85 and 100% to 254. Example: "50%" gives log10 50 = 1.699, then 2.699 * 253
    ''' / 3 + 1 = 228.6, which CByte rounds to 229.
    ''' </summary>
    Public Function ArcLevel(ByVal ArcLevelPercent As String) As Byte
        Dim dbl As Double = ValP(ArcLevelPercent)
        ' Text that ValP reads as 0, including text it cannot parse, takes log10 of 0, which is
        ' negative infinity. CByte then throws OverflowException, as it does for any result
        ' outside 0 to 255.
        Return CByte((Math.Log10(dbl) + 1) * 253 / 3 + 1)
    End Function

    ''' <summary>
    ''' Inverse of ArcLevel: percent = 10 ^ ((level - 1) / (253 / 3) - 1), formatted with strFormat
    ''' and followed by a percent sign. Example: level 128 gives 127 / 84.333 - 1 = 0.5059, and 10 ^
    ''' 0.5059 = 3.206, shown as "3.206%" with the default format.
    ''' </summary>
    Public Function ArcLevelPercent(ByVal ArcLevel As Byte, Optional ByVal strFormat As String = "0.000", Optional ByVal MaskText As String = "-") As String

        ' 255 is checked first and returned as the caller's mask text. 254 and 0 get fixed text; 0
        ' cannot come from the curve, whose formula would give about 0.097 there.
        If ArcLevel = &HFF Then Return MaskText
        If ArcLevel = &HFF - 1 Then Return "100%"
        If ArcLevel = 0 Then Return "0%"

        ' Level 1 gives 10 ^ -1 = 0.1%, and each further step multiplies the percentage by 10 ^ (3
        ' / 253), about 1.028.
        Dim dbl As Double = Math.Pow(10, (ArcLevel - 1) / (253 / 3) - 1)
        Return Format(dbl, strFormat) & "%"

    End Function


    ''' <summary>
    ''' Takes an Integer, not a Byte, so the &amp;H100 virtual type can be matched alongside the
    ''' one-byte bus device types. Select Case uses the first matching Case, so a RenleLio code that
    ''' equals an earlier constant gets the earlier text.
    ''' </summary>
    Public Function DeviceTypeText(ByVal bytDeviceType As Integer, Optional ByVal bytSlave As Byte = &HFF) As String
        ' After the device text is chosen, the SlaveText suffix is appended after one space. The
        ' default bytSlave of &HFF maps to an empty suffix, so the result then ends in a trailing
        ' space. Example: type 6 with slave 1 gives "DALI LED (Dual slave)".
        Select Case bytDeviceType
            Case DALI_DEVICETYPE_FLUORESCENT
                DeviceTypeText = "DALI Fluorescent"
            Case DALI_DEVICETYPE_EMERGENCY
                DeviceTypeText = "DALI Emergency"
            Case DALI_DEVICETYPE_DISCHARGE
                DeviceTypeText = "DALI Discharge"
            Case DALI_DEVICETYPE_HALOGEN
                DeviceTypeText = "DALI Halogen"
            Case DALI_DEVICETYPE_INCANDESCENT
                DeviceTypeText = "DALI Incandescent"
            Case DALI_DEVICETYPE_CONVERTER
                DeviceTypeText = "DALI Converter"
            Case DALI_DEVICETYPE_LED
                DeviceTypeText = "DALI LED"
            Case DALI_DEVICETYPE_SWITCHING
                DeviceTypeText = "DALI Switching"
            Case DALI_DEVICETYPE_COLOURCONTROL
                DeviceTypeText = "DALI Colour Control"
            Case DALI_DEVICETYPE_SEQUENCER
                DeviceTypeText = "DALI Sequencer"
            Case DALI_DEVICETYPE_OPTICAL
                DeviceTypeText = "DALI Optical"

            Case DALI_DEVICETYPE_DC200
                DeviceTypeText = "DALI Advanced Counter"

            Case RenleLio.DeviceCode.DALI_CYVETIA_SENSOR
                DeviceTypeText = "CLIPSAL Multi-Sensor"
            Case RenleLio.DeviceCode.DALI_CYVETIA_PIR
                DeviceTypeText = "CLIPSAL Sensor"
            Case RenleLio.DeviceCode.DALI_CYVETIA_SWITCH
                DeviceTypeText = "CLIPSAL Switch"
            Case RenleLio.DeviceCode.DALI_CYVETIA_PE
                DeviceTypeText = "CLIPSAL PE"
            Case DALI_DEVICETYPE_DC200_OSI
                DeviceTypeText = "DC200-OSI Room Controller"

            Case RenleLio.DeviceCode.DALI_DEVICETYPE_MSENSOR
                DeviceTypeText = "Tridonic MSensor"

            Case RenleLio.DeviceCode.DALI_DEVICETYPE_MULTIPLE  ' MultiCast - Broadcast
                DeviceTypeText = "DALI Multi Device"

            Case DALI_DC0402_VIRTUAL
                DeviceTypeText = "DCDALI-0402"
            ' Any code without a Case is reported as the fixed prefix followed by its decimal
            ' value.
            Case Else
                DeviceTypeText = "Unknown Device Type " & bytDeviceType.ToString

        End Select

        DeviceTypeText &= " " & SlaveText(bytSlave)
    End Function

    ''' <summary>
    ''' Only the codes 0, 1 and 2 get a suffix. Every other value, including the &amp;HFF default
    ''' that DeviceTypeText passes, gives an empty string.
    ''' </summary>
    Public Function SlaveText(ByVal bytSlave As Byte) As String

        Select Case bytSlave
            Case &H2
                SlaveText = "(Rotary slave)"
            Case &H1
                SlaveText = "(Dual slave)"
            Case &H0
                SlaveText = "(Single slave)"
            Case Else
                SlaveText = String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Names fade rate codes 1 to 15. Each entry is the previous one divided by the square root of
    ''' two, from 357.796 at code 1 and 253 at code 2 down to 2.795 at code 15. Code 0 and anything
    ''' above 15 give "None". ShowValue adds the two-digit code in front and ShowUnits appends the
    ''' unit, so code 3 with both flags gives "03: 178.898 steps/sec".
    ''' </summary>
    Public Function FadeRateText(ByVal bytFadeRate As Byte, Optional ByVal ShowValue As Boolean = False, Optional ByVal ShowUnits As Boolean = False) As String
        Dim strUnits As String = " steps/sec"

        Select Case bytFadeRate
            Case 1
                FadeRateText = "357.796"
            Case 2
                FadeRateText = "253.000"
            Case 3
                FadeRateText = "178.898"
            Case 4
                FadeRateText = "126.500"
            Case 5
                FadeRateText = "89.449"
            Case 6
                FadeRateText = "63.250"
            Case 7
                FadeRateText = "44.725"
            Case 8
                FadeRateText = "31.625"
            Case 9
                FadeRateText = "22.362"
            Case 10
                FadeRateText = "15.813"
            Case 11
                FadeRateText = "11.181"
            Case 12
                FadeRateText = "7.906"
            Case 13
                FadeRateText = "5.591"
            Case 14
                FadeRateText = "3.953"
            Case 15
                FadeRateText = "2.795"
            Case Else
                FadeRateText = "None"
        End Select

        ' The prefix comes from the raw code, so it is added even for codes that read "None",
        ' giving for example "00: None".
        If ShowValue Then FadeRateText = bytFadeRate.ToString("00") & ": " & FadeRateText
        If ShowUnits Then FadeRateText &= strUnits

    End Function

    ''' <summary>
    ''' Names fade time codes in seconds, where each value is 0.5 times the square root of two
    ''' raised to the code. Even codes are therefore powers of two: code 2 gives 1.000, 4 gives
    ''' 2.000 and 8 gives 8.000. Code 0 is shown as "&lt;0.707" rather than 0.5, and codes above 15
    ''' give "Invalid". The flags work as in FadeRateText, so code 10 with both gives "10: 16.000
    ''' sec".
    ''' </summary>
    Public Function FadeTimeText(ByVal bytFadeTime As Byte, Optional ByVal ShowValue As Boolean = False, Optional ByVal ShowUnits As Boolean = False) As String
        Dim strUnits As String = " sec"

        Select Case bytFadeTime
            Case 0
                FadeTimeText = "<0.707"
            Case 1
                FadeTimeText = "0.707"
            Case 2
                FadeTimeText = "1.000"
            Case 3
                FadeTimeText = "1.414"
            Case 4
                FadeTimeText = "2.000"
            Case 5
                FadeTimeText = "2.828"
            Case 6
                FadeTimeText = "4.000"
            Case 7
                FadeTimeText = "5.657"
            Case 8
                FadeTimeText = "8.000"
            Case 9
                FadeTimeText = "11.314"
            Case 10
                FadeTimeText = "16.000"
            Case 11
                FadeTimeText = "22.627"
            Case 12
                FadeTimeText = "32.000"
            Case 13
                FadeTimeText = "45.255"
            Case 14
                FadeTimeText = "64.000"
            Case 15
                FadeTimeText = "90.510"
            Case Else
                FadeTimeText = "Invalid"
        End Select

        If ShowValue Then FadeTimeText = bytFadeTime.ToString("00") & ": " & FadeTimeText
        If ShowUnits Then FadeTimeText &= strUnits

    End Function

    ''' <summary>
    ''' Describes a level in one of two ways. When bytDirect is non-zero, bytCommand is an arc level
    ''' shown as a whole percentage through ArcLevelPercent. Otherwise bytCommand is a command code.
    ''' </summary>
    Public Function LevelText(ByVal bytDirect As Byte, ByVal bytCommand As Byte) As String

        ' A Byte used as an If condition is True for any non-zero value, so 1 and 255 both take
        ' the direct path.
        If bytDirect Then
            ' Format "0" rounds to a whole percent, so level 128 reads "3%", 254 reads "100%" and
            ' 255 reads "-".
            LevelText = ArcLevelPercent(bytCommand, "0", "-")
        Else
            Select Case bytCommand
                Case 0
                    LevelText = "OFF"
                Case 5
                    LevelText = "Maximum"
                Case 6
                    LevelText = "Minimum"
                ' Codes 16 to 31 are the sixteen scenes, numbered from 1 with no space before the
                ' number: 16 gives "Scene1" and 31 gives "Scene16".
                Case 16 To 31
                    LevelText = "Scene" & Format$((bytCommand - 16) + 1, "0")
                Case Else
                    LevelText = "Unknown"
            End Select
        End If

    End Function

    ' Return the respective string for the bytStatus. The string depends on the devicetype as well
    Public Function StatusText(ByVal bytDeviceType As Byte, ByVal bytStatus As Byte, ByVal bytStatus2 As Byte, ByVal Enhanced As Boolean) As String

        StatusText = String.Empty ' Set default to empty string so we know if we've got an unknown bytStatus

        ' Types below &H80 are read as control gear status bitmaps. Types at &H80 and above take
        ' the second branch, where only a status of 0 produces text. Example: type &HEA with
        ' status 5 returns an empty string.
        If bytDeviceType < &H80 Then

            ' DALI and GTS8 address modes
            If bytStatus = 0 Then           ' GTS.8 OFF
                ' Status 0 and status 4 (only the lamp-on bit set) get a short text before any bit
                ' list is built.
                StatusText = "OFF"
            ElseIf bytStatus = 4 Then       ' GTS.8 ON
                StatusText = "ON"
            Else

                ' From here each set bit adds ", name" in bit order. Bit 2 always adds either ON
                ' or OFF, so the text is never empty when the separator is cut. Example: status
                ' &H06 builds ", Lamp Failure, ON".
                If GetBit(bytStatus, 0) Then
                    StatusText = ", Control Gear Error"
                End If

                If GetBit(bytStatus, 1) Then
                    StatusText &= ", Lamp Failure"
                End If

                If GetBit(bytStatus, 2) Then
                    StatusText &= ", ON"
                Else
                    StatusText &= ", OFF"
                End If

                If GetBit(bytStatus, 3) Then
                    StatusText &= ", Limit Reached"
                End If

                If GetBit(bytStatus, 4) Then
                    StatusText &= ", Fade Running"
                End If

                If GetBit(bytStatus, 5) Then
                    StatusText &= ", Reset State"
                End If

                If GetBit(bytStatus, 6) Then
                    StatusText &= ", Missing Short Address"
                End If

                If GetBit(bytStatus, 7) Then
                    StatusText &= ", Power Restored"
                End If

                ' Mid$ from character 3 drops the first ", ", so ", Lamp Failure, ON" becomes
                ' "Lamp Failure, ON".
                StatusText = Mid$(StatusText, 3)

            End If

            ' Type 0 gets no failure suffix. Every other type below &H80 appends FailureStatusText
            ' of bytStatus2 in brackets, including "No failures" and "-". Example: type 6 with
            ' status &H06 and status2 &H01 ends as "LAMP FAILURE, ON (SHORT CIRCUIT)" after
            ' upper-casing.
            If bytDeviceType > 0 Then
                StatusText = StatusText & " (" & FailureStatusText(bytDeviceType, bytStatus2) & ")"
            End If
        Else
            ' ECD/ECG address mode -> hence 0 means not suppported by device
            If bytStatus = 0 Then
                ' A zero status gets a hint to use ECD addressing when the device was not
                ' addressed in enhanced mode and its type is between
                ' RenleLio.DeviceCode.DALI_CYVETIA_SWITCH and 187. Any other zero status reads
                ' "(0)".
                If Not Enhanced And bytDeviceType >= RenleLio.DeviceCode.DALI_CYVETIA_SWITCH And bytDeviceType <= 187 Then
                    StatusText = "Enhanced device! Address as ECD"
                Else
                    StatusText = "(" & bytStatus.ToString & ")"
                End If
            End If

        End If

        ' Upper-casing happens once here, so every branch comes out in capitals, the failure
        ' suffix included.
        StatusText = UCase$(StatusText) ' Make ensure we capitalise

    End Function

    ''' <summary>
    ''' Looks up the name of an extended command for a device type. For commands that answer with a
    ''' bitmap, bytParam 0 to 7 picks the name of that bit, and any other bytParam, including the
    ''' &amp;HFF default, gives the name of the whole query. Example: emergency type with &amp;HFC
    ''' and bytParam 3 gives "Emergency Lamp failure", while the same command without bytParam gives
    ''' "Failure Status".
    ''' </summary>
    Public Function ExtendedCmdText(ByVal DeviceType As Byte, ByVal bytCmd As Byte, Optional ByVal bytParam As Byte = &HFF) As String

        ' This starting value stays in place for commands that a table handles in an empty Case,
        ' or leaves out of a Select that has no Case Else; the switching table relies on this.
        ExtendedCmdText = "Reserved"

        Select Case DeviceType
            Case DALI_DEVICETYPE_FLUORESCENT
                Select Case bytCmd
                    ' Fluorescent gear has only the version query here; every other command reads
                    ' "Reserved".
                    Case &HFF
                        ExtendedCmdText = "Extended Version Number"
                    Case Else
                        ExtendedCmdText = "Reserved"
                End Select

            Case DALI_DEVICETYPE_EMERGENCY
                Select Case bytCmd
                    Case &HE0
                        ExtendedCmdText = "Rest"
                    Case &HE1
                        ExtendedCmdText = "Inhibit"
                    Case &HE2
                        ExtendedCmdText = "Re-light/Reset Inhibit"

                    Case &HE3
                        ExtendedCmdText = "Start Function Test"
                    Case &HE4
                        ExtendedCmdText = "Start Duration Test"
                    Case &HE5
                        ExtendedCmdText = "Stop Test"

                    Case &HE6
                        ExtendedCmdText = "Reset Function Test Done Flag"
                    Case &HE7
                        ExtendedCmdText = "Reset Duration Test Done Flag"
                    Case &HE8
                        ExtendedCmdText = "Reset Lamp Time"

                    Case &HE9
                        ExtendedCmdText = "Store DTR as Emergency Level"
                    Case &HEA
                        ExtendedCmdText = "Store Test Delay Time high-byte"

                    Case &HEB
                        ExtendedCmdText = "Store Test Delay Time low-byte"
                    Case &HEC
                        ExtendedCmdText = "Store Function Test Interval"
                    Case &HED
                        ExtendedCmdText = "Store Duration Test Interval"
                    Case &HEE
                        ExtendedCmdText = "Store Test Execution Timout"
                    Case &HEF
                        ExtendedCmdText = "Store Prolong Time"

                    Case &HF0
                        ExtendedCmdText = "Identify"
                    Case &HF1
                        ExtendedCmdText = "Battery Charge"

                    Case &HF2
                        ' These indexes match the bytDTR values of EmgTimingValueText. Items 0 and
                        ' 1 share the next function test name and items 2 and 3 the next duration
                        ' test name, then come the intervals, the timeout and the prolong time.
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Next Function Test"
                            Case 1
                                ExtendedCmdText = "Next Function Test"
                            Case 2
                                ExtendedCmdText = "Next Duration Test"
                            Case 3
                                ExtendedCmdText = "Next Duration Test"
                            Case 4
                                ExtendedCmdText = "Function Test Interval"
                            Case 5
                                ExtendedCmdText = "Duration Test Interval"
                            Case 6
                                ExtendedCmdText = "Test Execution Timeout"
                            Case 7
                                ExtendedCmdText = "Prolong Time"
                            Case Else
                                ExtendedCmdText = "Timing"
                        End Select
                    Case &HF3
                        ExtendedCmdText = "Duration Test Result"
                    Case &HF4
                        ExtendedCmdText = "Lamp Emergency Time"
                    Case &HF5
                        ExtendedCmdText = "Lamp Total Operation Time"

                    Case &HF6
                        ExtendedCmdText = "Emergency Level"
                    Case &HF7
                        ExtendedCmdText = "Emergency Minimum Level"
                    Case &HF8
                        ExtendedCmdText = "Emergency Maximum Level"
                    Case &HF9
                        ExtendedCmdText = "Rated Duration"
                    Case &HFA
                        ' &HFA to &HFD answer with bitmaps, so each picks its bit name from
                        ' bytParam and falls back to the title of the query.
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Rest mode"
                            Case 1
                                ExtendedCmdText = "Normal (Standby) mode"
                            Case 2
                                ExtendedCmdText = "Emergency mode"
                            Case 3
                                ExtendedCmdText = "Extended Emergency Mode"
                            Case 4
                                ExtendedCmdText = "Function Test in progress"
                            Case 5
                                ExtendedCmdText = "Duration Test in progress"
                            Case 6
                                ExtendedCmdText = "Hard-wired Inhibit active"
                            Case 7
                                ExtendedCmdText = "Hard-wired Switch is on"
                            Case Else
                                ExtendedCmdText = "Emergency Mode"
                        End Select
                    Case &HFB
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Integral emergency control gear"
                            Case 1
                                ExtendedCmdText = "Maintained control gear"
                            Case 2
                                ExtendedCmdText = "Switched maintained control gear"
                            Case 3
                                ExtendedCmdText = "Auto-test capability"
                            Case 4
                                ExtendedCmdText = "Adjustable emergency level"
                            Case 5
                                ExtendedCmdText = "Hardwired inhibit supported"
                            Case 6
                                ExtendedCmdText = "Physical selection supported"
                            Case 7
                                ExtendedCmdText = "Re-light in rest mode supported"
                            Case Else
                                ExtendedCmdText = "Features"
                        End Select
                    Case &HFC
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Circuit failure"
                            Case 1
                                ExtendedCmdText = "Battery duration failure"
                            Case 2
                                ExtendedCmdText = "Battery failure"
                            Case 3
                                ExtendedCmdText = "Emergency Lamp failure"
                            Case 4
                                ExtendedCmdText = "Function Test max delay exceeded"
                            Case 5
                                ExtendedCmdText = "Duration Test max delay exceeded"
                            Case 6
                                ExtendedCmdText = "Function Test failed"
                            Case 7
                                ExtendedCmdText = "Duration Test failed"
                            Case Else
                                ExtendedCmdText = "Failure Status"
                        End Select
                    Case &HFD
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Inhibit mode"
                            Case 1
                                ExtendedCmdText = "Function Test done"
                            Case 2
                                ExtendedCmdText = "Duration Test done"
                            Case 3
                                ExtendedCmdText = "Battery fully charged"
                            Case 4
                                ExtendedCmdText = "Function Test request pending"
                            Case 5
                                ExtendedCmdText = "Duration Test request pending"
                            Case 6
                                ExtendedCmdText = "Identification active"
                            Case 7
                                ExtendedCmdText = "Physically selected"
                            Case Else
                                ExtendedCmdText = "Emergency Status"
                        End Select

                    Case &HFE
                        ExtendedCmdText = "Store DTR selected function"
                    Case &HFF
                        ExtendedCmdText = "Extended Version Number"
                    Case Else
                        ExtendedCmdText = "Reserved"
                End Select
            ' FailureStatusText names each set failure bit by calling this function with the
            ' failure table code (&HFC or &HF1) and the bit number. Editing those sub-tables
            ' therefore changes the failure texts shown in StatusText.
            Case DALI_DEVICETYPE_DISCHARGE

                ' The &HFB and &HFC sub-tables below have the same eight bit names and differ only
                ' in the title returned for other bytParam values.
                Select Case bytCmd
                    Case &HE0
                        ExtendedCmdText = "Reset Stored Failure"
                    Case &HF0
                        ExtendedCmdText = "Identify"
                    Case &HF1
                        ExtendedCmdText = "Query Thermal Load"
                    Case &HF2
                        ExtendedCmdText = "Query Thermal Overload Time"
                    Case &HF3
                        ExtendedCmdText = "Query Thermal Overload Time"

                    Case &HFA
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Mains voltage too low can be queired"
                            Case 1
                                ExtendedCmdText = "Mains voltage too high can be queried"
                            Case 2
                                ExtendedCmdText = "Converter thermal load/overload time"
                            Case 3
                                ExtendedCmdText = "Reserved"
                            Case 4
                                ExtendedCmdText = "Reserved"
                            Case 5
                                ExtendedCmdText = "Reserved"
                            Case 6
                                ExtendedCmdText = "Lamp voltage out of specification can be query"
                            Case 7
                                ExtendedCmdText = "Physical selection supported"
                            Case Else
                                ExtendedCmdText = "Features"
                        End Select
                    Case &HFB
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Mains voltage too low"
                            Case 1
                                ExtendedCmdText = "Mains voltage too high"
                            Case 2
                                ExtendedCmdText = "Converter thermal overload"
                            Case 3
                                ExtendedCmdText = "Reserved"
                            Case 4
                                ExtendedCmdText = "Ignition time out"
                            Case 5
                                ExtendedCmdText = "Reserved"
                            Case 6
                                ExtendedCmdText = "Lamp voltage out of specification"
                            Case 7
                                ExtendedCmdText = "Lamp cycling failure"
                            Case Else
                                ExtendedCmdText = "Actual Failure Status"
                        End Select
                    Case &HFC
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Mains voltage too low"
                            Case 1
                                ExtendedCmdText = "Mains voltage too high"
                            Case 2
                                ExtendedCmdText = "Converter thermal overload"
                            Case 3
                                ExtendedCmdText = "Reserved"
                            Case 4
                                ExtendedCmdText = "Ignition time out"
                            Case 5
                                ExtendedCmdText = "Reserved"
                            Case 6
                                ExtendedCmdText = "Lamp voltage out of specification"
                            Case 7
                                ExtendedCmdText = "Lamp cycling failure"
                            Case Else
                                ExtendedCmdText = "Stored Failure Status"
                        End Select
                    Case &HFD
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Run-up time ready"
                            Case 1
                                ExtendedCmdText = "Arc power at requested value"
                            Case 2
                                ExtendedCmdText = "Waiting for ignition"
                            Case 3
                                ExtendedCmdText = "Reserved"
                            Case 4
                                ExtendedCmdText = "Reserved"
                            Case 5
                                ExtendedCmdText = "Reserved"
                            Case 6
                                ExtendedCmdText = "Identification active"
                            Case 7
                                ExtendedCmdText = "Reserved"
                            Case Else
                                ExtendedCmdText = "Status"
                        End Select
                    Case &HFF
                        ExtendedCmdText = "Extended Version Number"
                    Case Else
                        ExtendedCmdText = "Reserved"
                End Select

            ' The halogen table and the LED table below hold the same entries. FailureStatusText
            ' reads their &HF1 sub-table, so a bit name changed in only one of them shows only for
            ' that device type.
            Case DALI_DEVICETYPE_HALOGEN

                Select Case bytCmd
                    Case &HE0
                        ExtendedCmdText = "Reference System Power"
                    Case &HE1
                        ExtendedCmdText = "Enable Current Protector"
                    Case &HE2
                        ExtendedCmdText = "Disable Current Protector"
                    Case &HF0
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Short circuit protection can be queried"
                            Case 1
                                ExtendedCmdText = "Open circuit protection can be queried"
                            Case 2
                                ExtendedCmdText = "Detection of load decrease can be queried"
                            Case 3
                                ExtendedCmdText = "Detection of load increase can be queried"
                            Case 4
                                ExtendedCmdText = "Current protector implented"
                            Case 5
                                ExtendedCmdText = "Thermal shutdown can be queried"
                            Case 6
                                ExtendedCmdText = "light level reduction due to thermal overload can be queried"
                            Case 7
                                ExtendedCmdText = "Physical selection supported"
                            Case Else
                                ExtendedCmdText = "Features"
                        End Select
                    Case &HF1
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Short circuit"
                            Case 1
                                ExtendedCmdText = "Open circuit"
                            Case 2
                                ExtendedCmdText = "Load decrease"
                            Case 3
                                ExtendedCmdText = "Load increase"
                            Case 4
                                ExtendedCmdText = "Current protector active"
                            Case 5
                                ExtendedCmdText = "Thermal shutdown"
                            Case 6
                                ExtendedCmdText = "Thermal overload with light level reduction"
                            Case 7
                                ExtendedCmdText = "Reference measurement failed"
                            Case Else
                                ExtendedCmdText = "Failure Status"
                        End Select
                    Case &HF2
                        ExtendedCmdText = "Short circuit"
                    Case &HF3
                        ExtendedCmdText = "Open circuit"
                    Case &HF4
                        ExtendedCmdText = "Load decrease"
                    Case &HF5
                        ExtendedCmdText = "Load increase"
                    Case &HF6
                        ExtendedCmdText = "Current protector active"
                    Case &HF7
                        ExtendedCmdText = "Thermal shutdown"
                    Case &HF8
                        ExtendedCmdText = "Thermal overload"
                    Case &HF9
                        ExtendedCmdText = "Reference running"

                    Case &HFA
                        ExtendedCmdText = "Reference measurement failed"
                    Case &HFB
                        ExtendedCmdText = "Current protector enabled"

                    Case &HFF
                        ExtendedCmdText = "Extended Version Number"
                    Case Else
                        ExtendedCmdText = "Reserved"
                End Select

            ' Same entries as the halogen table, command for command.
            Case DALI_DEVICETYPE_LED

                Select Case bytCmd
                    Case &HE0
                        ExtendedCmdText = "Reference System Power"
                    Case &HE1
                        ExtendedCmdText = "Enable Current Protector"
                    Case &HE2
                        ExtendedCmdText = "Disable Current Protector"
                    Case &HF0
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Short circuit protection can be queried"
                            Case 1
                                ExtendedCmdText = "Open circuit protection can be queried"
                            Case 2
                                ExtendedCmdText = "Detection of load decrease can be queried"
                            Case 3
                                ExtendedCmdText = "Detection of load increase can be queried"
                            Case 4
                                ExtendedCmdText = "Current protector implented"
                            Case 5
                                ExtendedCmdText = "Thermal shutdown can be queried"
                            Case 6
                                ExtendedCmdText = "light level reduction due to thermal overload can be queried"
                            Case 7
                                ExtendedCmdText = "Physical selection supported"
                            Case Else
                                ExtendedCmdText = "Features"
                        End Select
                    Case &HF1
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Short circuit"
                            Case 1
                                ExtendedCmdText = "Open circuit"
                            Case 2
                                ExtendedCmdText = "Load decrease"
                            Case 3
                                ExtendedCmdText = "Load increase"
                            Case 4
                                ExtendedCmdText = "Current protector active"
                            Case 5
                                ExtendedCmdText = "Thermal shutdown"
                            Case 6
                                ExtendedCmdText = "Thermal overload with light level reduction"
                            Case 7
                                ExtendedCmdText = "Reference measurement failed"
                            Case Else
                                ExtendedCmdText = "Failure Status"
                        End Select
                    Case &HF2
                        ExtendedCmdText = "Short circuit"
                    Case &HF3
                        ExtendedCmdText = "Open circuit"
                    Case &HF4
                        ExtendedCmdText = "Load decrease"
                    Case &HF5
                        ExtendedCmdText = "Load increase"
                    Case &HF6
                        ExtendedCmdText = "Current protector active"
                    Case &HF7
                        ExtendedCmdText = "Thermal shutdown"
                    Case &HF8
                        ExtendedCmdText = "Thermal overload"
                    Case &HF9
                        ExtendedCmdText = "Reference running"

                    Case &HFA
                        ExtendedCmdText = "Reference measurement failed"
                    Case &HFB
                        ExtendedCmdText = "Current protector enabled"

                    Case &HFF
                        ExtendedCmdText = "Extended Version Number"
                    Case Else
                        ExtendedCmdText = "Reserved"
                End Select

            ' In the switching table, bytParam 2 and 3 of &HF1 share one name. Commands in the
            ' final empty Case keep "Reserved", and so does &HFF, which this table does not list.
            Case DALI_DEVICETYPE_SWITCHING

                Select Case bytCmd
                    Case &HE0
                        ExtendedCmdText = "Reference system power"
                    Case &HF0
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Load error can be queried"
                            Case 1
                                ExtendedCmdText = "Unused"
                            Case 2
                                ExtendedCmdText = "Unused"
                            Case 3
                                ExtendedCmdText = "Adjustable thresholds"
                            Case 4
                                ExtendedCmdText = "Adjustable hold times"
                            Case 5
                                ExtendedCmdText = "Unused"
                            Case 6
                                ExtendedCmdText = "Referencce system power supported"
                            Case 7
                                ExtendedCmdText = "Physical selection supported"
                            Case Else
                                ExtendedCmdText = "Features"
                        End Select
                    Case &HF1
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Load error detected"
                            Case 1
                                ExtendedCmdText = "Error detection in hold-off"
                            Case 3, 2
                                ExtendedCmdText = "Adjustable hold times"
                            Case 4
                                ExtendedCmdText = "Unused"
                            Case 5
                                ExtendedCmdText = "Unused"
                            Case 6
                                ExtendedCmdText = "Unused"
                            Case 7
                                ExtendedCmdText = "Reference measurement failed"
                            Case Else
                                ExtendedCmdText = "Switch status"
                        End Select
                    Case &HF2
                        ExtendedCmdText = "Up switch-on threshold"
                    Case &HF3
                        ExtendedCmdText = "Up switch-off threshold"
                    Case &HF4
                        ExtendedCmdText = "Down switch-on threshold"
                    Case &HF5
                        ExtendedCmdText = "Down switch-off threshold"
                    Case &HF6
                        ExtendedCmdText = "Error hold-off time"
                    Case &HF9
                        ExtendedCmdText = "Reference running"
                    Case &HFA
                        ExtendedCmdText = "Reference measurement failed"
                    Case &HF7
                        Select Case bytParam
                            Case 0
                                ExtendedCmdText = "Output is an electric switch"
                            Case 1
                                ExtendedCmdText = "Output is a relay (N/O)"
                            Case 2
                                ExtendedCmdText = "Output is a relay (N/C)"
                            Case 3
                                ExtendedCmdText = "Output has a transient suppressor"
                            Case 4
                                ExtendedCmdText = "Inrush current limitation is integrated"
                            Case 5
                                ExtendedCmdText = "Unused"
                            Case 6
                                ExtendedCmdText = "Unused"
                            Case 7
                                ExtendedCmdText = "Unused"
                            Case Else
                                ExtendedCmdText = "Gear type"
                        End Select

                    Case &HFE
                        ExtendedCmdText = "Settings"
                    Case &HE1, &HE2, &HE3, &HE4, &HE5, &HE6, &HE7, &HE8, &HE9, &HEA, &HEB, &HEC, &HED, &HEE, &HEF, &HF8, &HFB, &HFC, &HFD
                        'Nothing

                End Select

            ' Types without a table, such as 4, 5 and 8 to 10, get "Command" followed by the
            ' decimal command code, so &HFC reads "Command 252".
            Case Else
                ExtendedCmdText = "Command " & bytCmd.ToString
        End Select
    End Function

    ''' <summary>
    ''' Formats a query answer. Only emergency gear answers are scaled, and for most of them
    ''' &amp;HFF marks a missing or open-ended value. All other device types, and emergency commands
    ''' not listed, return the number unchanged.
    ''' </summary>
    Public Function ExtendedCmdValueText(ByVal DeviceType As Byte, ByVal bytCmd As Byte, ByVal Value As Byte) As String
        Select Case DeviceType
            Case DALI_DEVICETYPE_EMERGENCY
                Select Case bytCmd
                    Case &HF1
                        If Value = &HFF Then
                            ExtendedCmdValueText = "Not supported"
                        Else
                            ' quantify
                            Select Case Value \ 36
                                ' Value \ 36 splits 0 to 254 into bands of 36: 0 to 35 is "Empty"
                                ' and 36 to 71 is "Very low", and so on. Values from 216 up give
                                ' quotients 6 or 7 and fall into Case Else as "Full".
                                Case 0
                                    ExtendedCmdValueText = "Empty"
                                Case 1
                                    ExtendedCmdValueText = "Very low"
                                Case 2
                                    ExtendedCmdValueText = "Low"
                                Case 3
                                    ExtendedCmdValueText = "Medium"
                                Case 4
                                    ExtendedCmdValueText = "High"
                                Case 5
                                    ExtendedCmdValueText = "Very high"
                                Case Else
                                    ExtendedCmdValueText = "Full"
                            End Select
                            ' The custom format " (0)" writes the ratio to 254 as a whole number
                            ' after a space and in brackets, so 254 gives "Full (1)".
                            ExtendedCmdValueText &= (Value / 254).ToString(" (0)")
                        End If

                    Case &HF2
                        ExtendedCmdValueText = Value.ToString
                    Case &HF3
                        If Value = &HFF Then
                            ExtendedCmdValueText = ">510 min"
                        Else
                            ' Value * 2 is evaluated as an Integer, not a Byte, so 254 gives "508
                            ' min" without overflow, and &HFF reads as longer than 510 minutes.
                            ExtendedCmdValueText = (Value * 2).ToString & " min"
                        End If

                    Case &HF4
                        If Value = &HFF Then
                            ExtendedCmdValueText = ">254 hours"
                        Else
                            ExtendedCmdValueText = Value.ToString & " hours"
                        End If

                    Case &HF5
                        If Value = &HFF Then
                            ExtendedCmdValueText = ">1016 hours"
                        Else
                            ' Counts in units of four hours, so 254 reads "1016 hours" and &HFF
                            ' reads ">1016 hours".
                            ExtendedCmdValueText = (Value * 4).ToString & " hours"
                        End If

                    ' Levels &HF6 to &HF8 are shown as the raw level byte, not as a percentage,
                    ' with &HFF read as unknown.
                    Case &HF6
                        If Value = &HFF Then
                            ExtendedCmdValueText = "Unknown"
                        Else
                            ExtendedCmdValueText = Value.ToString
                        End If

                    Case &HF7
                        If Value = &HFF Then
                            ExtendedCmdValueText = "Unknown"
                        Else
                            ExtendedCmdValueText = Value.ToString
                        End If

                    Case &HF8
                        If Value = &HFF Then
                            ExtendedCmdValueText = "Unknown"
                        Else
                            ExtendedCmdValueText = Value.ToString
                        End If

                    Case &HF9
                        If Value = &HFF Then
                            ExtendedCmdValueText = "Unknown"
                        Else
                            ' Rated duration uses the same two-minute unit as &HF3, so 90 gives
                            ' "180 min".
                            ExtendedCmdValueText = (Value * 2).ToString & " min"
                        End If

                    Case &HFF
                        ExtendedCmdValueText = Value.ToString
                    Case Else
                        ExtendedCmdValueText = Value.ToString
                End Select
            Case Else
                ExtendedCmdValueText = Value.ToString
        End Select

    End Function

    ' Return the respective text for the bytStatus value. Operating on emergency gear, the value is a bitmap
    Public Function EmergencyStatusText(ByVal bytStatus As Byte) As String
        ' Status 0 gets its own text. Otherwise set bits are listed as in StatusText, with the
        ' leading ", " cut by Mid$. A non-zero byte always has a set bit, so the list is never
        ' empty. Example: &H06 gives "Function Test complete, Duration Test complete".
        EmergencyStatusText = String.Empty

        If bytStatus = 0 Then
            EmergencyStatusText = "Battery Charging"
        Else

            If GetBit(bytStatus, 0) Then
                EmergencyStatusText = ", Inhibit Mode"
            End If

            If GetBit(bytStatus, 1) Then
                EmergencyStatusText &= ", Function Test complete"
            End If

            If GetBit(bytStatus, 2) Then
                EmergencyStatusText &= ", Duration Test complete"
            End If

            If GetBit(bytStatus, 3) Then
                EmergencyStatusText &= ", Battery charging ready"
            End If

            If GetBit(bytStatus, 4) Then
                EmergencyStatusText &= ", Function Test pending"
            End If

            If GetBit(bytStatus, 5) Then
                EmergencyStatusText &= ", Duration Test pending"
            End If

            If GetBit(bytStatus, 6) Then
                EmergencyStatusText &= ", Identification active"
            End If

            If GetBit(bytStatus, 7) Then
                EmergencyStatusText &= ", Selected (pointed)"
            End If

            EmergencyStatusText = Mid$(EmergencyStatusText, 3)

        End If
    End Function

    ''' <summary>
    ''' Formats a timing answer whose meaning depends on bytDTR, which uses the same bytParam
    ''' numbering as the emergency &amp;HF2 sub-table in ExtendedCmdText.
    ''' </summary>
    Public Function EmgTimingValueText(ByVal bytDTR As Byte, ByVal bytHigh As Byte, ByVal bytLow As Byte) As String
        Dim nVal As Integer
        Select Case bytDTR
            Case 0, 1
                ' Items 0 to 3 are a 16-bit count of quarter hours, high byte first. Multiplying
                ' by 100 before the integer division keeps two decimals: high 0 and low 7 give 700
                ' \ 4 = 175, shown as "1.75 hours". bytHigh * 256 is evaluated as an Integer, so
                ' the full 0 to 65535 range fits.
                nVal = ((bytHigh * 256) + bytLow) * 100 \ 4
                EmgTimingValueText = (nVal / 100).ToString("0.00") & " hours"
            Case 2, 3
                nVal = ((bytHigh * 256) + bytLow) * 100 \ 4
                EmgTimingValueText = (nVal / 100).ToString("0.00") & " hours"
            ' Items 4 to 7 use only the low byte: days, weeks, days again, and half minutes for
            ' item 7, where low 9 gives "4.5 min".
            Case 4
                EmgTimingValueText = bytLow.ToString & " days"
            Case 5
                EmgTimingValueText = bytLow.ToString & " weeks"
            Case 6
                EmgTimingValueText = bytLow.ToString & " days"
            Case 7
                EmgTimingValueText = (bytLow / 2).ToString("0.0") & " min"
            Case Else
                ' Any other bytDTR shows the low byte as a plain number and ignores the high byte.
                EmgTimingValueText = bytLow.ToString
        End Select
    End Function

    ' Return the respective failure test for the bytStatus value
    Public Function FailureStatusText(ByVal bytDeviceType As Byte, ByVal bytStatus As Byte) As String
        Dim I As Byte
        Dim bytFailCmd As Byte = &HF1

        FailureStatusText = String.Empty

        ' Emergency and discharge gear keep their failure names in the &HFC table, other types in &HF1.
        If bytDeviceType = DALI_DEVICETYPE_EMERGENCY Or bytDeviceType = DALI_DEVICETYPE_DISCHARGE Then bytFailCmd = &HFC

        ' 0 means no failures and 255 is shown as "-". Any other value lists each set bit's name,
        ' taken from the failure table of the device type.
        If bytStatus = 0 Then
            FailureStatusText = "No failures"
        ElseIf bytStatus = &HFF Then
            FailureStatusText = "-"
        Else
            ' Bits are visited from 0 to 7, so names appear in bit order. Example: discharge type
            ' with &H12 (bits 1 and 4) gives "Mains voltage too high, Ignition time out", and
            ' emergency type with &H0C gives "Battery failure, Emergency Lamp failure".
            For I = 0 To 7
                If GetBit(bytStatus, I) Then
                    FailureStatusText &= ", " & ExtendedCmdText(bytDeviceType, bytFailCmd, I)
                End If
            Next

            ' Dropping the first two characters removes the separator before the first name. The
            ' loop only runs for values 1 to 254, so at least one name has been added.
            FailureStatusText = Mid$(FailureStatusText, 3)
        End If
    End Function

    ''' <summary>
    ''' Maps a GTIN string to a maker name by exact match against three hyphen-separated byte
    ''' strings. An empty string gives "Unknown" and any other unmatched string gives "Other".
    ''' Length is read first, so GTIN must not be Nothing.
    ''' </summary>
    Public Function Manufacturer(ByVal GTIN As String) As String
        If GTIN.Length = 0 Then
            Manufacturer = "Unknown"
            Exit Function
        End If

        ' Matching is on the whole text, so the same bytes written with another separator, or
        ' without hyphens, fall through to "Other".
        Select Case GTIN
            Case Is = "03-A6-AA-C4-77-A3"
                Manufacturer = "Vossloh Schwabe"
            Case Is = "90-06-21-03-24-42"
                Manufacturer = "Tridonic"
            Case Is = "03-AE-13-A8-A1-CA"
                Manufacturer = "B|A|G Electronics"
            Case Else
                Manufacturer = "Other"
        End Select
    End Function

End Module
