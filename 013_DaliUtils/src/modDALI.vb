' Turns raw DALI lighting bytes into display text, and converts percentages back to arc levels.
' Arc levels map to and from percentages on a logarithmic curve. Fade rate and fade time codes map
' to table values, status bytes become comma-separated flag lists, and emergency-device extended
' commands and their replies become labels with units. The four status decoders build their lists
' from GetBit, ValP feeds ArcLevel, and ArcLevelPercent feeds LevelText. The class holds only
' constants and keeps no state, so its methods can be called in any order.
Imports System.Math

Public Class modDALI
   ''' <summary>
   ''' Device type codes used by DeviceTypeText, ExtendedCmdText and ExtendedCmdValueText; only the
   ''' emergency type gets extended-command decoding here, and 255 has no case in DeviceTypeText, so
   ''' it reads "Unknown Device Type 255".
   ''' </summary>
   Public Const DALI_DEVICETYPE_BALLAST As Byte = 0
   Public Const DALI_DEVICETYPE_EMERGENCY As Byte = 1
   Public Const DALI_DEVICETYPE_HID As Byte = 2
   Public Const DALI_DEVICETYPE_HALOGEN As Byte = 3
   Public Const DALI_DEVICETYPE_INCANDESCENT As Byte = 4
   Public Const DALI_DEVICETYPE_CONVERTER As Byte = 5
   Public Const DALI_DEVICETYPE_UNKNOWN As Byte = 255

   Public Const DALI_DIRECT As Boolean = True
   Public Const DALI_INDIRECT As Boolean = False

   ''' <summary>
   ''' Values run 0 to 13 and then jump to 15 for atcNone; 14 is unassigned, so code that loops or
   ''' indexes by these values must not assume they are contiguous.
   ''' </summary>
   Public Enum ActionTypeConstants As Integer
      atcDaliCommand = 0
      atcArcLevel = 1
      atcMoveStep = 2
      atcEmergency = 3
      atcActionList = 4
      atcProfile = 5
      atcInputControl = 6
      atcGuardSequence = 7
      atcGroupSettings = 8
      atcSpare10 = 9
      atcSpare11 = 10
      atcSpare12 = 11
      atcSpare13 = 12
      atcSpare14 = 13
      atcNone = 15
   End Enum

   ''' <summary>
   ''' Builds the mask as 2 raised to BitNum, so BitNum must be 0 to 7: at 8 the mask is 256, which
   ''' does not fit in a Byte and CByte raises an overflow.
   ''' </summary>
   Public Function GetBit(ByVal Value As Byte, ByVal BitNum As Byte) As Boolean
      Dim Mask As Byte = CByte(2 ^ BitNum)
      GetBit = (Value And Mask) = Mask
   End Function

   ''' <summary>
   ''' Same mask rule as GetBit; ORing leaves every other bit of Value unchanged, so setting a bit
   ''' that is already set returns Value as it was.
   ''' </summary>
   Public Function SetBit(ByVal Value As Byte, ByVal BitNum As Byte) As Byte
      Dim Mask As Byte = CByte(2 ^ BitNum)
      SetBit = Value Or Mask
   End Function

   ''' <summary>
   ''' Accepts a plain number or a number with a trailing percent sign, e.g. "50" and "50%" both
   ''' give 50; any other text, including an empty string, gives 0.
   ''' </summary>
   Public Function ValP(ByVal sPercent As String) As Double
      If IsNumeric(sPercent) Then
         ValP = Val(sPercent)
      ElseIf Right(sPercent, 1) = "%" Then
         ValP = Val(Left(sPercent, Len(sPercent) - 1))
      Else
         ValP = 0
      End If
   End Function

   ''' <summary>
   ''' 255 is shown as "-" and 254 as exactly "100%"; every other level goes through the logarithmic
   ''' curve below.
   ''' </summary>
   Public Function ArcLevelPercent(ByVal ArcLevel As Byte) As String
      If ArcLevel = 255 Then
         Return "-"
      ElseIf ArcLevel = 254 Then
         Return "100%"
      End If

      ' 84.333 is 253/3, so the curve spans three decades from level 1 to 254: level 1 gives 10^-1
      ' = 0.1, shown as "00.100%"; level 170 gives 10^(169/84.333 - 1), about 10.09%; level 254
      ' would give 10^2 = 100.
      Dim dPct As Double = 10 ^ ((ArcLevel - 1) / 84.33333333333333 - 1)
      ArcLevelPercent = CStr(dPct.ToString("00.000")) + "%"
   End Function

   ''' <summary>
   ''' Inverse of ArcLevelPercent, with the text parsed through ValP. Worked example: 10% gives log
   ''' 1, (1 + 1) * 253 / 3 + 1 = 169.67, which CByte rounds to 170. 100% gives 254, and 0.1% gives
   ''' 1. The result must land between 0 and 255 for CByte to succeed.
   ''' </summary>
   Public Function ArcLevel(ByVal ArcLevelPercent As String) As Byte
      Dim dblPercent As Double = ValP(ArcLevelPercent)
      ArcLevel = CByte((((Log10(dblPercent) + 1) * 253 / 3) + 1))
   End Function

   Public Function DeviceTypeText(ByVal bytDeviceType As Byte) As String
      Select Case bytDeviceType
         Case DALI_DEVICETYPE_BALLAST
            DeviceTypeText = "DALI Ballast"
         Case DALI_DEVICETYPE_EMERGENCY
            DeviceTypeText = "DALI Emergency"
         Case DALI_DEVICETYPE_HID
            DeviceTypeText = "DALI HID"
         Case DALI_DEVICETYPE_HALOGEN
            DeviceTypeText = "DALI Halogen"
         Case DALI_DEVICETYPE_INCANDESCENT
            DeviceTypeText = "DALI Incandescent"
         Case DALI_DEVICETYPE_CONVERTER
            DeviceTypeText = "DALI Converter"
         Case Else
            DeviceTypeText = "Unknown Device Type " & CStr(bytDeviceType)
      End Select
   End Function

   ''' <summary>
   ''' Looks the code up in a fixed table, where each step divides the rate by about 1.414 (357.796
   ''' / 253). Codes 0 and above 15 read "None". With both flags, code 3 becomes "03: 178.898
   ''' steps/sec": the value prefix is added before the units suffix.
   ''' </summary>
   Public Function FadeRateText(ByVal bytFadeRate As Byte, Optional ByVal ShowValue As Boolean = False, Optional ByVal ShowUnits As Boolean = False) As String
      Dim ReturnValue As String
      Dim Units As String = " steps/sec"

      Select Case bytFadeRate
         Case 1 : ReturnValue = "357.796"
         Case 2 : ReturnValue = "253.000"
         Case 3 : ReturnValue = "178.898"
         Case 4 : ReturnValue = "126.500"
         Case 5 : ReturnValue = "89.449"
         Case 6 : ReturnValue = "63.250"
         Case 7 : ReturnValue = "44.725"
         Case 8 : ReturnValue = "31.625"
         Case 9 : ReturnValue = "22.362"
         Case 10 : ReturnValue = "15.813"
         Case 11 : ReturnValue = "11.181"
         Case 12 : ReturnValue = "7.906"
         Case 13 : ReturnValue = "5.591"
         Case 14 : ReturnValue = "3.953"
         Case 15 : ReturnValue = "2.795"
         Case Else : ReturnValue = "None"
      End Select

      If ShowValue Then ReturnValue = bytFadeRate.ToString("00") & ": " & ReturnValue
      If ShowUnits Then ReturnValue = ReturnValue & Units
      FadeRateText = ReturnValue
   End Function

   ''' <summary>
   ''' Table times follow 0.5 * sqrt(2^n) seconds: n = 4 gives 0.5 * 4 = 2.000, and n = 15 gives
   ''' 90.510. Code 0 reads "&lt;0.707" and codes above 15 read "Invalid". The flags combine as in
   ''' FadeRateText, e.g. "04: 2.000 sec".
   ''' </summary>
   Public Function FadeTimeText(ByVal bytFadeTime As Byte, Optional ByVal ShowValue As Boolean = False, Optional ByVal ShowUnits As Boolean = False) As String
      Dim ReturnValue As String
      Dim Units As String = " sec"

      Select Case bytFadeTime
         Case 0 : ReturnValue = "<0.707"
         Case 1 : ReturnValue = "0.707"
         Case 2 : ReturnValue = "1.000"
         Case 3 : ReturnValue = "1.414"
         Case 4 : ReturnValue = "2.000"
         Case 5 : ReturnValue = "2.828"
         Case 6 : ReturnValue = "4.000"
         Case 7 : ReturnValue = "5.657"
         Case 8 : ReturnValue = "8.000"
         Case 9 : ReturnValue = "11.314"
         Case 10 : ReturnValue = "16.000"
         Case 11 : ReturnValue = "22.627"
         Case 12 : ReturnValue = "32.000"
         Case 13 : ReturnValue = "45.255"
         Case 14 : ReturnValue = "64.000"
         Case 15 : ReturnValue = "90.510"
         Case Else : ReturnValue = "Invalid"
      End Select

      If ShowValue Then ReturnValue = bytFadeTime.ToString("00") & ": " & ReturnValue
      If ShowUnits Then ReturnValue = ReturnValue & Units
      FadeTimeText = ReturnValue
   End Function

   ''' <summary>
   ''' In the direct case, bytCommand is read as an arc level and passed to ArcLevelPercent.
   ''' Otherwise it is read as a command code. Codes 16 to 31 name scenes counted from 1, so 20
   ''' gives "Scene5".
   ''' </summary>
   Public Function LevelText(ByVal bytDirect As Byte, ByVal bytCommand As Byte) As String
      Select Case bytDirect
         Case DALI_DIRECT
            LevelText = ArcLevelPercent(bytCommand)
         Case Else
            Select Case bytCommand
               Case 0 : LevelText = "OFF"
               Case 5 : LevelText = "Maximum"
               Case 6 : LevelText = "Minimum"
               Case 16 To 31 : LevelText = "Scene" & Format((bytCommand - 16) + 1, "0")
               Case Else : LevelText = "Unknown"
            End Select
      End Select
   End Function

   ''' <summary>
   ''' 0 and 4 (only the ON bit) have short forms. Any other byte lists its set bits in order, then
   ''' Mid drops the leading ", ". Bit 2 always adds either ON or OFF, so the list is never empty.
   ''' Worked example: 6 (bits 1 and 2) gives "LAMP FAILURE, ON", since the result is uppercased on
   ''' every path.
   ''' </summary>
   Public Function StatusText(ByVal bytStatus As Byte) As String
      StatusText = String.Empty
      Select Case bytStatus
         Case 0 : StatusText = "OFF"
         Case 4 : StatusText = "ON"
         Case Else
            ' Plain assignment rather than append is enough here because the text is still empty
            ' at this point.
            If GetBit(bytStatus, 0) Then StatusText = ", Ballast Error"
            If GetBit(bytStatus, 1) Then StatusText &= ", Lamp Failure"
            If GetBit(bytStatus, 2) Then StatusText &= ", ON" Else StatusText &= ", OFF"
            If GetBit(bytStatus, 3) Then StatusText &= ", Limit Error"
            If GetBit(bytStatus, 4) Then StatusText &= ", Fade Running"
            If GetBit(bytStatus, 5) Then StatusText &= ", Reset State"
            If GetBit(bytStatus, 6) Then StatusText &= ", Missing Short Address"
            If GetBit(bytStatus, 7) Then StatusText &= ", Power Failure"
            StatusText = Mid(StatusText, 3)
      End Select
      StatusText = UCase(StatusText)
   End Function

   ''' <summary>
   ''' Decoding applies only to emergency devices; any other device type falls through to "Command
   ''' n". For commands 242 and 250 to 253, bytParam picks a sub-label, and its default of 255
   ''' yields the generic name. An emergency command with no case reads "Unknown".
   ''' </summary>
   Public Function ExtendedCmdText(ByVal DeviceType As Byte, ByVal bytCmd As Byte, Optional ByVal bytParam As Byte = 255) As String
      Select Case DeviceType
         Case DALI_DEVICETYPE_EMERGENCY
            Select Case bytCmd  ' By this order, leave the 'Value' to the valuetext...
               Case 224 : Return "Rest"
               Case 225 : Return "Inhibit"
               Case 226 : Return "Re-light/Reset Inhibit"
               Case 227 : Return "Start Function Test"
               Case 228 : Return "Start Duration Test"
               Case 229 : Return "Stop Test"
               Case 230 : Return "Reset Function Test Done Flag"
               Case 231 : Return "Reset Duration Test Done Flag"
               Case 232 : Return "Reset Lamp Time"
               Case 240 : Return "Identify"
               Case 241 : Return "Battery Charge"
               Case 242 ' Test Timing
                  ' For 242 the parameter selects which timing value is meant, using the same 0 to
                  ' 7 numbering that EmgTimingValueText decodes.
                  Select Case bytParam
                     Case 0 : Return "Next Function Test"
                     Case 1 : Return "Next Function Test"
                     Case 2 : Return "Next Duration Test"
                     Case 3 : Return "Next Duration Test"
                     Case 4 : Return "Function Test Interval"
                     Case 5 : Return "Duration Test Interval"
                     Case 6 : Return "Test Execution Timeout"
                     Case 7 : Return "Prolong Time"
                     Case Else : Return "Test Timing"
                  End Select
               Case 243 : Return "Duration Test Result"
               Case 244 : Return "Lamp Emergency Time"
               Case 245 : Return "Lamp Total Operation Time"
               Case 246 : Return "Emergency Level"
               Case 247 : Return "Emergency Minimum Level"
               Case 248 : Return "Emergency Maximum Level"
               Case 249 : Return "Rated Duration"
               Case 250
                  Select Case bytParam
                     Case 0 : Return "Rest mode"
                     Case 1 : Return "Emergency Standby mode"
                     Case 2 : Return "Emergency Operation mode"
                     Case 3 : Return "Ext. emergency after mains power return"
                     Case 4 : Return "Function Test in progress"
                     Case 5 : Return "Duration Test in progress"
                     Case 6 : Return "Hard-wired Inhibit active"
                     Case 7 : Return "Hard-wired Switched Mains Power on"
                     Case Else : Return "Emergency Mode"
                  End Select
               Case 251
                  Select Case bytParam
                     Case 0 : Return "Integrated emergency converter"
                     Case 1 : Return "Maintained converter"
                     Case 2 : Return "Switched Maintained"
                     Case 3 : Return "Auto-test capability"
                     Case 4 : Return "Adjustable emergency level"
                     Case 5 : Return "Hardwired inhibit supported"
                     Case 6 : Return "Physical selection supported"
                     Case 7 : Return "reserved"
                     Case Else : Return "Features"
                  End Select
               Case 252 ' Failure Status 16-bit scalar information highest byte
                  Select Case bytParam
                     Case 0 : Return "Circuit failure"
                     Case 1 : Return "Battery duration failure"
                     Case 2 : Return "Battery failure"
                     Case 3 : Return "Emergency Lamp failure"
                     Case 4 : Return "Function Test max delay exceeded"
                     Case 5 : Return "Duration Test max delay exceeded"
                     Case 6 : Return "Function Test failed"
                     Case 7 : Return "Duration Test failed"
                     Case Else : Return "Failure Status"
                  End Select
               Case 253 ' Emergency status 16-bit scalar information highest byte
                  Select Case bytParam
                     Case 0 : Return "Inhibit mode"
                     Case 1 : Return "Function Test done"
                     Case 2 : Return "Duration Test done"
                     Case 3 : Return "Battery Charging ready"
                     Case 4 : Return "Function Test request pending"
                     Case 5 : Return "Duration Test request pending"
                     Case 6 : Return "Identification active"
                     Case 7 : Return "Selected (pointed)"
                     Case Else : Return "Emergency Status"
                  End Select
               Case Else : Return "Unknown"
            End Select
      End Select
      Return "Command " & CStr(bytCmd)
   End Function

   ''' <summary>
   ''' Formats a reply byte for an emergency-device query command. Across these commands 255 means
   ''' unknown or out of range, and each case keeps its own scaling. Other device types give
   ''' "Command n", and emergency commands with no case give "Unknown".
   ''' </summary>
   Public Function ExtendedCmdValueText(ByVal DeviceType As Byte, ByVal bytCmd As Byte, ByVal Value As Byte) As String
      Dim tmp As Integer
      Select Case DeviceType
         Case DALI_DEVICETYPE_EMERGENCY
            Select Case bytCmd
               Case 241 ' Battery Charge
                  If Value = 255 Then Return "Unknown"
                  ' Groups the charge into bands of 7: 0 to 6 is Empty, 7 to 13 Very low, and 42
                  ' and above Full. The percentage then divides by 254, and the " 0%" format
                  ' multiplies by 100 and keeps the leading space. Worked example: Value 20 gives
                  ' band 2, and 20/254 shows as " 8%", so the result is "Low 8%".
                  tmp = Value \ 7
                  Select Case tmp
                     Case Is < 1
                        ExtendedCmdValueText = "Empty"
                     Case Is < 2
                        ExtendedCmdValueText = "Very low"
                     Case Is < 3
                        ExtendedCmdValueText = "Low"
                     Case Is < 4
                        ExtendedCmdValueText = "Medium"
                     Case Is < 5
                        ExtendedCmdValueText = "High"
                     Case Is < 6
                        ExtendedCmdValueText = "Very high"
                     Case Else
                        ExtendedCmdValueText = "Full"
                  End Select
                  ExtendedCmdValueText = ExtendedCmdValueText & CStr((Value / 254).ToString(" 0%"))
                  Return ExtendedCmdValueText
               Case 242
                  Return Value.ToString
               Case 243
                  ' The reply counts 2-minute units, e.g. 30 gives "60 min". 255 marks anything
                  ' above 254 * 2 = 508, shown as ">510 min".
                  If Value = 255 Then Return ">510 min" Else Return CStr(Value * 2) & " min"
               Case 244
                  If Value = 255 Then Return ">254 hours""" Else Return Value.ToString & " hours"
               Case 245
                  ' The reply counts 4-hour units, so 255 stands for more than 254 * 4 = 1016
                  ' hours.
                  If Value = 255 Then Return ">1016 hours" Else Return CStr(Value * 4) & " hours"
               Case 246
                  If Value = 255 Then Return "Unknown" Else Return Value.ToString
               Case 247
                  If Value = 255 Then Return "Unknown" Else Return Value.ToString
               Case 248
                  If Value = 255 Then Return "Unknown" Else Return Value.ToString
               Case 249
                  ' Rated duration uses the same 2-minute units as command 243.
                  If Value = 255 Then Return "Unknown" Else Return CStr(Value * 2) & " min"
               Case Else
                  Return "Unknown"
            End Select
      End Select
      Return "Command " & CStr(bytCmd)
   End Function

   ''' <summary>
   ''' Zero is reported as "Battery Charging" rather than an empty list. Otherwise each set bit adds
   ''' a label in bit order and the leading ", " is cut off. Unlike StatusText, the case of the text
   ''' is kept.
   ''' </summary>
   Public Function EmergencyStatusText(ByVal bytStatus As Byte) As String
      If bytStatus = 0 Then
         Return "Battery Charging"
      End If
      EmergencyStatusText = String.Empty
      If GetBit(bytStatus, 0) Then EmergencyStatusText = ", Inhibit Mode"
      If GetBit(bytStatus, 1) Then EmergencyStatusText &= ", Function Test complete"
      If GetBit(bytStatus, 2) Then EmergencyStatusText &= ", Duration Test complete"
      If GetBit(bytStatus, 3) Then EmergencyStatusText &= ", Battery charging ready"
      If GetBit(bytStatus, 4) Then EmergencyStatusText &= ", Function Test pending"
      If GetBit(bytStatus, 5) Then EmergencyStatusText &= ", Duration Test pending"
      If GetBit(bytStatus, 6) Then EmergencyStatusText &= ", Identification active"
      If GetBit(bytStatus, 7) Then EmergencyStatusText &= ", Selected (pointed)"
      EmergencyStatusText = Mid(EmergencyStatusText, 3)
   End Function

   ''' <summary>
   ''' bytDTR selects how the value bytes are read. Selectors 0 to 3 combine both bytes into a
   ''' 16-bit count of quarter hours. Selectors 4 to 7 and any other value read bytLow alone and
   ''' ignore bytHigh.
   ''' </summary>
   Public Function EmgTimingValueText(ByVal bytDTR As Byte, ByVal bytHigh As Byte, ByVal bytLow As Byte) As String
      Dim tmp As Integer
      Select Case bytDTR
         Case 0, 1
            ' Scales by 100 before the integer division so two decimals survive. Worked example:
            ' high 1, low 4 gives 260; 26000 \ 4 = 6500, which is shown as "65.00 hours". The
            ' largest input, 65535 * 100, still fits in an Integer.
            tmp = (bytHigh * 256 + bytLow) * 100 \ 4
            EmgTimingValueText = (tmp / 100).ToString("0.00") & " hours"
         Case 2, 3
            tmp = (bytHigh * 256 + bytLow) * 100 \ 4
            EmgTimingValueText = (tmp / 100).ToString("0.00") & " hours"
         Case 4 ' Interval
            EmgTimingValueText = bytLow.ToString & " days"
         Case 5 ' Duration test interval
            EmgTimingValueText = bytLow.ToString & " weeks"
         Case 6 ' Test execution timeout
            EmgTimingValueText = bytLow.ToString & " days"
         Case 7 ' Prolong time
            ' The byte counts half-minutes, so 5 gives "2.5 min".
            EmgTimingValueText = (bytLow / 2).ToString("0.0") & " min"
         Case Else
            EmgTimingValueText = bytLow.ToString
      End Select
   End Function

   ''' <summary>
   ''' Zero gives an empty string. Otherwise the bits map to the same labels that ExtendedCmdText
   ''' lists for command 252, joined with ", " in bit order.
   ''' </summary>
   Public Function EmgFailureStatusText(ByVal bytStatus As Byte) As String
      If bytStatus = 0 Then
         EmgFailureStatusText = ""
      Else
         EmgFailureStatusText = String.Empty
         If GetBit(bytStatus, 0) Then EmgFailureStatusText = ", Circuit failure"
         If GetBit(bytStatus, 1) Then EmgFailureStatusText &= ", Battery duration failure"
         If GetBit(bytStatus, 2) Then EmgFailureStatusText &= ", Battery failure"
         If GetBit(bytStatus, 3) Then EmgFailureStatusText &= ", Emergency Lamp failure"
         If GetBit(bytStatus, 4) Then EmgFailureStatusText &= ", Function Test max delay exceeded"
         If GetBit(bytStatus, 5) Then EmgFailureStatusText &= ", Duration Test max delay exceeded"
         If GetBit(bytStatus, 6) Then EmgFailureStatusText &= ", Function Test failed"
         If GetBit(bytStatus, 7) Then EmgFailureStatusText &= ", Duration Test failed"
         EmgFailureStatusText = Mid(EmgFailureStatusText, 3)
      End If
   End Function

   ''' <summary>
   ''' Only bits 0 to 5 add a label; bits 6 and 7 add nothing. A byte with only those bits set
   ''' therefore ends as an empty string after Mid.
   ''' </summary>
   Public Function EmgModeText(ByVal bytStatus As Byte) As String
      If bytStatus = 0 Then
         EmgModeText = ""
      Else
         EmgModeText = String.Empty
         If GetBit(bytStatus, 0) Then EmgModeText = ", Rest mode"
         If GetBit(bytStatus, 1) Then EmgModeText &= ", Emergency Standby mode"
         If GetBit(bytStatus, 2) Then EmgModeText &= ", Emergency Operation mode"
         If GetBit(bytStatus, 3) Then EmgModeText &= ", Ext. emergency after mains power return"
         If GetBit(bytStatus, 4) Then EmgModeText &= ", Function Test in progress"
         If GetBit(bytStatus, 5) Then EmgModeText &= ", Duration Test in progress"
         EmgModeText = Mid(EmgModeText, 3)
      End If
   End Function


End Class
