''' <summary>
''' Keeps one licence record for each of four hardware key slots, fills them from the Sentinel key
''' and answers licence questions about them. New resets every slot to unlicensed.
''' PELTARODongleAcquire then reads each key's features into its slot. The find functions pick a
''' slot by product and mode, and return PELTAROMaxDongles + 1 when none fits; the getters accept
''' that value and fall back to defaults. PELTARODongleChallenge separately checks that a slot's key
''' gives the expected reply to a query built from an identity number. LastChallengeDongle links
''' Acquire and Challenge: it records which slot's licence the key object last requested, so a
''' challenge can skip the requests.
''' </summary>
Public Class PELTARODongle


    ''' <summary>
    ''' Fixed when the instance is created and used as the "no cut-off date" marker, so a slot
    ''' without a beta end date reports that creation time.
    ''' </summary>
    Dim PELTARONoBetaEndDate As DateTime = DateTime.Now
    Public Enum TCISProtectedProduct
        PELTAROProductNone
        PELTAROProductAll
        PELTAROProductHomeGate
        PELTAROProductSchedulePlus
        PELTAROProductOPC
        PELTAROProductVirtualSwitch
        PELTAROProductDCBuildingMonitor
        PELTAROProductDCEmergencyMonitor
        PELTAROProductDCWizard
    End Enum
    Public Enum TCISOperatingMode
        PELTAROModeNoLicense
        PELTAROModeBeta
        PELTAROModeInstaller
        PELTAROModeNormal
    End Enum
    Public Const PELTAROMaxDongles As Integer = 4
    ''' <summary>
    ''' Integer.MaxValue; stored into the UInteger fields to mean no limit.
    ''' </summary>
    Const PELTAROUnlimitedNetworks As Integer = 2147483647
    Const PELTAROUnlimitedBetaRuns As Integer = 2147483647
    ''' <summary>
    ''' One slot's licence, as filled by PELTARODongleAcquire or reset by SetBadDongle.
    ''' </summary>
    Public Structure TCISLicenseInfoRecord
        Dim Product As TCISProtectedProduct
        Dim OperatingMode As TCISOperatingMode
        Dim BetaRunsLeft As UInteger
        Dim BetaEndDate As Date
        Dim NetworkLimit As UInteger
        Dim ClientLimit As UInteger
        Dim SeatsLimit As UInteger
        Dim KeyVersion As UInteger
    End Structure
    ''' <summary>
    ''' The upper bound is PELTAROMaxDongles, so there are five entries, 0 to 4, but the loops and range
    ''' checks here only use 0 to 3.
    ''' </summary>
    Dim PELTAROLicenseInfo(PELTAROMaxDongles) As TCISLicenseInfoRecord 'Last one is used for find result holding
    ''' <summary>
    ''' New overwrites this starting value before any key call can use it; the key calls pass it
    ''' through CUInt.
    ''' </summary>
    Public LorsalixDeveloperID As Int64 = -1454227234
    ''' <summary>
    ''' A network count read from the key at or above this value is stored as unlimited.
    ''' </summary>
    Public Const UnlimitedNetworksThreshold As Integer = 10794

    'new sentinel for product

    Public Shared oSentinelKey As New SentinelKey
    Public Shared oSentinelKeysLicense As New SentinelKeysLicense

    ''' <summary>
    ''' Resets one slot to unlicensed: product None, mode NoLicense, unlimited beta runs, the
    ''' no-date marker and zero limits. The finders then skip the slot.
    ''' </summary>
    Public Sub SetBadDongle(ByVal dongle As Integer)

        ' Out-of-range slots, including the not-found result PELTAROMaxDongles + 1, are ignored.
        If dongle >= 0 And dongle < PELTAROMaxDongles Then
            PELTAROLicenseInfo(dongle).Product = TCISProtectedProduct.PELTAROProductNone
            PELTAROLicenseInfo(dongle).OperatingMode = TCISOperatingMode.PELTAROModeNoLicense
            PELTAROLicenseInfo(dongle).BetaRunsLeft = PELTAROUnlimitedBetaRuns
            PELTAROLicenseInfo(dongle).BetaEndDate = PELTARONoBetaEndDate
            PELTAROLicenseInfo(dongle).NetworkLimit = 0
            PELTAROLicenseInfo(dongle).ClientLimit = 0
            PELTAROLicenseInfo(dongle).SeatsLimit = 0
            PELTAROLicenseInfo(dongle).KeyVersion = 0
        End If
    End Sub

    ''' <summary>
    ''' Runs from New. Setting LastChallengeDongle to PELTAROMaxDongles + 1 matches no valid slot,
    ''' so the first challenge requests its licences.
    ''' </summary>
    Public Sub InitialiseDongles()
        Dim dongle As Integer
        LastChallengeDongle = PELTAROMaxDongles + 1
        For dongle = 0 To PELTAROMaxDongles - 1
            SetBadDongle(dongle)
        Next dongle

    End Sub
    ''' <summary>
    ''' Looks first for a slot in Normal mode for exactly this product, then for a slot in Installer
    ''' mode for all products. If neither is found, it returns PELTAROMaxDongles + 1 (5).
    ''' </summary>
    Public Function PELTARODongleFindProduct(ByVal CheckProduct As TCISProtectedProduct) As Int32
        Dim DongleFind As Int32
        For DongleFind = 0 To PELTAROMaxDongles - 1
            If PELTAROLicenseInfo(DongleFind).Product = CheckProduct And PELTAROLicenseInfo(DongleFind).OperatingMode = TCISOperatingMode.PELTAROModeNormal Then
                Return DongleFind
            End If
        Next DongleFind

        ' Installer keys for all products stand in for any product, but only when no exact Normal
        ' match exists. For example, if slot 0 holds Installer/All and slot 2 holds Normal/OPC, a
        ' search for OPC returns 2. Bad slots hold None with NoLicense and never match.
        For DongleFind = 0 To PELTAROMaxDongles - 1
            If PELTAROLicenseInfo(DongleFind).Product = TCISProtectedProduct.PELTAROProductAll And PELTAROLicenseInfo(DongleFind).OperatingMode = TCISOperatingMode.PELTAROModeInstaller Then
                Return DongleFind
            End If
        Next DongleFind

        Return PELTAROMaxDongles + 1
    End Function

    ''' <summary>
    ''' Returns the first slot with a Beta key for all products, or PELTAROMaxDongles + 1 (5). A
    ''' Beta key for a single product is never returned here.
    ''' </summary>
    Public Function PELTARODongleFindBeta() As Integer
        Dim DongleFind As Integer
        For DongleFind = 0 To PELTAROMaxDongles - 1
            If PELTAROLicenseInfo(DongleFind).Product = TCISProtectedProduct.PELTAROProductAll And PELTAROLicenseInfo(DongleFind).OperatingMode = TCISOperatingMode.PELTAROModeBeta Then
                Return DongleFind
            End If
        Next DongleFind
        Return PELTAROMaxDongles + 1
    End Function

    ''' <summary>
    ''' Reads the licence of each key slot in turn into PELTAROLicenseInfo. The first slot whose key
    ''' can't be found (four tries) or read is marked bad and ends the search; later slots keep what
    ''' they held. A trial key (fewer than 999 runs) uses up one run each time.
    ''' </summary>
    Public Sub PELTARODongleAcquire()
        Dim Dongle As Integer, Tries As Integer
        Dim OpStatus As UInteger, OpValue As UInteger
        Dim ReadBytes(255) As Byte
        ' The session moves onto the keys read here, so the next challenge requests its slot again.
        LastChallengeDongle = PELTAROMaxDongles + 1
        For Dongle = 0 To PELTAROMaxDongles - 1
            ' The first slot is requested with 2080 and every later one with 3104, as in
            ' PELTARODongleChallenge.
            Tries = 0
            ' Up to four requests, stopping at the first success.
            Do
                OpStatus = oSentinelKey.SFNTGetLicense(CUInt(LorsalixDeveloperID), oSentinelKeysLicense.SOFTWARE_KEY, SentinelKeysLicense.LICENSEID, If(Dongle = 0, 2080UI, 3104UI))
                Tries += 1
            Loop While OpStatus <> SentinelKeysFunc.SP_SUCCESS And Tries < 4
            If OpStatus <> SentinelKeysFunc.SP_SUCCESS Then
                Trace.WriteLine("No Lorsalix dongle found")
                SetBadDongle(Dongle)
                Exit Sub
            End If

            ' A failed read has already reset this slot, so leaving here keeps it bad and leaves
            ' the later slots untouched.
            If Not ReadDongleInteger(Dongle, SentinelKeysLicense.SP_BETA_NUM_RUNS_COUNTER, OpValue) Then Exit Sub
            ' The stored count is the one read before this run. For example, 5 is stored as 5 and
            ' the key is left at 4. A count of 999 or more counts as unlimited and is not
            ' decremented.
            If OpValue < 999 Then
                PELTAROLicenseInfo(Dongle).BetaRunsLeft = OpValue
                oSentinelKey.SFNTCounterDecrement(CUShort(SentinelKeysLicense.SP_BETA_NUM_RUNS_COUNTER), 1UI)
            Else
                PELTAROLicenseInfo(Dongle).BetaRunsLeft = PELTAROUnlimitedBetaRuns
            End If

            ' The cut-off date reads "yyyy/mm/dd"; "0000/00/00" or a date that can't be made means none.
            Array.Clear(ReadBytes, 0, ReadBytes.Length)
            If oSentinelKey.SFNTReadString(CUShort(SentinelKeysLicense.SP_BETA_CUTOFF_DATE_STRING), ReadBytes, CUInt(ReadBytes.Length)) <> SentinelKeysFunc.SP_SUCCESS Then
                Trace.WriteLine("Cant read Beta_CutoffDate")
                SetBadDongle(Dongle)
                Exit Sub
            End If
            ' Takes the bytes before the first zero byte. Clearing the buffer first stops the
            ' previous slot's longer text from trailing on.
            Dim DateText As String = System.Text.Encoding.ASCII.GetString(ReadBytes, 0, Array.IndexOf(ReadBytes, CByte(0)))
            ' The marker is set first, so "0000/00/00" or a string that fails to parse leaves the
            ' slot with no cut-off.
            PELTAROLicenseInfo(Dongle).BetaEndDate = PELTARONoBetaEndDate
            If DateText <> "0000/00/00" Then
                Try
                    ' Reads the year from characters 0 to 3, the month from 5 and 6 and the day
                    ' from 8 and 9. A short string or an impossible day throws, and the catch
                    ' ignores it.
                    PELTAROLicenseInfo(Dongle).BetaEndDate = New DateTime(CInt(DateText.Substring(0, 4)), CInt(DateText.Substring(5, 2)), CInt(DateText.Substring(8, 2)))
                Catch ex As Exception
                End Try
            End If

            If Not ReadDongleInteger(Dongle, SentinelKeysLicense.SP_NETWORK_LIMIT_INTEGER, OpValue) Then Exit Sub
            ' For example, UnlimitedNetworksThreshold itself becomes 2147483647, while one less is
            ' kept as read.
            PELTAROLicenseInfo(Dongle).NetworkLimit = If(OpValue >= UnlimitedNetworksThreshold, CUInt(PELTAROUnlimitedNetworks), OpValue)
            If Not ReadDongleInteger(Dongle, SentinelKeysLicense.SP_CLIENTS_INTEGER, OpValue) Then Exit Sub
            PELTAROLicenseInfo(Dongle).ClientLimit = OpValue
            If Not ReadDongleInteger(Dongle, SentinelKeysLicense.SP_SEATS_INTEGER, OpValue) Then Exit Sub
            PELTAROLicenseInfo(Dongle).SeatsLimit = OpValue

            ' Key products 0 to 7 are All, HomeGate, SchedulePlus, OPC, VirtualSwitch, the two
            ' monitors and the wizard: one after None in TCISProtectedProduct.
            If Not ReadDongleInteger(Dongle, SentinelKeysLicense.SP_PRODUCT_ID_INTEGER, OpValue) Then Exit Sub
            ' For example, key value 3 becomes 4, PELTAROProductOPC; anything above 7 becomes
            ' None.
            PELTAROLicenseInfo(Dongle).Product = If(OpValue <= 7, CType(OpValue + 1, TCISProtectedProduct), TCISProtectedProduct.PELTAROProductNone)

            If Not ReadDongleInteger(Dongle, SentinelKeysLicense.SP_PRODUCT_MODE_INTEGER, OpValue) Then Exit Sub
            ' Key mode 0 is Normal, 1 Beta and 2 Installer. Any other value leaves the slot
            ' unlicensed, but its limits stay filled.
            Select Case OpValue
                Case 0 : PELTAROLicenseInfo(Dongle).OperatingMode = TCISOperatingMode.PELTAROModeNormal
                Case 1 : PELTAROLicenseInfo(Dongle).OperatingMode = TCISOperatingMode.PELTAROModeBeta
                Case 2 : PELTAROLicenseInfo(Dongle).OperatingMode = TCISOperatingMode.PELTAROModeInstaller
                Case Else : PELTAROLicenseInfo(Dongle).OperatingMode = TCISOperatingMode.PELTAROModeNoLicense
            End Select

            If Not ReadDongleInteger(Dongle, SentinelKeysLicense.SP_KEY_VERSION_INTEGER, OpValue) Then Exit Sub
            PELTAROLicenseInfo(Dongle).KeyVersion = OpValue
        Next Dongle
    End Sub

    ''' <summary>
    ''' Reads one integer feature of the key; on failure the slot is marked bad and False returned.
    ''' </summary>
    Private Function ReadDongleInteger(ByVal Dongle As Integer, ByVal Feature As UInteger, ByRef Value As UInteger) As Boolean
        ' Value holds a usable result only when True is returned.
        If oSentinelKey.SFNTReadInteger(CUShort(Feature), Value) = SentinelKeysFunc.SP_SUCCESS Then Return True
        Trace.WriteLine("Cant read key feature " & Feature.ToString)
        SetBadDongle(Dongle)
        Return False
    End Function

    ''' <summary>
    ''' Counts months since the start of 2000, wrapped to 0 through 499. For example, 30 years on in
    ''' month 5 gives 30*12+5 = 365, and 42 years on in month 1 gives 505, which wraps to 5.
    ''' </summary>
    Public Function PELTARODongleMakeChallengeIdentity() As Integer
        Dim TempDate As DateTime = DateTime.Now

        Dim Month, Year As Integer
        Year = TempDate.Year
        Month = TempDate.Month
        Return ((Year - 2000) * 12 + Month) Mod 500
    End Function


    ''' <summary>
    ''' Slot whose licence was last requested for a challenge. PELTAROMaxDongles + 1 means none,
    ''' which forces the next challenge to request again.
    ''' </summary>
    Public LastChallengeDongle As Integer

    ''' <summary>
    ''' Sends four bytes built from Identity to key feature 35. Returns True only if the query
    ''' succeeds and all four reply bytes equal the expected response for that Identity. Slots
    ''' outside 0 to 3 return False at once.
    ''' </summary>
    Public Function PELTARODongleChallenge(ByVal Dongle As Integer, ByVal Identity As Integer) As Boolean
        Dim DeveloperID As Long
        Dim i As Integer, errorCode As Long

        Dim licenseInfo() As Byte
        Dim ChallengeValue() As Byte
        ReDim licenseInfo(4)
        PELTARODongleChallenge = False
        Dim val As Short
        If Dongle < 0 Or Dongle >= PELTAROMaxDongles Then
            Trace.WriteLine("Dongle out of range in challenge")
            Exit Function
        End If
        'NEED IT on ANY dongle in case it's not the original one
        If Dongle <> LastChallengeDongle Then
            DeveloperID = LorsalixDeveloperID
            ' Requests the licences for slots 0 up to Dongle in order, as Acquire does, but with
            ' licence ID 12660. A failure marks only the target slot bad.
            For i = 0 To Dongle
                If i = 0 Then
                    errorCode = oSentinelKey.SFNTGetLicense(CUInt(DeveloperID), oSentinelKeysLicense.SOFTWARE_KEY, 12660UI, 2080UI)
                Else
                    errorCode = oSentinelKey.SFNTGetLicense(CUInt(DeveloperID), oSentinelKeysLicense.SOFTWARE_KEY, 12660UI, 3104UI)
                End If
                If errorCode <> 0 Then
                    Trace.WriteLine("Could not find dongle during challenge")
                    SetBadDongle(Dongle)
                    Exit Function
                End If
            Next i
            ' Repeated challenges of the same slot skip the requests. A different slot, or a reset
            ' by Acquire or InitialiseDongles, repeats them.
            LastChallengeDongle = Dongle
        End If
        ReDim ChallengeValue(4)

        ' Fills bytes 0 to 3 of the five-byte array; only four are sent.
        For val = 0 To 3
            ChallengeValue(val) = oSentinelKeysLicense.QUERY_SP_CHALLENGE_AES_SP_SIMPLE_QUERY(Identity, val)
        Next val

        errorCode = oSentinelKey.SFNTQueryFeature(35UI, 1UI, ChallengeValue, 4UI, licenseInfo, 4UI)

        ' A failed query leaves the result False. After a successful one, any mismatched byte
        ' makes it False, and the loop still checks the remaining bytes.
        If errorCode = 0 Then
            PELTARODongleChallenge = True

            For val = 0 To 3
                If licenseInfo(val) <> oSentinelKeysLicense.RESPONSE_SP_CHALLENGE_AES_SP_SIMPLE_QUERY(Identity, val) Then
                    PELTARODongleChallenge = False
                End If
            Next val
        End If

    End Function
    ''' <summary>
    ''' Slots are reset here, and the developer ID is set before PELTARODongleAcquire or a challenge
    ''' can pass it to the key.
    ''' </summary>
    Public Sub New()
        InitialiseDongles()
        LorsalixDeveloperID = 2840740062
    End Sub

    ''' <summary>
    ''' Beta is labelled "FSM"; NoLicense or any other value falls through to "Unlicenced".
    ''' </summary>
    Public Function PELTARODongleGetOpModeString(ByVal Mode As TCISOperatingMode) As String
        Select Case Mode
            Case TCISOperatingMode.PELTAROModeBeta
                Return "FSM"
            Case TCISOperatingMode.PELTAROModeInstaller
                Return "Installer"
            Case TCISOperatingMode.PELTAROModeNormal
                Return "Normal"
        End Select
        Return "Unlicenced"
    End Function
    ''' <summary>
    ''' The getters take the slot as Int64, so the not-found result 5 can be passed straight in.
    ''' Out-of-range slots get no licence, 0 networks, the current time or 0 runs instead of an
    ''' array access.
    ''' </summary>
    Public Function PELTARODongleGetOpMode(ByVal Dongle As Int64) As TCISOperatingMode
        If Dongle < 0 Or Dongle >= PELTAROMaxDongles Then
            Return TCISOperatingMode.PELTAROModeNoLicense
        End If
        Return PELTAROLicenseInfo(CInt(Dongle)).OperatingMode
    End Function

    Public Function PELTARODongleGetNetworks(ByVal Dongle As Int64) As Int64

        If Dongle < 0 Or Dongle >= PELTAROMaxDongles Then
            Return 0
        End If
        Return PELTAROLicenseInfo(CInt(Dongle)).NetworkLimit
    End Function
    ''' <summary>
    ''' An out-of-range slot returns Now, whereas a valid slot without a cut-off returns the
    ''' instance's creation time.
    ''' </summary>
    Public Function PELTARODongleBetaDate(ByVal Dongle As Int64) As Date
        If Dongle < 0 Or Dongle >= PELTAROMaxDongles Then
            Return Now
        End If
        Return PELTAROLicenseInfo(CInt(Dongle)).BetaEndDate
    End Function

    ''' <summary>
    ''' A slot without a run limit reports 2147483647.
    ''' </summary>
    Public Function PELTARODongleBetaRunsLeft(ByVal Dongle As Int64) As Int64

        If Dongle < 0 Or Dongle >= PELTAROMaxDongles Then
            Return 0
        End If
        Return PELTAROLicenseInfo(CInt(Dongle)).BetaRunsLeft
    End Function


End Class
