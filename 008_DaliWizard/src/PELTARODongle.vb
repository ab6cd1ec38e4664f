''' <summary>
''' Keeps one licence record per key slot, finds the slot that licenses a product, and checks a key
''' by challenge and response.
''' </summary>
Public Class PELTARODongle


    ''' <summary>
    ''' Read once at construction, so every cleared slot gets this same instant as its beta end
    ''' date.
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
    Const PELTAROUnlimitedNetworks As Integer = 2147483647
    Const PELTAROUnlimitedBetaRuns As Integer = 2147483647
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
    Public LorsalixDeveloperID As Int64 = -1454227234
    Public Const UnlimitedNetworksThreshold As Integer = 10794

    'new sentinel for product

    Public Shared oSentinelKey As New SentinelKey
    Public Shared oSentinelKeysLicense As New SentinelKeysLicense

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

    Public Sub InitialiseDongles()
        Dim dongle As Integer
        ' Starts outside the valid slots, so the first challenge on any slot always requests the
        ' licences.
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

        For DongleFind = 0 To PELTAROMaxDongles - 1
            If PELTAROLicenseInfo(DongleFind).Product = TCISProtectedProduct.PELTAROProductAll And PELTAROLicenseInfo(DongleFind).OperatingMode = TCISOperatingMode.PELTAROModeInstaller Then
                Return DongleFind
            End If
        Next DongleFind

        Return PELTAROMaxDongles + 1
    End Function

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
    ''' Counts months since January 2000 and wraps at 500. For example, March 2024 gives (24 * 12 +
    ''' 3) Mod 500 = 291.
    ''' </summary>
    Public Function PELTARODongleMakeChallengeIdentity() As Integer
        Dim TempDate As DateTime = DateTime.Now

        Dim Month, Year As Integer
        Year = TempDate.Year
        Month = TempDate.Month
        Return ((Year - 2000) * 12 + Month) Mod 500
    End Function


    Public LastChallengeDongle As Integer

    ''' <summary>
    ''' Returns True only when the key answers without error and all four response bytes match the
    ''' expected response for Identity.
    ''' </summary>
    Public Function PELTARODongleChallenge(ByVal Dongle As Integer, ByVal Identity As Integer) As Boolean
        Dim DeveloperID As Long
        Dim i As Integer, errorCode As Long

        Dim licenseInfo() As Byte
        Dim ChallengeValue() As Byte
        ReDim licenseInfo(4)
        PELTARODongleChallenge = False
        Dim val As Short
        ' An out-of-range slot returns False without touching any licence record.
        If Dongle < 0 Or Dongle >= PELTAROMaxDongles Then
            Trace.WriteLine("Dongle out of range in challenge")
            Exit Function
        End If
        'NEED IT on ANY dongle in case it's not the original one
        If Dongle <> LastChallengeDongle Then
            DeveloperID = LorsalixDeveloperID
            ' A licence is requested once for each slot up to Dongle, and the first request uses
            ' different arguments from the rest.
            For i = 0 To Dongle
                If i = 0 Then
                    errorCode = oSentinelKey.SFNTGetLicense(CUInt(DeveloperID), oSentinelKeysLicense.SOFTWARE_KEY, 12660UI, 2080UI)
                Else
                    errorCode = oSentinelKey.SFNTGetLicense(CUInt(DeveloperID), oSentinelKeysLicense.SOFTWARE_KEY, 12660UI, 3104UI)
                End If
                ' On failure this slot is marked unlicensed and LastChallengeDongle is left
                ' unchanged, so the next call requests the licences again.
                If errorCode <> 0 Then
                    Trace.WriteLine("Could not find dongle during challenge")
                    SetBadDongle(Dongle)
                    Exit Function
                End If
            Next i
            ' Cached, so further challenges on the same slot skip the licence requests.
            LastChallengeDongle = Dongle
        End If
        ' Five bytes are allocated, but only the first four are filled and sent, and only four are
        ' read back.
        ReDim ChallengeValue(4)

        For val = 0 To 3
            ChallengeValue(val) = oSentinelKeysLicense.QUERY_SP_CHALLENGE_AES_SP_SIMPLE_QUERY(Identity, val)
        Next val

        errorCode = oSentinelKey.SFNTQueryFeature(35UI, 1UI, ChallengeValue, 4UI, licenseInfo, 4UI)

        If errorCode = 0 Then
            PELTARODongleChallenge = True

            ' All four bytes are compared, and any single mismatch makes the result False.
            For val = 0 To 3
                If licenseInfo(val) <> oSentinelKeysLicense.RESPONSE_SP_CHALLENGE_AES_SP_SIMPLE_QUERY(Identity, val) Then
                    PELTARODongleChallenge = False
                End If
            Next val
        End If

    End Function
    ''' <summary>
    ''' The ID is replaced before any challenge can run. CUInt would throw OverflowException on the
    ''' negative initial value.
    ''' </summary>
    Public Sub New()
        InitialiseDongles()
        LorsalixDeveloperID = 2840740062
    End Sub

    ''' <summary>
    ''' Beta mode is shown as "FSM", and NoLicense falls through to "Unlicenced".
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
    ''' Out-of-range slots, including the not-found result, read as no licence.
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
    ''' Out-of-range slots report the current time.
    ''' </summary>
    Public Function PELTARODongleBetaDate(ByVal Dongle As Int64) As Date
        If Dongle < 0 Or Dongle >= PELTAROMaxDongles Then
            Return Now
        End If
        Return PELTAROLicenseInfo(CInt(Dongle)).BetaEndDate
    End Function

    Public Function PELTARODongleBetaRunsLeft(ByVal Dongle As Int64) As Int64

        If Dongle < 0 Or Dongle >= PELTAROMaxDongles Then
            Return 0
        End If
        ' UInteger widens into Int64 without overflow.
        Return PELTAROLicenseInfo(CInt(Dongle)).BetaRunsLeft
    End Function


End Class
