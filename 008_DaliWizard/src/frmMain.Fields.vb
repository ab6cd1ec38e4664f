' Holds the main form's shared state: serial, socket and other communication objects, DALI scan
' address ranges, UDP broadcast settings and two 64-entry device arrays. The constructor builds
' the designer controls, clears the scan and enhanced flags, attaches a sorter to each list view
' and shows a splash form. Dispose releases designer components before the base form.
Imports DeviceData
Imports DeviceData.Common

Imports UtilityLibrary.WinControls

Imports DaliComm.Common
Imports DaliComm.DaliSupport
Imports DaliComm.Enums
Imports DaliComm.Constants
Imports System.Timers

Imports RenleLio
Imports RenleLio.Common

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

#End Region

    Private m_Cyvetia As New RenleLio.Comms
    Private m_DALILine As New RenleLio.ECGs
    Private _CaltavelMode As Boolean = False

    Private COLOR_ERROR As System.Drawing.Color = System.Drawing.Color.Crimson
    Private SoundInst As New clsSound()

    Private m_SerialFmt As String = "0000000000"

    Private DALI_DELAY As Integer = 120

    Private m_ScanStartAddress As Integer = 0
    ''' <summary>
    ''' 0 through 63 inclusive spans 64 addresses, matching arrays declared (63), which hold 64
    ''' elements.
    ''' </summary>
    Private m_ScanEndAddress As Integer = 63
    Private m_ScanEnhancedEndAddress As Integer = 20
    Private m_FindNewStartAddress As Integer = 0

    Private m_Dali As New DaliComm.Dali232
    Private m_CommPort As New RS232


    Private m_NetDali As New DrameDex.DaliSocket
    ''' <summary>
    ''' The limited broadcast address, so sends reach every host on the local segment until changed.
    ''' </summary>
    Private m_IPAddress As System.Net.IPAddress = System.Net.IPAddress.Parse("255.255.255.255")
    Private m_UDPPort As Integer = 1235
    ''' <summary>
    ''' Binds every local interface on port 1235, a separate literal from m_UDPPort.
    ''' </summary>
    Private listenerIP As New System.Net.IPEndPoint(System.Net.IPAddress.Any, 1235)
    Private m_VersionType(63) As Byte
    Private m_Dongle As New PELTARODongle

    Private WM_DEVICECHANGE As Int32 = 537
    Private m_ShowError As Boolean = False

    Public ECDArray(63) As clsECG
    Public ECGArray(63) As clsECG

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        m_ScanExtendedVersion = False

        lvwColumnSorter = New ListViewColumnSorter()
        lvwDevices.ListViewItemSorter = lvwColumnSorter

        ' A separate sorter instance keeps each list's sort column and order independent.
        lvwConfigSorter = New ListViewColumnSorter()
        lvwConfig.ListViewItemSorter = lvwConfigSorter

        m_Enhanced = False

        m_LastFlash = True

        Dim frm As New frmSplash
        ' Show(Me) makes this form the splash form's owner and returns without waiting.
        frm.Show(Me)

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

End Class
