' Declares the fields of the main form: each control, menu item and timer it holds, as Friend
' WithEvents, plus private constants and state for the rest of the class. The constants name
' list-view group indices and captions, status captions, and eight wizard stage indices. The state
' fields cover serial and UDP communication (a SerialPort control, a UdpClient and a Thread),
' flash and identify levels, a byte-based address search with top and bottom bounds, target and
' swap addresses, two list-view sorters and challenge timing. Option Strict On covers the whole
' file, so moving the controls' Integer or Decimal values into the many Byte fields needs explicit
' conversions.
Option Strict On
Imports RenleLio

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers attach with Handles clauses instead of AddHandler. If one of these
    ''' fields is later assigned a new object, Visual Basic detaches those handlers from the old
    ''' object and attaches them to the new one. Friend makes each control reachable from anywhere
    ''' in the assembly, not only from this form.
    ''' </summary>
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents helpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuECGLoad As System.Windows.Forms.MenuItem
    Friend WithEvents mnuECGSave As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' SerialPort raises DataReceived on a thread-pool thread, not the UI thread, so a handler for
    ''' it must marshal through Invoke or BeginInvoke before it touches any control on this form.
    ''' </summary>
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents mnuEnhancedDTR As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControllerRunMode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControllerStopMode As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControllerRunModeE As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControllerStopModeE As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEnhancedControllerRunMode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEnhancedControllerStopMode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetInhibit As System.Windows.Forms.MenuItem
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader16 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader17 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader18 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuQuickConfigure As System.Windows.Forms.MenuItem
    Friend WithEvents mnuQC_LastOn As System.Windows.Forms.MenuItem
    Friend WithEvents mnuQC_AuxProfile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDoubleSensor As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDoubleSwitch As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDoubleSensorSwitch As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClearLastOn As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents cmdCQ_AskPermission_Enabled As System.Windows.Forms.MenuItem
    Friend WithEvents cmdCQ_AskPermission_Disable As System.Windows.Forms.MenuItem
    Friend WithEvents cmdCQ_AskPermission_Enabled_On As System.Windows.Forms.MenuItem
    Friend WithEvents cmdCQ_AskPermission_Disabled_Off As System.Windows.Forms.MenuItem
    Friend WithEvents cmdEnhanced As System.Windows.Forms.Button
    Friend WithEvents NumericTextBox1 As UtilityLibrary.WinControls.NumericTextBox

#End Region

#Region "Wizard controls"
    ''' <summary>
    ''' Two fields share the WizardFinalPage type: this one and wizFinal. The other wizard pages are
    ''' typed as WizardPageBase.
    ''' </summary>
    Friend WithEvents WizardFinalPage1 As UtilityLibrary.Wizards.WizardFinalPage
    Friend WithEvents imlWizard As System.Windows.Forms.ImageList
    Friend WithEvents wizPrerequisites As UtilityLibrary.Wizards.WizardPageBase
    Friend WithEvents wizCommunications As UtilityLibrary.Wizards.WizardPageBase
    Friend WithEvents wizWiring As UtilityLibrary.Wizards.WizardPageBase
    Friend WithEvents wizAnalyze As UtilityLibrary.Wizards.WizardPageBase
    Friend WithEvents wizAddressing As UtilityLibrary.Wizards.WizardPageBase
    Friend WithEvents wizConfigure As UtilityLibrary.Wizards.WizardPageBase
    Friend WithEvents wizStatus As UtilityLibrary.Wizards.WizardPageBase
    Friend WithEvents wizFinal As UtilityLibrary.Wizards.WizardFinalPage
    Friend WithEvents lblComms As System.Windows.Forms.Label
    Friend WithEvents lblComport As System.Windows.Forms.Label
    Friend WithEvents cboComPort As System.Windows.Forms.ComboBox
    Friend WithEvents lblCommStatus As System.Windows.Forms.Label
    Friend WithEvents lblCommInterface As System.Windows.Forms.Label
    Friend WithEvents txtScene0 As System.Windows.Forms.TextBox
    Friend WithEvents chkScene15 As System.Windows.Forms.CheckBox
    Friend WithEvents chkScene14 As System.Windows.Forms.CheckBox
    Friend WithEvents chkScene13 As System.Windows.Forms.CheckBox
    Friend WithEvents chkScene12 As System.Windows.Forms.CheckBox
    Friend WithEvents chkScene11 As System.Windows.Forms.CheckBox
    Friend WithEvents chkScene10 As System.Windows.Forms.CheckBox
    Friend WithEvents chkScene9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkScene8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkScene7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkScene6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkScene5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkScene4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkScene3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkScene2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkScene1 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' There are sixteen scene check boxes, chkScene0 through chkScene15, declared from highest to
    ''' lowest. The sixteen butScene buttons below use the same 0–15 numbering.
    ''' </summary>
    Friend WithEvents chkScene0 As System.Windows.Forms.CheckBox
    Friend WithEvents butReset As System.Windows.Forms.Button
    Friend WithEvents lblFadeRate As System.Windows.Forms.Label
    Friend WithEvents lblFadeTime As System.Windows.Forms.Label
    Friend WithEvents lblPowerOn As System.Windows.Forms.Label
    Friend WithEvents lblSysFail As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents tabConfig As System.Windows.Forms.TabControl
    Friend WithEvents lblGroups As System.Windows.Forms.Label
    Friend WithEvents lblScenes As System.Windows.Forms.Label
    Friend WithEvents lblSettings As System.Windows.Forms.Label
    Friend WithEvents tpControl As System.Windows.Forms.TabPage
    Friend WithEvents butRecallMax As System.Windows.Forms.Button
    Friend WithEvents butOff As System.Windows.Forms.Button
    Friend WithEvents butScene0 As System.Windows.Forms.Button
    Friend WithEvents butScene1 As System.Windows.Forms.Button
    Friend WithEvents butScene2 As System.Windows.Forms.Button
    Friend WithEvents butScene3 As System.Windows.Forms.Button
    Friend WithEvents butScene4 As System.Windows.Forms.Button
    Friend WithEvents butScene5 As System.Windows.Forms.Button
    Friend WithEvents butScene6 As System.Windows.Forms.Button
    Friend WithEvents butScene7 As System.Windows.Forms.Button
    Friend WithEvents butScene15 As System.Windows.Forms.Button
    Friend WithEvents butScene14 As System.Windows.Forms.Button
    Friend WithEvents butScene13 As System.Windows.Forms.Button
    Friend WithEvents butScene12 As System.Windows.Forms.Button
    Friend WithEvents butScene11 As System.Windows.Forms.Button
    Friend WithEvents butScene10 As System.Windows.Forms.Button
    Friend WithEvents butScene9 As System.Windows.Forms.Button
    Friend WithEvents butScene8 As System.Windows.Forms.Button
    Friend WithEvents lblControlScene As System.Windows.Forms.Label
    Friend WithEvents lblControlArc As System.Windows.Forms.Label
    Friend WithEvents butArc As System.Windows.Forms.Button
    Friend WithEvents lblControl As System.Windows.Forms.Label
    Friend WithEvents butRecallMin As System.Windows.Forms.Button
    Friend WithEvents cboAddrType As System.Windows.Forms.ComboBox
    Friend WithEvents lblAddrType As System.Windows.Forms.Label
    Friend WithEvents ToolTips As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' TrackBar.Value is an Integer. Under Option Strict, storing it in one of the Byte fields
    ''' needs CByte, which raises OverflowException for any value above 255 or below 0.
    ''' </summary>
    Friend WithEvents sldArc As System.Windows.Forms.TrackBar
    Friend WithEvents butFindNew As System.Windows.Forms.Button
    Friend WithEvents colCnfgStatus As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' This is one of five Windows Forms timers (also tmrTarget, tmrPorts, tmrIdentify and
    ''' tmrWatchdog). Their Tick events run on the UI thread, so handlers may update controls
    ''' directly. A slow handler holds up the message loop and delays later ticks; ticks do not run
    ''' in parallel.
    ''' </summary>
    Friend WithEvents tmrShortAddress As System.Windows.Forms.Timer
    Friend WithEvents butClearAddresses As System.Windows.Forms.Button
    Friend WithEvents lblSortTitle As System.Windows.Forms.Label
    Friend WithEvents lblSort As System.Windows.Forms.Label
    Friend WithEvents tmrTarget As System.Windows.Forms.Timer
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents lblConfigureTitle As System.Windows.Forms.Label
    Friend WithEvents butAddress As System.Windows.Forms.Button
    Friend WithEvents chkPercent As System.Windows.Forms.CheckBox
    Friend WithEvents txtMaxLevel As System.Windows.Forms.TextBox
    Friend WithEvents txtMinLevel As System.Windows.Forms.TextBox
    Friend WithEvents txtSysFail As System.Windows.Forms.TextBox
    Friend WithEvents txtPowerOn As System.Windows.Forms.TextBox
    Friend WithEvents txtFadeTime As System.Windows.Forms.TextBox
    Friend WithEvents txtFadeRate As System.Windows.Forms.TextBox
    Friend WithEvents txtArcLevel As System.Windows.Forms.TextBox
    Friend WithEvents pnlAddress As System.Windows.Forms.Panel
    Friend WithEvents txtTotal As System.Windows.Forms.TextBox
    Friend WithEvents lblTotalAddresses As System.Windows.Forms.Label
    Friend WithEvents txtSwap As System.Windows.Forms.TextBox
    Friend WithEvents butSetAddress As System.Windows.Forms.Button
    Friend WithEvents butTargetFR As System.Windows.Forms.Button
    Friend WithEvents butTargetFF As System.Windows.Forms.Button
    Friend WithEvents butTargetFwd As System.Windows.Forms.Button
    Friend WithEvents butTargetStop As System.Windows.Forms.Button
    Friend WithEvents lblCurrentAddress As System.Windows.Forms.Label
    Friend WithEvents butTargetRev As System.Windows.Forms.Button
    Friend WithEvents lblTargetAddress As System.Windows.Forms.Label
    Friend WithEvents butBroadcast As System.Windows.Forms.Button
    Friend WithEvents tmrPorts As System.Windows.Forms.Timer
    Friend WithEvents lblCycleLevel As System.Windows.Forms.Label
    Friend WithEvents cboInterface As System.Windows.Forms.ComboBox
    Friend WithEvents lblNetwork As System.Windows.Forms.Label
    Friend WithEvents cboLoop As System.Windows.Forms.ComboBox
    Friend WithEvents butReplace As System.Windows.Forms.Button
    Friend WithEvents tpExtended As System.Windows.Forms.TabPage
    Friend WithEvents lvwExtended As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents butExtendedQuery As System.Windows.Forms.Button
    Friend WithEvents cboExtendedQuery As System.Windows.Forms.ComboBox
    Friend WithEvents cboExtendedCmd As System.Windows.Forms.ComboBox
    Friend WithEvents butExtendedCmd As System.Windows.Forms.Button
    Friend WithEvents butExtendedEdit As System.Windows.Forms.Button
    Friend WithEvents tmrIdentify As System.Windows.Forms.Timer
    Friend WithEvents lblExtendedQueries As System.Windows.Forms.Label
    Friend WithEvents lblExtendedCommands As System.Windows.Forms.Label
    Friend WithEvents lblCycleRate As System.Windows.Forms.Label
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal. Converting it with CByte or CInt is explicit under Option
    ''' Strict. CByte rounds fractions to the nearest even whole number (2.5 gives 2) and raises
    ''' OverflowException outside 0–255.
    ''' </summary>
    Friend WithEvents nudCycleRate As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudTarget As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' The wizard control is declared as a field like the pages above it.
    ''' </summary>
    Friend WithEvents DaliWizard As UtilityLibrary.Wizards.WizardForm
    Friend WithEvents butForceSet As System.Windows.Forms.Button
    Friend WithEvents butForceClear As System.Windows.Forms.Button
    ''' <summary>
    ''' These are the older ContextMenu and MenuItem types. Each item raises Click, which is bound
    ''' here through WithEvents like the other controls.
    ''' </summary>
    Friend WithEvents mnuControl As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuControlFastScan As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControlBreak As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControlAllOn As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControlAllOff As System.Windows.Forms.MenuItem
    Friend WithEvents tmrWatchdog As System.Windows.Forms.Timer
    Friend WithEvents mnuControlON As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControlOFF As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControlIdentify As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIdentifyNone As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIdentifyMaxOff As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIdentifyMaxMin As System.Windows.Forms.MenuItem
    Friend WithEvents lblFloor As System.Windows.Forms.Label
    Friend WithEvents rptDown As RepeatButton.RepeatButton
#End Region

    ''' <summary>
    ''' A Const is copied into each place it is used at compile time. Changing it therefore means
    ''' rebuilding everything that reads it.
    ''' </summary>
    Private Const APP_TITLE As String = "DALIcontrol"
    'Define Cyvetia class globally
    'Direct
    Private Const DALI_DIRECT As Boolean = True
    'Via                 'Different calls for direct and via
    Private Const DALI_INDIRECT As Boolean = False
    'Global flags
    'DALI direct or via
    'Used in timing keypad
    Private m_SelectStart As Date
    'Selective clear
    Private m_ClearLists As Boolean


#Region " Global variables "
    ''' <summary>
    ''' The fixed group indices are 0, 17 and 18, which leaves 1 through 16 unused between
    ''' LVG_NOGROUP and LVG_ERRORS. The three values must stay distinct or their groups would share
    ''' an index.
    ''' </summary>
    Private Const LVG_NOGROUP As Integer = 0
    Private Const LVG_ERRORS As Integer = 17
    Private Const LVG_RESERVED As Integer = 18
    ''' <summary>
    ''' The offset is one above LVG_RESERVED. Adding it to any non-negative number gives at least 19
    ''' (19 + 0 = 19, 19 + 3 = 22), which stays clear of 0, 17 and 18.
    ''' </summary>
    Private Const LVW_GROUP_OFFSET As Integer = 19
    Private Const LVG_GROUPNAME_NOGROUP As String = "No Group"
    Private Const LVG_GROUPNAME_ERRORS As String = "Errors"
    Private Const LVG_GROUPNAME_RESERVED As String = "Reserved"
    Private Const LVG_GROUPNAME_GROUP As String = "Group"
    Private Const LVG_GROUPNAME_DEVICETYPE As String = "Device Type"
    ''' <summary>
    ''' Status captions are kept as constants beside the group captions, so each wording appears
    ''' once in the class.
    ''' </summary>
    Private Const LVG_STATUSTEXT_COMMS_ERROR As String = "COMMS ERROR"
    Private Const LVG_STATUSTEXT_ERROR As String = "ERROR (Duplicate address)"
    Private Const LVG_STATUSTEXT_MISSING As String = "MISSING"
    Private Const LVG_STATUSTEXT_RESERVED As String = "RESERVED"

    ''' <summary>
    ''' There are eight consecutive indices, 0 through 7, and their numeric order is their stage
    ''' order. For example, WIZ_Analyze (3) comes before WIZ_Addressing (4) and WIZ_Final (7) is the
    ''' highest.
    ''' </summary>
    Private Const WIZ_Welcome As Integer = 0
    Private Const WIZ_Prerequisites As Integer = 1
    Private Const WIZ_Communications As Integer = 2
    Private Const WIZ_Analyze As Integer = 3
    Private Const WIZ_Addressing As Integer = 4
    Private Const WIZ_Configure As Integer = 5
    Private Const WIZ_Enhanced As Integer = 6
    Private Const WIZ_Final As Integer = 7
    Private Const SCI_RETURN_SIZE As Integer = 3

    'Define formatting
    'DAB time delay
    'Flash response time
    Private m_FlashInterval As Integer
    'Maximum identified level
    Private m_IdentifyMax As Byte
    ''' <summary>
    ''' Both identify levels are Bytes that start at 0, so until one is assigned the minimum equals
    ''' the maximum. Each can hold only 0–255.
    ''' </summary>
    Private m_IdentifyMin As Byte
    ''' <summary>
    ''' Starts False, like every Boolean field here.
    ''' </summary>
    Private m_ScanWasFastScan As Boolean
    'Flash type
    Private m_FlashType As Boolean
    'Last flash's state
    Private m_LastFlash As Boolean
    'DALI interface
    Private m_IsModemFound As Boolean
    ''' <summary>
    ''' Starts at 0, as does every Integer and Byte field in this class.
    ''' </summary>
    Private m_ModemPort As Integer
    'Network
    Private m_Network As Boolean
    'Listner thread
    Private Listener As System.Net.Sockets.UdpClient
    'Listning address and port
    'Thread for polling the UDP port
    Private m_PollThread As System.Threading.Thread
    'Global indicator for UDP listner
    Private m_FullUdpSearch As Boolean
    'Connection guage for close checking
    Private m_Connected As Boolean
    'Global address
    Private m_ScanAddress As Byte
    'Replace mode
    Private m_ReplaceMode As Boolean
    'Preparation mode
    Private m_CancelPrime As Boolean
    ''' <summary>
    ''' A Byte count tops out at 255. With Visual Basic's default overflow checking, adding 1 to 255
    ''' raises OverflowException instead of wrapping to 0.
    ''' </summary>
    Private m_NewDevices As Byte
    'Addressed indicator
    Private m_Addressed() As Boolean
    'Search address information
    Private m_Pos As Byte
    ''' <summary>
    ''' The search state is all Bytes: m_Pos, m_Found and m_Next, then three Top/Bottom pairs. Every
    ''' value is limited to 0–255, and arithmetic between two Bytes yields a Byte, which raises
    ''' OverflowException when a sum passes 255 or a difference drops below 0.
    ''' </summary>
    Private m_Found As Byte
    Private m_Next As Byte
    Private m_H_Top As Byte
    Private m_H_Bottom As Byte
    Private m_M_Top As Byte
    Private m_M_Bottom As Byte
    Private m_L_Top As Byte
    Private m_L_Bottom As Byte
    'Flag for enhanced searhing if an FF has been found
    Private m_FFFound As Boolean
    'Search modes
    'Determines what type of restart is used in 'GoToSearch'
    Private m_SearchType As Integer
    'Short address to verify in the one second timer for addressing
    Private m_ShortAddress As Byte
    'Enhanced
    Private m_Enhanced As Boolean
    'Direction
    Private m_Direction As Integer
    'Targeted address
    Private m_TargetAddress As Byte
    ''' <summary>
    ''' Like m_TargetAddress, these are Bytes. Copying nudTarget.Value into one of them would need
    ''' CByte under Option Strict.
    ''' </summary>
    Private m_SwapAddress As Byte
    Private m_TotalAddresses As Byte
    Private m_SelectedAddress As Byte
    'Define a variable that implements the logic for sorting the .NET List View Control
    Private lvwColumnSorter As ListViewColumnSorter
    ''' <summary>
    ''' This second sorter field is separate from lvwColumnSorter. Both are Nothing until an
    ''' instance is assigned.
    ''' </summary>
    Private lvwConfigSorter As ListViewColumnSorter

#End Region

#Region " Dongle "

    'Dongle information
    Private m_CurrentDongle As Integer

    'Challenge times
    Private m_ChallengeTime As DateTime
    ''' <summary>
    ''' DateTime subtraction gives a TimeSpan, so storing a result based on m_ChallengeTime in this
    ''' Integer needs an explicit conversion under Option Strict.
    ''' </summary>
    Private m_ChallengeDiff As Integer

#End Region

    '=========================
    'Event notifications -> ie, what to do when the hardware is plugged in
    ' Detect plugging and unplugging of USB stick
    'Show errors

    Private m_Challenge As Integer

    ''' <summary>
    ''' Dim at class level declares a Private field. The string is Nothing until it is assigned, so
    ''' calling an instance member such as Length before then throws NullReferenceException.
    ''' </summary>
    Dim m_FileName As String
    'Load extended version - uses RND table
    Private m_ScanExtendedVersion As Boolean

End Class
