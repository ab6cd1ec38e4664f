Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.DaliWizard = New UtilityLibrary.Wizards.WizardForm()
        Me.wizWelcome = New UtilityLibrary.Wizards.WizardWelcomePage()
        Me.imlWizard = New System.Windows.Forms.ImageList(Me.components)
        Me.wizPrerequisites = New UtilityLibrary.Wizards.WizardPageBase()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.lblEquipmentTitle = New System.Windows.Forms.Label()
        Me.lblEquipment = New System.Windows.Forms.Label()
        Me.lblPrefaceTitle = New System.Windows.Forms.Label()
        Me.lblPreface = New System.Windows.Forms.Label()
        Me.wizCommunications = New UtilityLibrary.Wizards.WizardPageBase()
        Me.chkFilter = New System.Windows.Forms.CheckBox()
        Me.nudLevel = New System.Windows.Forms.NumericUpDown()
        Me.cmdEnhanced = New System.Windows.Forms.Button()
        Me.lblFloor = New System.Windows.Forms.Label()
        Me.lblCycleLevel = New System.Windows.Forms.Label()
        Me.nudCycleRate = New System.Windows.Forms.NumericUpDown()
        Me.lblCycleRate = New System.Windows.Forms.Label()
        Me.cboInterface = New System.Windows.Forms.ComboBox()
        Me.lblNetwork = New System.Windows.Forms.Label()
        Me.optBusErrYes = New System.Windows.Forms.RadioButton()
        Me.optBusErrNo = New System.Windows.Forms.RadioButton()
        Me.lblBusError = New System.Windows.Forms.Label()
        Me.butDisconnect = New System.Windows.Forms.Button()
        Me.lblCycleTest = New System.Windows.Forms.Label()
        Me.lblWiringTitle = New System.Windows.Forms.Label()
        Me.lblInterfaceTitle = New System.Windows.Forms.Label()
        Me.butCycleStop = New System.Windows.Forms.Button()
        Me.butCycleStart = New System.Windows.Forms.Button()
        Me.butConnect = New System.Windows.Forms.Button()
        Me.lblCommInterface = New System.Windows.Forms.Label()
        Me.lblLicensed = New System.Windows.Forms.Label()
        Me.lblCommStatus = New System.Windows.Forms.Label()
        Me.cboComPort = New System.Windows.Forms.ComboBox()
        Me.lblComport = New System.Windows.Forms.Label()
        Me.lblComms = New System.Windows.Forms.Label()
        Me.lblWiring = New System.Windows.Forms.Label()
        Me.cboLoop = New System.Windows.Forms.ComboBox()
        Me.lblInterface = New System.Windows.Forms.Label()
        Me.wizAnalyze = New UtilityLibrary.Wizards.WizardPageBase()
        Me.tabAnalyze = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lvwDevices = New System.Windows.Forms.ListView()
        Me.colAddress = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colDeviceType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colVersion = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colStatus = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuControl = New System.Windows.Forms.ContextMenu()
        Me.mnuControlAllOn = New System.Windows.Forms.MenuItem()
        Me.mnuControllAllOnMin = New System.Windows.Forms.MenuItem()
        Me.mnuControlAllOff = New System.Windows.Forms.MenuItem()
        Me.mnuControlON = New System.Windows.Forms.MenuItem()
        Me.mnuControlOnMin = New System.Windows.Forms.MenuItem()
        Me.mnuControlOFF = New System.Windows.Forms.MenuItem()
        Me.mnuControlBreak = New System.Windows.Forms.MenuItem()
        Me.mnuControlFastScan = New System.Windows.Forms.MenuItem()
        Me.mnuControlDisplay = New System.Windows.Forms.MenuItem()
        Me.mnuDisplayNone = New System.Windows.Forms.MenuItem()
        Me.mnuDisplayDeviceType = New System.Windows.Forms.MenuItem()
        Me.mnuDisplayGroup = New System.Windows.Forms.MenuItem()
        Me.mnuControlIdentify = New System.Windows.Forms.MenuItem()
        Me.mnuIdentifyNone = New System.Windows.Forms.MenuItem()
        Me.mnuIdentifyMaxOff = New System.Windows.Forms.MenuItem()
        Me.mnuIdentifyMaxMin = New System.Windows.Forms.MenuItem()
        Me.mnuIdentifyMinMax = New System.Windows.Forms.MenuItem()
        Me.mnuIdentifyFlash = New System.Windows.Forms.MenuItem()
        Me.mnuControlBreak2 = New System.Windows.Forms.MenuItem()
        Me.mnuControlProperties = New System.Windows.Forms.MenuItem()
        Me.mnuControlBreak3 = New System.Windows.Forms.MenuItem()
        Me.mnuControlRefreshSelection = New System.Windows.Forms.MenuItem()
        Me.mnuControlRefresh = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.mnuECGLoad = New System.Windows.Forms.MenuItem()
        Me.mnuECGSave = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.mnuControllerRunMode = New System.Windows.Forms.MenuItem()
        Me.mnuControllerStopMode = New System.Windows.Forms.MenuItem()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lvwDevicesEnhanced = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader12 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader13 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader14 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuEnhancedAnalyze = New System.Windows.Forms.ContextMenu()
        Me.mnuDisplayByE = New System.Windows.Forms.MenuItem()
        Me.munEADisplayByNone = New System.Windows.Forms.MenuItem()
        Me.mnuAEDisplayByType = New System.Windows.Forms.MenuItem()
        Me.mnuIdentifyE = New System.Windows.Forms.MenuItem()
        Me.mnuAEIdentifyDisabled = New System.Windows.Forms.MenuItem()
        Me.mnuAEIdentifyEnabled = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.mnuAEIdentifyPhysical = New System.Windows.Forms.MenuItem()
        Me.MenuItem21 = New System.Windows.Forms.MenuItem()
        Me.mnuClearEnhanced = New System.Windows.Forms.MenuItem()
        Me.mnuLoadEnhanced = New System.Windows.Forms.MenuItem()
        Me.mnuMergeEnhanced = New System.Windows.Forms.MenuItem()
        Me.mnuSaveEnhance = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.mnuEADeviceAdd = New System.Windows.Forms.MenuItem()
        Me.mnuEADeviceDelete = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.mnuAEVerify = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.mnuControllerRunModeE = New System.Windows.Forms.MenuItem()
        Me.mnuControllerStopModeE = New System.Windows.Forms.MenuItem()
        Me.butAnalyzeRefresh = New System.Windows.Forms.Button()
        Me.pbScan = New System.Windows.Forms.ProgressBar()
        Me.butReplace = New System.Windows.Forms.Button()
        Me.butAddress = New System.Windows.Forms.Button()
        Me.butClearAddresses = New System.Windows.Forms.Button()
        Me.butFindNew = New System.Windows.Forms.Button()
        Me.lblDevicesTitle = New System.Windows.Forms.Label()
        Me.butScan = New System.Windows.Forms.Button()
        Me.wizAddressing = New UtilityLibrary.Wizards.WizardPageBase()
        Me.lblSort = New System.Windows.Forms.Label()
        Me.lblSortTitle = New System.Windows.Forms.Label()
        Me.pnlAddress = New System.Windows.Forms.Panel()
        Me.optFF = New System.Windows.Forms.RadioButton()
        Me.optFwd = New System.Windows.Forms.RadioButton()
        Me.optStop = New System.Windows.Forms.RadioButton()
        Me.optRev = New System.Windows.Forms.RadioButton()
        Me.optFR = New System.Windows.Forms.RadioButton()
        Me.butFindSerialNum = New System.Windows.Forms.Button()
        Me.txtSerialNum = New System.Windows.Forms.TextBox()
        Me.lblSerialNum = New System.Windows.Forms.Label()
        Me.nudTarget = New System.Windows.Forms.NumericUpDown()
        Me.txtTotal = New System.Windows.Forms.TextBox()
        Me.lblTotalAddresses = New System.Windows.Forms.Label()
        Me.txtSwap = New System.Windows.Forms.TextBox()
        Me.butSetAddress = New System.Windows.Forms.Button()
        Me.butTargetFR = New System.Windows.Forms.Button()
        Me.butTargetFF = New System.Windows.Forms.Button()
        Me.butTargetFwd = New System.Windows.Forms.Button()
        Me.butTargetStop = New System.Windows.Forms.Button()
        Me.lblCurrentAddress = New System.Windows.Forms.Label()
        Me.butTargetRev = New System.Windows.Forms.Button()
        Me.lblTargetAddress = New System.Windows.Forms.Label()
        Me.wizConfigure = New UtilityLibrary.Wizards.WizardPageBase()
        Me.butConfigRefresh = New System.Windows.Forms.Button()
        Me.optDisplayGroups = New System.Windows.Forms.RadioButton()
        Me.optDisplayDeviceTypes = New System.Windows.Forms.RadioButton()
        Me.optDisplayNone = New System.Windows.Forms.RadioButton()
        Me.butBroadcast = New System.Windows.Forms.Button()
        Me.cboAddrType = New System.Windows.Forms.ComboBox()
        Me.lblAddrType = New System.Windows.Forms.Label()
        Me.tabConfig = New System.Windows.Forms.TabControl()
        Me.tpGroups = New System.Windows.Forms.TabPage()
        Me.lblGroups = New System.Windows.Forms.Label()
        Me.grbGroups = New System.Windows.Forms.GroupBox()
        Me.chkGrp15 = New System.Windows.Forms.CheckBox()
        Me.chkGrp14 = New System.Windows.Forms.CheckBox()
        Me.chkGrp13 = New System.Windows.Forms.CheckBox()
        Me.chkGrp12 = New System.Windows.Forms.CheckBox()
        Me.chkGrp11 = New System.Windows.Forms.CheckBox()
        Me.chkGrp10 = New System.Windows.Forms.CheckBox()
        Me.chkGrp9 = New System.Windows.Forms.CheckBox()
        Me.chkGrp8 = New System.Windows.Forms.CheckBox()
        Me.chkGrp7 = New System.Windows.Forms.CheckBox()
        Me.chkGrp6 = New System.Windows.Forms.CheckBox()
        Me.chkGrp5 = New System.Windows.Forms.CheckBox()
        Me.chkGrp4 = New System.Windows.Forms.CheckBox()
        Me.chkGrp3 = New System.Windows.Forms.CheckBox()
        Me.chkGrp2 = New System.Windows.Forms.CheckBox()
        Me.chkGrp1 = New System.Windows.Forms.CheckBox()
        Me.chkGrp0 = New System.Windows.Forms.CheckBox()
        Me.tpScenes = New System.Windows.Forms.TabPage()
        Me.lblScenes = New System.Windows.Forms.Label()
        Me.grbScenes = New System.Windows.Forms.GroupBox()
        Me.txtScene15 = New System.Windows.Forms.TextBox()
        Me.txtScene14 = New System.Windows.Forms.TextBox()
        Me.txtScene13 = New System.Windows.Forms.TextBox()
        Me.txtScene12 = New System.Windows.Forms.TextBox()
        Me.txtScene11 = New System.Windows.Forms.TextBox()
        Me.txtScene10 = New System.Windows.Forms.TextBox()
        Me.txtScene9 = New System.Windows.Forms.TextBox()
        Me.txtScene8 = New System.Windows.Forms.TextBox()
        Me.txtScene7 = New System.Windows.Forms.TextBox()
        Me.txtScene6 = New System.Windows.Forms.TextBox()
        Me.txtScene5 = New System.Windows.Forms.TextBox()
        Me.txtScene4 = New System.Windows.Forms.TextBox()
        Me.txtScene3 = New System.Windows.Forms.TextBox()
        Me.txtScene2 = New System.Windows.Forms.TextBox()
        Me.txtScene1 = New System.Windows.Forms.TextBox()
        Me.txtScene0 = New System.Windows.Forms.TextBox()
        Me.chkScene15 = New System.Windows.Forms.CheckBox()
        Me.chkScene14 = New System.Windows.Forms.CheckBox()
        Me.chkScene13 = New System.Windows.Forms.CheckBox()
        Me.chkScene12 = New System.Windows.Forms.CheckBox()
        Me.chkScene11 = New System.Windows.Forms.CheckBox()
        Me.chkScene10 = New System.Windows.Forms.CheckBox()
        Me.chkScene9 = New System.Windows.Forms.CheckBox()
        Me.chkScene8 = New System.Windows.Forms.CheckBox()
        Me.chkScene7 = New System.Windows.Forms.CheckBox()
        Me.chkScene6 = New System.Windows.Forms.CheckBox()
        Me.chkScene5 = New System.Windows.Forms.CheckBox()
        Me.chkScene4 = New System.Windows.Forms.CheckBox()
        Me.chkScene3 = New System.Windows.Forms.CheckBox()
        Me.chkScene2 = New System.Windows.Forms.CheckBox()
        Me.chkScene1 = New System.Windows.Forms.CheckBox()
        Me.chkScene0 = New System.Windows.Forms.CheckBox()
        Me.tpSettings = New System.Windows.Forms.TabPage()
        Me.txtPhysicalMin = New System.Windows.Forms.TextBox()
        Me.lblPhysicalMin = New System.Windows.Forms.Label()
        Me.butRestore = New System.Windows.Forms.Button()
        Me.butForceClear = New System.Windows.Forms.Button()
        Me.butForceSet = New System.Windows.Forms.Button()
        Me.txtFadeRate = New System.Windows.Forms.TextBox()
        Me.txtFadeTime = New System.Windows.Forms.TextBox()
        Me.txtPowerOn = New System.Windows.Forms.TextBox()
        Me.txtSysFail = New System.Windows.Forms.TextBox()
        Me.txtMinLevel = New System.Windows.Forms.TextBox()
        Me.txtMaxLevel = New System.Windows.Forms.TextBox()
        Me.mnuPercent = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPercent1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPercent10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkPercent = New System.Windows.Forms.CheckBox()
        Me.lblSettings = New System.Windows.Forms.Label()
        Me.butReset = New System.Windows.Forms.Button()
        Me.lblFadeRate = New System.Windows.Forms.Label()
        Me.lblFadeTime = New System.Windows.Forms.Label()
        Me.lblPowerOn = New System.Windows.Forms.Label()
        Me.lblSysFail = New System.Windows.Forms.Label()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.tpControl = New System.Windows.Forms.TabPage()
        Me.rptOnStepUp = New RepeatButton.RepeatButton()
        Me.rptStepDnOff = New RepeatButton.RepeatButton()
        Me.rptStepUp = New RepeatButton.RepeatButton()
        Me.rptStepDn = New RepeatButton.RepeatButton()
        Me.rptUp = New RepeatButton.RepeatButton()
        Me.rptDown = New RepeatButton.RepeatButton()
        Me.txtArcLevel = New System.Windows.Forms.TextBox()
        Me.butArc = New System.Windows.Forms.Button()
        Me.lblControlArc = New System.Windows.Forms.Label()
        Me.butScene15 = New System.Windows.Forms.Button()
        Me.butScene14 = New System.Windows.Forms.Button()
        Me.butScene13 = New System.Windows.Forms.Button()
        Me.butScene12 = New System.Windows.Forms.Button()
        Me.butScene11 = New System.Windows.Forms.Button()
        Me.butScene10 = New System.Windows.Forms.Button()
        Me.butScene9 = New System.Windows.Forms.Button()
        Me.butScene8 = New System.Windows.Forms.Button()
        Me.butScene7 = New System.Windows.Forms.Button()
        Me.butScene6 = New System.Windows.Forms.Button()
        Me.butScene5 = New System.Windows.Forms.Button()
        Me.butScene4 = New System.Windows.Forms.Button()
        Me.butScene3 = New System.Windows.Forms.Button()
        Me.butScene2 = New System.Windows.Forms.Button()
        Me.butScene1 = New System.Windows.Forms.Button()
        Me.butScene0 = New System.Windows.Forms.Button()
        Me.butOff = New System.Windows.Forms.Button()
        Me.butRecallMin = New System.Windows.Forms.Button()
        Me.butRecallMax = New System.Windows.Forms.Button()
        Me.lblControlScene = New System.Windows.Forms.Label()
        Me.lblControl = New System.Windows.Forms.Label()
        Me.sldArc = New System.Windows.Forms.TrackBar()
        Me.tpExtended = New System.Windows.Forms.TabPage()
        Me.butAdvanced = New System.Windows.Forms.Button()
        Me.butExtendedClear = New System.Windows.Forms.Button()
        Me.lblExtendedCommands = New System.Windows.Forms.Label()
        Me.lblExtendedQueries = New System.Windows.Forms.Label()
        Me.butExtendedEdit = New System.Windows.Forms.Button()
        Me.butExtendedQuery = New System.Windows.Forms.Button()
        Me.cboExtendedQuery = New System.Windows.Forms.ComboBox()
        Me.butExtendedCmd = New System.Windows.Forms.Button()
        Me.cboExtendedCmd = New System.Windows.Forms.ComboBox()
        Me.lvwExtended = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.pbConfig = New System.Windows.Forms.ProgressBar()
        Me.lvwConfig = New System.Windows.Forms.ListView()
        Me.colCnfgAddress = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colCnfgType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colCnfgStatus = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblConfigureTitle = New System.Windows.Forms.Label()
        Me.wizAnalyzeEnhanced = New UtilityLibrary.Wizards.WizardPageBase()
        Me.tabConfigEnhanced = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmdStatus = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdGetProfile = New System.Windows.Forms.Button()
        Me.txtCurrentProfile = New System.Windows.Forms.TextBox()
        Me.cmdSetProfile4 = New System.Windows.Forms.Button()
        Me.cmdSetProfile3 = New System.Windows.Forms.Button()
        Me.cmdSetProfile2 = New System.Windows.Forms.Button()
        Me.cmdSetProfile1 = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.butReplaceEnhanced = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdConfigureOptionsEnhanced = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdSelectEnhanced = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdIdendifyEnhanced = New System.Windows.Forms.Button()
        Me.lvwConfigEnhanced = New System.Windows.Forms.ListView()
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader15 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader16 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader17 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader18 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuEnhancedMenu = New System.Windows.Forms.ContextMenu()
        Me.mnuControlE = New System.Windows.Forms.MenuItem()
        Me.mnuControlDisplayE = New System.Windows.Forms.MenuItem()
        Me.mnuDisplayDeviceTypeE = New System.Windows.Forms.MenuItem()
        Me.mnuControlIdentifyE = New System.Windows.Forms.MenuItem()
        Me.mnuEnhancedIdentifyOn = New System.Windows.Forms.MenuItem()
        Me.mnuEnhancedIdentifyOff = New System.Windows.Forms.MenuItem()
        Me.MenuItem18 = New System.Windows.Forms.MenuItem()
        Me.mnuControlPropertiesE = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.mnuProfile = New System.Windows.Forms.MenuItem()
        Me.mnuDisplayCurrentProfile = New System.Windows.Forms.MenuItem()
        Me.mnuSetProfile1 = New System.Windows.Forms.MenuItem()
        Me.mnuSetProfile2 = New System.Windows.Forms.MenuItem()
        Me.mnuSetProfile3 = New System.Windows.Forms.MenuItem()
        Me.mnuSetProfile4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.mnuConfigClear = New System.Windows.Forms.MenuItem()
        Me.mnuConfigLoad = New System.Windows.Forms.MenuItem()
        Me.mnuConfigMerge = New System.Windows.Forms.MenuItem()
        Me.mnuConfigSave = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuSetInhibit = New System.Windows.Forms.MenuItem()
        Me.mnuResetInhibit = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnuFactoryReset = New System.Windows.Forms.MenuItem()
        Me.mnuEnhancedDTR = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.mnuEnhancedControllerRunMode = New System.Windows.Forms.MenuItem()
        Me.mnuEnhancedControllerStopMode = New System.Windows.Forms.MenuItem()
        Me.mnuQuickConfigure = New System.Windows.Forms.MenuItem()
        Me.mnuQC_LastOn = New System.Windows.Forms.MenuItem()
        Me.mnuQC_AuxProfile = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.mnuDoubleSensor = New System.Windows.Forms.MenuItem()
        Me.mnuDoubleSwitch = New System.Windows.Forms.MenuItem()
        Me.mnuDoubleSensorSwitch = New System.Windows.Forms.MenuItem()
        Me.mnuClearLastOn = New System.Windows.Forms.MenuItem()
        Me.MenuItem16 = New System.Windows.Forms.MenuItem()
        Me.cmdCQ_AskPermission_Enabled = New System.Windows.Forms.MenuItem()
        Me.cmdCQ_AskPermission_Disable = New System.Windows.Forms.MenuItem()
        Me.butAnalyzeRefreshEnhanced = New System.Windows.Forms.Button()
        Me.pbScanEnhanced = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.wizFinal = New UtilityLibrary.Wizards.WizardFinalPage()
        Me.wizStatus = New UtilityLibrary.Wizards.WizardPageBase()
        Me.wizWiring = New UtilityLibrary.Wizards.WizardPageBase()
        Me.WizardFinalPage1 = New UtilityLibrary.Wizards.WizardFinalPage()
        Me.tmrCycle = New System.Windows.Forms.Timer(Me.components)
        Me.tmrScan = New System.Windows.Forms.Timer(Me.components)
        Me.tmrConfig = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrShortAddress = New System.Windows.Forms.Timer(Me.components)
        Me.tmrTarget = New System.Windows.Forms.Timer(Me.components)
        Me.tmrPorts = New System.Windows.Forms.Timer(Me.components)
        Me.tmrIdentify = New System.Windows.Forms.Timer(Me.components)
        Me.tmrWatchdog = New System.Windows.Forms.Timer(Me.components)
        Me.imlTarget = New System.Windows.Forms.ImageList(Me.components)
        Me.tmrPollSelect = New System.Windows.Forms.Timer(Me.components)
        Me.helpProvider = New System.Windows.Forms.HelpProvider()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.cmdCQ_AskPermission_Enabled_On = New System.Windows.Forms.MenuItem()
        Me.cmdCQ_AskPermission_Disabled_Off = New System.Windows.Forms.MenuItem()
        Me.wizPrerequisites.SuspendLayout()
        Me.wizCommunications.SuspendLayout()
        CType(Me.nudLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCycleRate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wizAnalyze.SuspendLayout()
        Me.tabAnalyze.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.wizAddressing.SuspendLayout()
        Me.pnlAddress.SuspendLayout()
        CType(Me.nudTarget, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wizConfigure.SuspendLayout()
        Me.tabConfig.SuspendLayout()
        Me.tpGroups.SuspendLayout()
        Me.grbGroups.SuspendLayout()
        Me.tpScenes.SuspendLayout()
        Me.grbScenes.SuspendLayout()
        Me.tpSettings.SuspendLayout()
        Me.mnuPercent.SuspendLayout()
        Me.tpControl.SuspendLayout()
        CType(Me.sldArc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpExtended.SuspendLayout()
        Me.wizAnalyzeEnhanced.SuspendLayout()
        Me.tabConfigEnhanced.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DaliWizard
        '
        Me.DaliWizard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DaliWizard.Location = New System.Drawing.Point(0, 0)
        Me.DaliWizard.MinimumSize = New System.Drawing.Size(300, 300)
        Me.DaliWizard.Name = "DaliWizard"
        Me.DaliWizard.PageIndex = 0
        Me.DaliWizard.Pages.AddRange(New UtilityLibrary.Wizards.WizardPageBase() {Me.wizWelcome, Me.wizPrerequisites, Me.wizCommunications, Me.wizAnalyze, Me.wizAddressing, Me.wizConfigure, Me.wizAnalyzeEnhanced, Me.wizFinal})
        Me.DaliWizard.ShowCancelConfirm = False
        Me.DaliWizard.Size = New System.Drawing.Size(792, 573)
        Me.DaliWizard.TabIndex = 0
        '
        'wizWelcome
        '
        Me.wizWelcome.BackColor = System.Drawing.Color.White
        Me.wizWelcome.Description = "Line1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Line2" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Line3" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Line4" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Line5" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Line6" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Line7" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Line8" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Line9" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Line10"
        Me.wizWelcome.Description2 = "some more description..."
        Me.wizWelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.wizWelcome.HelpAvailable = True
        Me.wizWelcome.ImageIndex = 0
        Me.wizWelcome.ImageList = Me.imlWizard
        Me.wizWelcome.Index = 0
        Me.wizWelcome.Name = "wizWelcome"
        Me.wizWelcome.Size = New System.Drawing.Size(792, 526)
        Me.wizWelcome.TabIndex = 0
        Me.wizWelcome.Title = "DALI Configuration Wizard"
        Me.wizWelcome.WizardPageParent = Me.DaliWizard
        '
        'imlWizard
        '
        Me.imlWizard.ImageStream = CType(resources.GetObject("imlWizard.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlWizard.TransparentColor = System.Drawing.Color.Transparent
        Me.imlWizard.Images.SetKeyName(0, "lamp_config_32.ico")
        Me.imlWizard.Images.SetKeyName(1, "")
        Me.imlWizard.Images.SetKeyName(2, "")
        Me.imlWizard.Images.SetKeyName(3, "")
        Me.imlWizard.Images.SetKeyName(4, "")
        Me.imlWizard.Images.SetKeyName(5, "dc_button_48.bmp")
        Me.imlWizard.Images.SetKeyName(6, "")
        Me.imlWizard.Images.SetKeyName(7, "")
        Me.imlWizard.Images.SetKeyName(8, "")
        Me.imlWizard.Images.SetKeyName(9, "")
        Me.imlWizard.Images.SetKeyName(10, "")
        Me.imlWizard.Images.SetKeyName(11, "")
        Me.imlWizard.Images.SetKeyName(12, "")
        '
        'wizPrerequisites
        '
        Me.wizPrerequisites.Controls.Add(Me.lblWarning)
        Me.wizPrerequisites.Controls.Add(Me.lblEquipmentTitle)
        Me.wizPrerequisites.Controls.Add(Me.lblEquipment)
        Me.wizPrerequisites.Controls.Add(Me.lblPrefaceTitle)
        Me.wizPrerequisites.Controls.Add(Me.lblPreface)
        Me.wizPrerequisites.Description = "Verify that all devices have been connected to the DALI line according to the DA" & _
            "LI Standard."
        Me.wizPrerequisites.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.wizPrerequisites.HelpAvailable = True
        Me.wizPrerequisites.ImageIndex = 2
        Me.wizPrerequisites.ImageList = Me.imlWizard
        Me.wizPrerequisites.Index = 1
        Me.wizPrerequisites.Name = "wizPrerequisites"
        Me.wizPrerequisites.Size = New System.Drawing.Size(776, 462)
        Me.wizPrerequisites.TabIndex = 0
        Me.wizPrerequisites.Title = "DALI Commissioning Prerequisites"
        Me.wizPrerequisites.WizardPageParent = Me.DaliWizard
        '
        'lblWarning
        '
        Me.lblWarning.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWarning.ForeColor = System.Drawing.Color.Red
        Me.lblWarning.Location = New System.Drawing.Point(40, 400)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(696, 40)
        Me.lblWarning.TabIndex = 4
        Me.lblWarning.Text = "WARNING: Power Supplies totalling 250mA"
        '
        'lblEquipmentTitle
        '
        Me.lblEquipmentTitle.AutoSize = True
        Me.lblEquipmentTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEquipmentTitle.Location = New System.Drawing.Point(40, 240)
        Me.lblEquipmentTitle.Name = "lblEquipmentTitle"
        Me.lblEquipmentTitle.Size = New System.Drawing.Size(190, 16)
        Me.lblEquipmentTitle.TabIndex = 2
        Me.lblEquipmentTitle.Text = "Commissioning Equipment"
        '
        'lblEquipment
        '
        Me.lblEquipment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEquipment.Location = New System.Drawing.Point(56, 272)
        Me.lblEquipment.Name = "lblEquipment"
        Me.lblEquipment.Size = New System.Drawing.Size(664, 120)
        Me.lblEquipment.TabIndex = 3
        Me.lblEquipment.Text = "You require the following equipment to commission a DALI line."
        '
        'lblPrefaceTitle
        '
        Me.lblPrefaceTitle.AutoSize = True
        Me.lblPrefaceTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrefaceTitle.Location = New System.Drawing.Point(40, 16)
        Me.lblPrefaceTitle.Name = "lblPrefaceTitle"
        Me.lblPrefaceTitle.Size = New System.Drawing.Size(192, 16)
        Me.lblPrefaceTitle.TabIndex = 0
        Me.lblPrefaceTitle.Text = "Commissioning a DALI line"
        '
        'lblPreface
        '
        Me.lblPreface.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPreface.Location = New System.Drawing.Point(56, 48)
        Me.lblPreface.Name = "lblPreface"
        Me.lblPreface.Size = New System.Drawing.Size(680, 184)
        Me.lblPreface.TabIndex = 1
        Me.lblPreface.Text = "Message about 64 devices, DALI Power Supplies to maximum 250mA in total on the lo" & _
            "op."
        '
        'wizCommunications
        '
        Me.wizCommunications.Controls.Add(Me.chkFilter)
        Me.wizCommunications.Controls.Add(Me.nudLevel)
        Me.wizCommunications.Controls.Add(Me.cmdEnhanced)
        Me.wizCommunications.Controls.Add(Me.lblFloor)
        Me.wizCommunications.Controls.Add(Me.lblCycleLevel)
        Me.wizCommunications.Controls.Add(Me.nudCycleRate)
        Me.wizCommunications.Controls.Add(Me.lblCycleRate)
        Me.wizCommunications.Controls.Add(Me.cboInterface)
        Me.wizCommunications.Controls.Add(Me.lblNetwork)
        Me.wizCommunications.Controls.Add(Me.optBusErrYes)
        Me.wizCommunications.Controls.Add(Me.optBusErrNo)
        Me.wizCommunications.Controls.Add(Me.lblBusError)
        Me.wizCommunications.Controls.Add(Me.butDisconnect)
        Me.wizCommunications.Controls.Add(Me.lblCycleTest)
        Me.wizCommunications.Controls.Add(Me.lblWiringTitle)
        Me.wizCommunications.Controls.Add(Me.lblInterfaceTitle)
        Me.wizCommunications.Controls.Add(Me.butCycleStop)
        Me.wizCommunications.Controls.Add(Me.butCycleStart)
        Me.wizCommunications.Controls.Add(Me.butConnect)
        Me.wizCommunications.Controls.Add(Me.lblCommInterface)
        Me.wizCommunications.Controls.Add(Me.lblLicensed)
        Me.wizCommunications.Controls.Add(Me.lblCommStatus)
        Me.wizCommunications.Controls.Add(Me.cboComPort)
        Me.wizCommunications.Controls.Add(Me.lblComport)
        Me.wizCommunications.Controls.Add(Me.lblComms)
        Me.wizCommunications.Controls.Add(Me.lblWiring)
        Me.wizCommunications.Controls.Add(Me.cboLoop)
        Me.wizCommunications.Controls.Add(Me.lblInterface)
        Me.wizCommunications.Description = "Check the connection between your computer, the DALI interface and control gear " & _
            "on the DALI line."
        Me.wizCommunications.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.wizCommunications.HelpAvailable = True
        Me.wizCommunications.ImageIndex = 1
        Me.wizCommunications.ImageList = Me.imlWizard
        Me.wizCommunications.Index = 2
        Me.wizCommunications.Name = "wizCommunications"
        Me.wizCommunications.Size = New System.Drawing.Size(776, 462)
        Me.wizCommunications.TabIndex = 0
        Me.wizCommunications.Title = "Communications Test"
        Me.wizCommunications.WizardPageParent = Me.DaliWizard
        '
        'chkFilter
        '
        Me.chkFilter.Location = New System.Drawing.Point(690, 100)
        Me.chkFilter.Name = "chkFilter"
        Me.chkFilter.Size = New System.Drawing.Size(22, 17)
        Me.chkFilter.TabIndex = 7
        Me.chkFilter.UseVisualStyleBackColor = True
        '
        'nudLevel
        '
        Me.nudLevel.Enabled = False
        Me.nudLevel.Location = New System.Drawing.Point(628, 97)
        Me.nudLevel.Maximum = New Decimal(New Integer() {235, 0, 0, 0})
        Me.nudLevel.Minimum = New Decimal(New Integer() {20, 0, 0, -2147483648})
        Me.nudLevel.Name = "nudLevel"
        Me.nudLevel.Size = New System.Drawing.Size(56, 22)
        Me.nudLevel.TabIndex = 6
        '
        'cmdEnhanced
        '
        Me.cmdEnhanced.Enabled = False
        Me.cmdEnhanced.Location = New System.Drawing.Point(528, 193)
        Me.cmdEnhanced.Name = "cmdEnhanced"
        Me.cmdEnhanced.Size = New System.Drawing.Size(104, 23)
        Me.cmdEnhanced.TabIndex = 10
        Me.cmdEnhanced.Text = "Enhanced"
        Me.cmdEnhanced.UseVisualStyleBackColor = True
        Me.cmdEnhanced.Visible = False
        '
        'lblFloor
        '
        Me.lblFloor.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblFloor.Location = New System.Drawing.Point(526, 96)
        Me.lblFloor.Name = "lblFloor"
        Me.lblFloor.Size = New System.Drawing.Size(96, 24)
        Me.lblFloor.TabIndex = 4
        Me.lblFloor.Text = "Filter by level:"
        Me.lblFloor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCycleLevel
        '
        Me.lblCycleLevel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCycleLevel.Location = New System.Drawing.Point(528, 384)
        Me.lblCycleLevel.Name = "lblCycleLevel"
        Me.lblCycleLevel.Size = New System.Drawing.Size(56, 24)
        Me.lblCycleLevel.TabIndex = 22
        Me.lblCycleLevel.Text = "MAX"
        Me.lblCycleLevel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'nudCycleRate
        '
        Me.nudCycleRate.Location = New System.Drawing.Point(632, 386)
        Me.nudCycleRate.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudCycleRate.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudCycleRate.Name = "nudCycleRate"
        Me.nudCycleRate.ReadOnly = True
        Me.nudCycleRate.Size = New System.Drawing.Size(40, 22)
        Me.nudCycleRate.TabIndex = 24
        Me.nudCycleRate.TabStop = False
        Me.nudCycleRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudCycleRate.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'lblCycleRate
        '
        Me.lblCycleRate.Location = New System.Drawing.Point(592, 384)
        Me.lblCycleRate.Name = "lblCycleRate"
        Me.lblCycleRate.Size = New System.Drawing.Size(40, 24)
        Me.lblCycleRate.TabIndex = 23
        Me.lblCycleRate.Text = "Rate:"
        Me.lblCycleRate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboInterface
        '
        Me.cboInterface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboInterface.Location = New System.Drawing.Point(328, 96)
        Me.cboInterface.Name = "cboInterface"
        Me.cboInterface.Size = New System.Drawing.Size(192, 21)
        Me.cboInterface.TabIndex = 3
        '
        'lblNetwork
        '
        Me.lblNetwork.Location = New System.Drawing.Point(56, 95)
        Me.lblNetwork.Name = "lblNetwork"
        Me.lblNetwork.Size = New System.Drawing.Size(264, 24)
        Me.lblNetwork.TabIndex = 2
        Me.lblNetwork.Text = "Computer Interface:"
        Me.lblNetwork.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optBusErrYes
        '
        Me.optBusErrYes.Appearance = System.Windows.Forms.Appearance.Button
        Me.optBusErrYes.Location = New System.Drawing.Point(432, 352)
        Me.optBusErrYes.Name = "optBusErrYes"
        Me.optBusErrYes.Size = New System.Drawing.Size(88, 24)
        Me.optBusErrYes.TabIndex = 12
        Me.optBusErrYes.Text = "Yes"
        Me.optBusErrYes.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'optBusErrNo
        '
        Me.optBusErrNo.Appearance = System.Windows.Forms.Appearance.Button
        Me.optBusErrNo.Location = New System.Drawing.Point(328, 352)
        Me.optBusErrNo.Name = "optBusErrNo"
        Me.optBusErrNo.Size = New System.Drawing.Size(88, 24)
        Me.optBusErrNo.TabIndex = 11
        Me.optBusErrNo.Text = "No"
        Me.optBusErrNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBusError
        '
        Me.lblBusError.Location = New System.Drawing.Point(32, 352)
        Me.lblBusError.Name = "lblBusError"
        Me.lblBusError.Size = New System.Drawing.Size(288, 24)
        Me.lblBusError.TabIndex = 16
        Me.lblBusError.Text = "Does the DALI line have an Error?"
        Me.lblBusError.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'butDisconnect
        '
        Me.butDisconnect.Enabled = False
        Me.butDisconnect.Location = New System.Drawing.Point(528, 160)
        Me.butDisconnect.Name = "butDisconnect"
        Me.butDisconnect.Size = New System.Drawing.Size(104, 24)
        Me.butDisconnect.TabIndex = 9
        Me.butDisconnect.Text = "Disconnect"
        '
        'lblCycleTest
        '
        Me.lblCycleTest.Location = New System.Drawing.Point(64, 384)
        Me.lblCycleTest.Name = "lblCycleTest"
        Me.lblCycleTest.Size = New System.Drawing.Size(256, 24)
        Me.lblCycleTest.TabIndex = 19
        Me.lblCycleTest.Text = "Cycle Test:"
        Me.lblCycleTest.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWiringTitle
        '
        Me.lblWiringTitle.AutoSize = True
        Me.lblWiringTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWiringTitle.Location = New System.Drawing.Point(40, 232)
        Me.lblWiringTitle.Name = "lblWiringTitle"
        Me.lblWiringTitle.Size = New System.Drawing.Size(124, 16)
        Me.lblWiringTitle.TabIndex = 14
        Me.lblWiringTitle.Text = "DALI Wiring Test"
        '
        'lblInterfaceTitle
        '
        Me.lblInterfaceTitle.AutoSize = True
        Me.lblInterfaceTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInterfaceTitle.Location = New System.Drawing.Point(40, 16)
        Me.lblInterfaceTitle.Name = "lblInterfaceTitle"
        Me.lblInterfaceTitle.Size = New System.Drawing.Size(140, 16)
        Me.lblInterfaceTitle.TabIndex = 0
        Me.lblInterfaceTitle.Text = "DALI Interface Test"
        '
        'butCycleStop
        '
        Me.butCycleStop.Enabled = False
        Me.butCycleStop.Location = New System.Drawing.Point(432, 384)
        Me.butCycleStop.Name = "butCycleStop"
        Me.butCycleStop.Size = New System.Drawing.Size(88, 24)
        Me.butCycleStop.TabIndex = 14
        Me.butCycleStop.Text = "Stop"
        '
        'butCycleStart
        '
        Me.butCycleStart.Enabled = False
        Me.butCycleStart.Location = New System.Drawing.Point(328, 384)
        Me.butCycleStart.Name = "butCycleStart"
        Me.butCycleStart.Size = New System.Drawing.Size(88, 24)
        Me.butCycleStart.TabIndex = 13
        Me.butCycleStart.Text = "Start"
        '
        'butConnect
        '
        Me.butConnect.Enabled = False
        Me.butConnect.Location = New System.Drawing.Point(528, 128)
        Me.butConnect.Name = "butConnect"
        Me.butConnect.Size = New System.Drawing.Size(104, 24)
        Me.butConnect.TabIndex = 8
        Me.butConnect.Text = "Connect"
        '
        'lblCommInterface
        '
        Me.lblCommInterface.Location = New System.Drawing.Point(56, 159)
        Me.lblCommInterface.Name = "lblCommInterface"
        Me.lblCommInterface.Size = New System.Drawing.Size(264, 24)
        Me.lblCommInterface.TabIndex = 9
        Me.lblCommInterface.Text = "DALI Interface:"
        Me.lblCommInterface.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLicensed
        '
        Me.lblLicensed.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLicensed.Location = New System.Drawing.Point(328, 192)
        Me.lblLicensed.Name = "lblLicensed"
        Me.lblLicensed.Size = New System.Drawing.Size(192, 24)
        Me.lblLicensed.TabIndex = 13
        Me.lblLicensed.Text = "Disconnected"
        Me.lblLicensed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCommStatus
        '
        Me.lblCommStatus.Location = New System.Drawing.Point(56, 191)
        Me.lblCommStatus.Name = "lblCommStatus"
        Me.lblCommStatus.Size = New System.Drawing.Size(264, 24)
        Me.lblCommStatus.TabIndex = 12
        Me.lblCommStatus.Text = "Status:"
        Me.lblCommStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboComPort
        '
        Me.cboComPort.Location = New System.Drawing.Point(328, 128)
        Me.cboComPort.Name = "cboComPort"
        Me.cboComPort.Size = New System.Drawing.Size(192, 21)
        Me.cboComPort.Sorted = True
        Me.cboComPort.TabIndex = 4
        '
        'lblComport
        '
        Me.lblComport.Location = New System.Drawing.Point(56, 127)
        Me.lblComport.Name = "lblComport"
        Me.lblComport.Size = New System.Drawing.Size(264, 24)
        Me.lblComport.TabIndex = 6
        Me.lblComport.Text = "Controller Address:"
        Me.lblComport.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblComms
        '
        Me.lblComms.Location = New System.Drawing.Point(56, 40)
        Me.lblComms.Name = "lblComms"
        Me.lblComms.Size = New System.Drawing.Size(656, 56)
        Me.lblComms.TabIndex = 1
        Me.lblComms.Text = "Connect the DALI interface to the computer. "
        '
        'lblWiring
        '
        Me.lblWiring.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWiring.Location = New System.Drawing.Point(56, 256)
        Me.lblWiring.Name = "lblWiring"
        Me.lblWiring.Size = New System.Drawing.Size(688, 95)
        Me.lblWiring.TabIndex = 15
        Me.lblWiring.Text = "Connect the DALI interface to the DALI line. "
        '
        'cboLoop
        '
        Me.cboLoop.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLoop.Location = New System.Drawing.Point(328, 160)
        Me.cboLoop.Name = "cboLoop"
        Me.cboLoop.Size = New System.Drawing.Size(192, 21)
        Me.cboLoop.TabIndex = 5
        Me.cboLoop.Visible = False
        '
        'lblInterface
        '
        Me.lblInterface.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblInterface.Location = New System.Drawing.Point(328, 160)
        Me.lblInterface.Name = "lblInterface"
        Me.lblInterface.Size = New System.Drawing.Size(192, 24)
        Me.lblInterface.TabIndex = 8
        Me.lblInterface.Text = "None"
        Me.lblInterface.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'wizAnalyze
        '
        Me.wizAnalyze.Controls.Add(Me.tabAnalyze)
        Me.wizAnalyze.Controls.Add(Me.butAnalyzeRefresh)
        Me.wizAnalyze.Controls.Add(Me.pbScan)
        Me.wizAnalyze.Controls.Add(Me.butReplace)
        Me.wizAnalyze.Controls.Add(Me.butAddress)
        Me.wizAnalyze.Controls.Add(Me.butClearAddresses)
        Me.wizAnalyze.Controls.Add(Me.butFindNew)
        Me.wizAnalyze.Controls.Add(Me.lblDevicesTitle)
        Me.wizAnalyze.Controls.Add(Me.butScan)
        Me.wizAnalyze.Description = "Search the DALI line for control gear including ballasts, emergency lights, trans" & _
            "formers, drivers, dimmers, relay modules etc."
        Me.wizAnalyze.HelpAvailable = True
        Me.wizAnalyze.ImageIndex = 3
        Me.wizAnalyze.ImageList = Me.imlWizard
        Me.wizAnalyze.Index = 4
        Me.wizAnalyze.Name = "wizAnalyze"
        Me.wizAnalyze.Size = New System.Drawing.Size(776, 462)
        Me.wizAnalyze.TabIndex = 0
        Me.wizAnalyze.Title = "Analyze and Address ECGs and ECDs on the DALI line"
        Me.wizAnalyze.WizardPageParent = Me.DaliWizard
        '
        'tabAnalyze
        '
        Me.tabAnalyze.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabAnalyze.Controls.Add(Me.TabPage1)
        Me.tabAnalyze.Controls.Add(Me.TabPage2)
        Me.tabAnalyze.Location = New System.Drawing.Point(56, 40)
        Me.tabAnalyze.Name = "tabAnalyze"
        Me.tabAnalyze.SelectedIndex = 0
        Me.tabAnalyze.Size = New System.Drawing.Size(664, 381)
        Me.tabAnalyze.TabIndex = 9
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lvwDevices)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(656, 355)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Electronic Control Gear"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lvwDevices
        '
        Me.lvwDevices.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colAddress, Me.colDeviceType, Me.colVersion, Me.colStatus})
        Me.lvwDevices.ContextMenu = Me.mnuControl
        Me.lvwDevices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwDevices.FullRowSelect = True
        Me.lvwDevices.HideSelection = False
        Me.lvwDevices.Location = New System.Drawing.Point(3, 3)
        Me.lvwDevices.Name = "lvwDevices"
        Me.lvwDevices.Size = New System.Drawing.Size(650, 349)
        Me.lvwDevices.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwDevices.TabIndex = 6
        Me.lvwDevices.UseCompatibleStateImageBehavior = False
        Me.lvwDevices.View = System.Windows.Forms.View.Details
        '
        'colAddress
        '
        Me.colAddress.Text = "Address"
        Me.colAddress.Width = 53
        '
        'colDeviceType
        '
        Me.colDeviceType.Text = "Device Type"
        Me.colDeviceType.Width = 195
        '
        'colVersion
        '
        Me.colVersion.Text = "Version"
        '
        'colStatus
        '
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 317
        '
        'mnuControl
        '
        Me.mnuControl.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuControlAllOn, Me.mnuControllAllOnMin, Me.mnuControlAllOff, Me.mnuControlON, Me.mnuControlOnMin, Me.mnuControlOFF, Me.mnuControlBreak, Me.mnuControlFastScan, Me.mnuControlDisplay, Me.mnuControlIdentify, Me.mnuControlBreak2, Me.mnuControlProperties, Me.mnuControlBreak3, Me.mnuControlRefreshSelection, Me.mnuControlRefresh, Me.MenuItem4, Me.mnuECGLoad, Me.mnuECGSave, Me.MenuItem5, Me.MenuItem11})
        '
        'mnuControlAllOn
        '
        Me.mnuControlAllOn.Index = 0
        Me.mnuControlAllOn.Tag = "5"
        Me.mnuControlAllOn.Text = "All ON to Maximum"
        '
        'mnuControllAllOnMin
        '
        Me.mnuControllAllOnMin.Index = 1
        Me.mnuControllAllOnMin.Tag = "6"
        Me.mnuControllAllOnMin.Text = "All ON to Minimum"
        '
        'mnuControlAllOff
        '
        Me.mnuControlAllOff.Index = 2
        Me.mnuControlAllOff.Tag = "0"
        Me.mnuControlAllOff.Text = "All OFF"
        '
        'mnuControlON
        '
        Me.mnuControlON.Index = 3
        Me.mnuControlON.Tag = "5"
        Me.mnuControlON.Text = "ON to Maximum"
        '
        'mnuControlOnMin
        '
        Me.mnuControlOnMin.Index = 4
        Me.mnuControlOnMin.Tag = "6"
        Me.mnuControlOnMin.Text = "ON to Minimum"
        '
        'mnuControlOFF
        '
        Me.mnuControlOFF.Index = 5
        Me.mnuControlOFF.Tag = "0"
        Me.mnuControlOFF.Text = "OFF"
        '
        'mnuControlBreak
        '
        Me.mnuControlBreak.Index = 6
        Me.mnuControlBreak.Text = "-"
        '
        'mnuControlFastScan
        '
        Me.mnuControlFastScan.Index = 7
        Me.mnuControlFastScan.Text = "Use Fast Scan"
        '
        'mnuControlDisplay
        '
        Me.mnuControlDisplay.Index = 8
        Me.mnuControlDisplay.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDisplayNone, Me.mnuDisplayDeviceType, Me.mnuDisplayGroup})
        Me.mnuControlDisplay.Text = "Display by"
        '
        'mnuDisplayNone
        '
        Me.mnuDisplayNone.Checked = True
        Me.mnuDisplayNone.Index = 0
        Me.mnuDisplayNone.RadioCheck = True
        Me.mnuDisplayNone.Text = "None"
        '
        'mnuDisplayDeviceType
        '
        Me.mnuDisplayDeviceType.Index = 1
        Me.mnuDisplayDeviceType.RadioCheck = True
        Me.mnuDisplayDeviceType.Text = "Device Type"
        '
        'mnuDisplayGroup
        '
        Me.mnuDisplayGroup.Index = 2
        Me.mnuDisplayGroup.RadioCheck = True
        Me.mnuDisplayGroup.Text = "Group"
        '
        'mnuControlIdentify
        '
        Me.mnuControlIdentify.Index = 9
        Me.mnuControlIdentify.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuIdentifyNone, Me.mnuIdentifyMaxOff, Me.mnuIdentifyMaxMin, Me.mnuIdentifyMinMax, Me.mnuIdentifyFlash})
        Me.mnuControlIdentify.Text = "Identification"
        '
        'mnuIdentifyNone
        '
        Me.mnuIdentifyNone.Checked = True
        Me.mnuIdentifyNone.DefaultItem = True
        Me.mnuIdentifyNone.Index = 0
        Me.mnuIdentifyNone.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.mnuIdentifyNone.RadioCheck = True
        Me.mnuIdentifyNone.Text = "None"
        '
        'mnuIdentifyMaxOff
        '
        Me.mnuIdentifyMaxOff.Index = 1
        Me.mnuIdentifyMaxOff.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.mnuIdentifyMaxOff.RadioCheck = True
        Me.mnuIdentifyMaxOff.Text = "Maximum / [Off]"
        '
        'mnuIdentifyMaxMin
        '
        Me.mnuIdentifyMaxMin.Index = 2
        Me.mnuIdentifyMaxMin.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.mnuIdentifyMaxMin.RadioCheck = True
        Me.mnuIdentifyMaxMin.Text = "Maximum / [Minimum]"
        '
        'mnuIdentifyMinMax
        '
        Me.mnuIdentifyMinMax.Index = 3
        Me.mnuIdentifyMinMax.Text = "Minimum / [Maximum]"
        '
        'mnuIdentifyFlash
        '
        Me.mnuIdentifyFlash.Index = 4
        Me.mnuIdentifyFlash.Text = "Flash/[Off]"
        '
        'mnuControlBreak2
        '
        Me.mnuControlBreak2.Index = 10
        Me.mnuControlBreak2.Text = "-"
        '
        'mnuControlProperties
        '
        Me.mnuControlProperties.Index = 11
        Me.mnuControlProperties.Text = "Properties"
        '
        'mnuControlBreak3
        '
        Me.mnuControlBreak3.Index = 12
        Me.mnuControlBreak3.Text = "-"
        '
        'mnuControlRefreshSelection
        '
        Me.mnuControlRefreshSelection.Index = 13
        Me.mnuControlRefreshSelection.Text = "Refresh Selection"
        '
        'mnuControlRefresh
        '
        Me.mnuControlRefresh.Index = 14
        Me.mnuControlRefresh.Text = "Refresh All"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 15
        Me.MenuItem4.Text = "-"
        '
        'mnuECGLoad
        '
        Me.mnuECGLoad.Index = 16
        Me.mnuECGLoad.Text = "Load..."
        '
        'mnuECGSave
        '
        Me.mnuECGSave.Index = 17
        Me.mnuECGSave.Text = "Save..."
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 18
        Me.MenuItem5.Text = "-"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 19
        Me.MenuItem11.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuControllerRunMode, Me.mnuControllerStopMode})
        Me.MenuItem11.Text = "Controller"
        '
        'mnuControllerRunMode
        '
        Me.mnuControllerRunMode.Index = 0
        Me.mnuControllerRunMode.Text = "Run Mode"
        '
        'mnuControllerStopMode
        '
        Me.mnuControllerStopMode.Index = 1
        Me.mnuControllerStopMode.Text = "Stop Mode"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lvwDevicesEnhanced)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(656, 355)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Electronic Control Devices"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lvwDevicesEnhanced
        '
        Me.lvwDevicesEnhanced.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13, Me.ColumnHeader14})
        Me.lvwDevicesEnhanced.ContextMenu = Me.mnuEnhancedAnalyze
        Me.lvwDevicesEnhanced.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwDevicesEnhanced.FullRowSelect = True
        Me.lvwDevicesEnhanced.HideSelection = False
        Me.lvwDevicesEnhanced.Location = New System.Drawing.Point(3, 3)
        Me.lvwDevicesEnhanced.Name = "lvwDevicesEnhanced"
        Me.lvwDevicesEnhanced.Size = New System.Drawing.Size(650, 349)
        Me.lvwDevicesEnhanced.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwDevicesEnhanced.TabIndex = 17
        Me.lvwDevicesEnhanced.UseCompatibleStateImageBehavior = False
        Me.lvwDevicesEnhanced.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Address"
        Me.ColumnHeader3.Width = 53
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Device Type"
        Me.ColumnHeader4.Width = 195
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Version"
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Status"
        Me.ColumnHeader6.Width = 84
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "T1"
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "T2"
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "T3"
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "T4"
        '
        'mnuEnhancedAnalyze
        '
        Me.mnuEnhancedAnalyze.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDisplayByE, Me.mnuIdentifyE, Me.MenuItem21, Me.mnuClearEnhanced, Me.mnuLoadEnhanced, Me.mnuMergeEnhanced, Me.mnuSaveEnhance, Me.MenuItem10, Me.MenuItem6, Me.MenuItem7, Me.mnuAEVerify, Me.MenuItem12, Me.MenuItem13})
        '
        'mnuDisplayByE
        '
        Me.mnuDisplayByE.Index = 0
        Me.mnuDisplayByE.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.munEADisplayByNone, Me.mnuAEDisplayByType})
        Me.mnuDisplayByE.Text = "Display by"
        '
        'munEADisplayByNone
        '
        Me.munEADisplayByNone.Checked = True
        Me.munEADisplayByNone.Index = 0
        Me.munEADisplayByNone.RadioCheck = True
        Me.munEADisplayByNone.Text = "None"
        '
        'mnuAEDisplayByType
        '
        Me.mnuAEDisplayByType.Index = 1
        Me.mnuAEDisplayByType.RadioCheck = True
        Me.mnuAEDisplayByType.Text = "Device Type"
        '
        'mnuIdentifyE
        '
        Me.mnuIdentifyE.Index = 1
        Me.mnuIdentifyE.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAEIdentifyDisabled, Me.mnuAEIdentifyEnabled, Me.MenuItem9, Me.mnuAEIdentifyPhysical})
        Me.mnuIdentifyE.Text = "Identification"
        '
        'mnuAEIdentifyDisabled
        '
        Me.mnuAEIdentifyDisabled.Index = 0
        Me.mnuAEIdentifyDisabled.Text = "Disabled"
        '
        'mnuAEIdentifyEnabled
        '
        Me.mnuAEIdentifyEnabled.Index = 1
        Me.mnuAEIdentifyEnabled.Text = "Enabled"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 2
        Me.MenuItem9.Text = "-"
        '
        'mnuAEIdentifyPhysical
        '
        Me.mnuAEIdentifyPhysical.Index = 3
        Me.mnuAEIdentifyPhysical.Text = "Physical"
        '
        'MenuItem21
        '
        Me.MenuItem21.Index = 2
        Me.MenuItem21.Text = "-"
        '
        'mnuClearEnhanced
        '
        Me.mnuClearEnhanced.Index = 3
        Me.mnuClearEnhanced.Text = "Clear File..."
        '
        'mnuLoadEnhanced
        '
        Me.mnuLoadEnhanced.Index = 4
        Me.mnuLoadEnhanced.Text = "Load..."
        '
        'mnuMergeEnhanced
        '
        Me.mnuMergeEnhanced.Index = 5
        Me.mnuMergeEnhanced.Text = "Merge..."
        '
        'mnuSaveEnhance
        '
        Me.mnuSaveEnhance.Index = 6
        Me.mnuSaveEnhance.Text = "Save..."
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 7
        Me.MenuItem10.Text = "-"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 8
        Me.MenuItem6.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEADeviceAdd, Me.mnuEADeviceDelete})
        Me.MenuItem6.Text = "Devices"
        '
        'mnuEADeviceAdd
        '
        Me.mnuEADeviceAdd.Index = 0
        Me.mnuEADeviceAdd.Text = "Add new"
        '
        'mnuEADeviceDelete
        '
        Me.mnuEADeviceDelete.Index = 1
        Me.mnuEADeviceDelete.Text = "Delete"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 9
        Me.MenuItem7.Text = "-"
        '
        'mnuAEVerify
        '
        Me.mnuAEVerify.Index = 10
        Me.mnuAEVerify.Text = "Verify"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 11
        Me.MenuItem12.Text = "-"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 12
        Me.MenuItem13.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuControllerRunModeE, Me.mnuControllerStopModeE})
        Me.MenuItem13.Text = "Controller"
        '
        'mnuControllerRunModeE
        '
        Me.mnuControllerRunModeE.Index = 0
        Me.mnuControllerRunModeE.Text = "Run Mode"
        '
        'mnuControllerStopModeE
        '
        Me.mnuControllerStopModeE.Index = 1
        Me.mnuControllerStopModeE.Text = "Stop Mode"
        '
        'butAnalyzeRefresh
        '
        Me.butAnalyzeRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butAnalyzeRefresh.Enabled = False
        Me.butAnalyzeRefresh.Location = New System.Drawing.Point(660, 425)
        Me.butAnalyzeRefresh.Name = "butAnalyzeRefresh"
        Me.butAnalyzeRefresh.Size = New System.Drawing.Size(60, 25)
        Me.butAnalyzeRefresh.TabIndex = 8
        Me.butAnalyzeRefresh.Text = "Refresh"
        Me.butAnalyzeRefresh.UseVisualStyleBackColor = True
        '
        'pbScan
        '
        Me.pbScan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbScan.Location = New System.Drawing.Point(56, 427)
        Me.pbScan.Maximum = 64
        Me.pbScan.Name = "pbScan"
        Me.pbScan.Size = New System.Drawing.Size(605, 20)
        Me.pbScan.Step = 8
        Me.pbScan.TabIndex = 7
        '
        'butReplace
        '
        Me.butReplace.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butReplace.Location = New System.Drawing.Point(552, 16)
        Me.butReplace.Name = "butReplace"
        Me.butReplace.Size = New System.Drawing.Size(80, 24)
        Me.butReplace.TabIndex = 4
        Me.butReplace.Text = "Replace..."
        Me.ToolTips.SetToolTip(Me.butReplace, "Replace a faulty device and restore it's settings")
        '
        'butAddress
        '
        Me.butAddress.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butAddress.Location = New System.Drawing.Point(472, 16)
        Me.butAddress.Name = "butAddress"
        Me.butAddress.Size = New System.Drawing.Size(80, 24)
        Me.butAddress.TabIndex = 3
        Me.butAddress.Text = "Change..."
        Me.ToolTips.SetToolTip(Me.butAddress, "Change the address of a device")
        '
        'butClearAddresses
        '
        Me.butClearAddresses.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butClearAddresses.Location = New System.Drawing.Point(640, 16)
        Me.butClearAddresses.Name = "butClearAddresses"
        Me.butClearAddresses.Size = New System.Drawing.Size(80, 24)
        Me.butClearAddresses.TabIndex = 5
        Me.butClearAddresses.TabStop = False
        Me.butClearAddresses.Text = "Clear..."
        Me.ToolTips.SetToolTip(Me.butClearAddresses, "Remove addresses from DALI devices")
        '
        'butFindNew
        '
        Me.butFindNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butFindNew.Location = New System.Drawing.Point(392, 16)
        Me.butFindNew.Name = "butFindNew"
        Me.butFindNew.Size = New System.Drawing.Size(80, 24)
        Me.butFindNew.TabIndex = 2
        Me.butFindNew.Text = "Find New..."
        Me.ToolTips.SetToolTip(Me.butFindNew, "Install new unaddressed devices")
        '
        'lblDevicesTitle
        '
        Me.lblDevicesTitle.AutoSize = True
        Me.lblDevicesTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDevicesTitle.Location = New System.Drawing.Point(40, 16)
        Me.lblDevicesTitle.Name = "lblDevicesTitle"
        Me.lblDevicesTitle.Size = New System.Drawing.Size(171, 16)
        Me.lblDevicesTitle.TabIndex = 0
        Me.lblDevicesTitle.Text = "DALI Control Equipment"
        '
        'butScan
        '
        Me.butScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butScan.Location = New System.Drawing.Point(312, 16)
        Me.butScan.Name = "butScan"
        Me.butScan.Size = New System.Drawing.Size(80, 24)
        Me.butScan.TabIndex = 1
        Me.butScan.Text = "Analyze..."
        Me.ToolTips.SetToolTip(Me.butScan, "Search for addressed devices on the DALI line")
        '
        'wizAddressing
        '
        Me.wizAddressing.Controls.Add(Me.lblSort)
        Me.wizAddressing.Controls.Add(Me.lblSortTitle)
        Me.wizAddressing.Controls.Add(Me.pnlAddress)
        Me.wizAddressing.Description = "Organize the addresses of the DALI control gear."
        Me.wizAddressing.HelpAvailable = True
        Me.wizAddressing.ImageIndex = 4
        Me.wizAddressing.ImageList = Me.imlWizard
        Me.wizAddressing.Index = 5
        Me.wizAddressing.Name = "wizAddressing"
        Me.wizAddressing.Size = New System.Drawing.Size(776, 462)
        Me.wizAddressing.TabIndex = 0
        Me.wizAddressing.Title = "Addressing"
        Me.wizAddressing.WizardPageParent = Me.DaliWizard
        '
        'lblSort
        '
        Me.lblSort.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSort.Location = New System.Drawing.Point(60, 40)
        Me.lblSort.Name = "lblSort"
        Me.lblSort.Size = New System.Drawing.Size(656, 167)
        Me.lblSort.TabIndex = 7
        Me.lblSort.Text = "Organize the DALI devices into a sensible order."
        '
        'lblSortTitle
        '
        Me.lblSortTitle.AutoSize = True
        Me.lblSortTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSortTitle.Location = New System.Drawing.Point(40, 16)
        Me.lblSortTitle.Name = "lblSortTitle"
        Me.lblSortTitle.Size = New System.Drawing.Size(132, 16)
        Me.lblSortTitle.TabIndex = 6
        Me.lblSortTitle.Text = "DALI Organization"
        '
        'pnlAddress
        '
        Me.pnlAddress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlAddress.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlAddress.Controls.Add(Me.optFF)
        Me.pnlAddress.Controls.Add(Me.optFwd)
        Me.pnlAddress.Controls.Add(Me.optStop)
        Me.pnlAddress.Controls.Add(Me.optRev)
        Me.pnlAddress.Controls.Add(Me.optFR)
        Me.pnlAddress.Controls.Add(Me.butFindSerialNum)
        Me.pnlAddress.Controls.Add(Me.txtSerialNum)
        Me.pnlAddress.Controls.Add(Me.lblSerialNum)
        Me.pnlAddress.Controls.Add(Me.nudTarget)
        Me.pnlAddress.Controls.Add(Me.txtTotal)
        Me.pnlAddress.Controls.Add(Me.lblTotalAddresses)
        Me.pnlAddress.Controls.Add(Me.txtSwap)
        Me.pnlAddress.Controls.Add(Me.butSetAddress)
        Me.pnlAddress.Controls.Add(Me.butTargetFR)
        Me.pnlAddress.Controls.Add(Me.butTargetFF)
        Me.pnlAddress.Controls.Add(Me.butTargetFwd)
        Me.pnlAddress.Controls.Add(Me.butTargetStop)
        Me.pnlAddress.Controls.Add(Me.lblCurrentAddress)
        Me.pnlAddress.Controls.Add(Me.butTargetRev)
        Me.pnlAddress.Controls.Add(Me.lblTargetAddress)
        Me.pnlAddress.Location = New System.Drawing.Point(128, 215)
        Me.pnlAddress.Name = "pnlAddress"
        Me.pnlAddress.Size = New System.Drawing.Size(521, 208)
        Me.pnlAddress.TabIndex = 1
        '
        'optFF
        '
        Me.optFF.Appearance = System.Windows.Forms.Appearance.Button
        Me.optFF.Location = New System.Drawing.Point(368, 105)
        Me.optFF.Name = "optFF"
        Me.optFF.Size = New System.Drawing.Size(48, 48)
        Me.optFF.TabIndex = 19
        Me.optFF.Tag = "2"
        Me.optFF.Text = ">>"
        Me.optFF.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTips.SetToolTip(Me.optFF, "CYCLE FORWARD")
        Me.optFF.UseVisualStyleBackColor = True
        '
        'optFwd
        '
        Me.optFwd.Appearance = System.Windows.Forms.Appearance.Button
        Me.optFwd.Location = New System.Drawing.Point(304, 105)
        Me.optFwd.Name = "optFwd"
        Me.optFwd.Size = New System.Drawing.Size(48, 48)
        Me.optFwd.TabIndex = 18
        Me.optFwd.Tag = "1"
        Me.optFwd.Text = ">"
        Me.optFwd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTips.SetToolTip(Me.optFwd, "FORWARD ONE ADDRESS")
        Me.optFwd.UseVisualStyleBackColor = True
        '
        'optStop
        '
        Me.optStop.Appearance = System.Windows.Forms.Appearance.Button
        Me.optStop.BackgroundImage = CType(resources.GetObject("optStop.BackgroundImage"), System.Drawing.Image)
        Me.optStop.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.optStop.Checked = True
        Me.optStop.ImageKey = "(none)"
        Me.optStop.Location = New System.Drawing.Point(240, 105)
        Me.optStop.Name = "optStop"
        Me.optStop.Size = New System.Drawing.Size(48, 48)
        Me.optStop.TabIndex = 17
        Me.optStop.TabStop = True
        Me.optStop.Tag = "0"
        Me.optStop.Text = "_"
        Me.optStop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTips.SetToolTip(Me.optStop, "STOP")
        Me.optStop.UseVisualStyleBackColor = True
        '
        'optRev
        '
        Me.optRev.Appearance = System.Windows.Forms.Appearance.Button
        Me.optRev.Location = New System.Drawing.Point(176, 105)
        Me.optRev.Name = "optRev"
        Me.optRev.Size = New System.Drawing.Size(48, 48)
        Me.optRev.TabIndex = 16
        Me.optRev.Tag = "-1"
        Me.optRev.Text = "<"
        Me.optRev.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTips.SetToolTip(Me.optRev, "BACK ONE ADDRESS")
        Me.optRev.UseVisualStyleBackColor = True
        '
        'optFR
        '
        Me.optFR.Appearance = System.Windows.Forms.Appearance.Button
        Me.optFR.Location = New System.Drawing.Point(112, 105)
        Me.optFR.Name = "optFR"
        Me.optFR.Size = New System.Drawing.Size(48, 48)
        Me.optFR.TabIndex = 15
        Me.optFR.Tag = "-2"
        Me.optFR.Text = "<<"
        Me.optFR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTips.SetToolTip(Me.optFR, "CYCLE BACKWARDS")
        Me.optFR.UseVisualStyleBackColor = True
        '
        'butFindSerialNum
        '
        Me.butFindSerialNum.Location = New System.Drawing.Point(483, 16)
        Me.butFindSerialNum.Name = "butFindSerialNum"
        Me.butFindSerialNum.Size = New System.Drawing.Size(29, 26)
        Me.butFindSerialNum.TabIndex = 4
        Me.butFindSerialNum.Text = "?"
        Me.butFindSerialNum.UseVisualStyleBackColor = True
        '
        'txtSerialNum
        '
        Me.txtSerialNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerialNum.Location = New System.Drawing.Point(368, 16)
        Me.txtSerialNum.MaxLength = 12
        Me.txtSerialNum.Name = "txtSerialNum"
        Me.txtSerialNum.Size = New System.Drawing.Size(115, 26)
        Me.txtSerialNum.TabIndex = 3
        Me.txtSerialNum.Text = "0000000000"
        Me.ToolTips.SetToolTip(Me.txtSerialNum, "Press F10 to scan product barcode")
        '
        'lblSerialNum
        '
        Me.lblSerialNum.AutoSize = True
        Me.lblSerialNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSerialNum.Location = New System.Drawing.Point(264, 21)
        Me.lblSerialNum.Name = "lblSerialNum"
        Me.lblSerialNum.Size = New System.Drawing.Size(97, 16)
        Me.lblSerialNum.TabIndex = 2
        Me.lblSerialNum.Text = "Serial Number:"
        '
        'nudTarget
        '
        Me.nudTarget.BackColor = System.Drawing.SystemColors.Window
        Me.nudTarget.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudTarget.Location = New System.Drawing.Point(152, 56)
        Me.nudTarget.Maximum = New Decimal(New Integer() {63, 0, 0, 0})
        Me.nudTarget.Name = "nudTarget"
        Me.nudTarget.Size = New System.Drawing.Size(64, 26)
        Me.nudTarget.TabIndex = 6
        Me.nudTarget.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTotal
        '
        Me.txtTotal.BackColor = System.Drawing.SystemColors.Control
        Me.txtTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotal.Location = New System.Drawing.Point(152, 16)
        Me.txtTotal.Name = "txtTotal"
        Me.txtTotal.ReadOnly = True
        Me.txtTotal.ShortcutsEnabled = False
        Me.txtTotal.Size = New System.Drawing.Size(48, 26)
        Me.txtTotal.TabIndex = 1
        Me.txtTotal.TabStop = False
        Me.txtTotal.Text = "0"
        Me.txtTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblTotalAddresses
        '
        Me.lblTotalAddresses.BackColor = System.Drawing.Color.Gainsboro
        Me.lblTotalAddresses.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalAddresses.Location = New System.Drawing.Point(8, 21)
        Me.lblTotalAddresses.Name = "lblTotalAddresses"
        Me.lblTotalAddresses.Size = New System.Drawing.Size(136, 16)
        Me.lblTotalAddresses.TabIndex = 0
        Me.lblTotalAddresses.Text = "Total Addresses:"
        Me.lblTotalAddresses.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSwap
        '
        Me.txtSwap.BackColor = System.Drawing.Color.AntiqueWhite
        Me.txtSwap.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSwap.ForeColor = System.Drawing.SystemColors.InfoText
        Me.txtSwap.Location = New System.Drawing.Point(368, 55)
        Me.txtSwap.Name = "txtSwap"
        Me.txtSwap.ReadOnly = True
        Me.txtSwap.ShortcutsEnabled = False
        Me.txtSwap.Size = New System.Drawing.Size(48, 26)
        Me.txtSwap.TabIndex = 8
        Me.txtSwap.TabStop = False
        Me.txtSwap.Text = "0"
        Me.txtSwap.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'butSetAddress
        '
        Me.butSetAddress.BackColor = System.Drawing.SystemColors.Control
        Me.butSetAddress.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butSetAddress.Location = New System.Drawing.Point(224, 161)
        Me.butSetAddress.Name = "butSetAddress"
        Me.butSetAddress.Size = New System.Drawing.Size(80, 40)
        Me.butSetAddress.TabIndex = 14
        Me.butSetAddress.Text = "SET ADDRESS"
        Me.ToolTips.SetToolTip(Me.butSetAddress, "Replace the Current Address with the Target Address")
        Me.butSetAddress.UseVisualStyleBackColor = False
        '
        'butTargetFR
        '
        Me.butTargetFR.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butTargetFR.Image = CType(resources.GetObject("butTargetFR.Image"), System.Drawing.Image)
        Me.butTargetFR.Location = New System.Drawing.Point(112, 105)
        Me.butTargetFR.Name = "butTargetFR"
        Me.butTargetFR.Size = New System.Drawing.Size(48, 48)
        Me.butTargetFR.TabIndex = 9
        Me.ToolTips.SetToolTip(Me.butTargetFR, "CYCLE BACKWARDS")
        '
        'butTargetFF
        '
        Me.butTargetFF.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butTargetFF.Image = CType(resources.GetObject("butTargetFF.Image"), System.Drawing.Image)
        Me.butTargetFF.Location = New System.Drawing.Point(368, 105)
        Me.butTargetFF.Name = "butTargetFF"
        Me.butTargetFF.Size = New System.Drawing.Size(48, 48)
        Me.butTargetFF.TabIndex = 13
        Me.ToolTips.SetToolTip(Me.butTargetFF, "CYCLE FORWARD")
        '
        'butTargetFwd
        '
        Me.butTargetFwd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butTargetFwd.Image = CType(resources.GetObject("butTargetFwd.Image"), System.Drawing.Image)
        Me.butTargetFwd.Location = New System.Drawing.Point(304, 105)
        Me.butTargetFwd.Name = "butTargetFwd"
        Me.butTargetFwd.Size = New System.Drawing.Size(48, 48)
        Me.butTargetFwd.TabIndex = 12
        Me.ToolTips.SetToolTip(Me.butTargetFwd, "FORWARD ONE ADDRESS")
        '
        'butTargetStop
        '
        Me.butTargetStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butTargetStop.Image = CType(resources.GetObject("butTargetStop.Image"), System.Drawing.Image)
        Me.butTargetStop.Location = New System.Drawing.Point(240, 105)
        Me.butTargetStop.Name = "butTargetStop"
        Me.butTargetStop.Size = New System.Drawing.Size(48, 48)
        Me.butTargetStop.TabIndex = 11
        Me.ToolTips.SetToolTip(Me.butTargetStop, "STOP")
        '
        'lblCurrentAddress
        '
        Me.lblCurrentAddress.BackColor = System.Drawing.Color.Gainsboro
        Me.lblCurrentAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentAddress.Location = New System.Drawing.Point(232, 56)
        Me.lblCurrentAddress.Name = "lblCurrentAddress"
        Me.lblCurrentAddress.Size = New System.Drawing.Size(129, 25)
        Me.lblCurrentAddress.TabIndex = 7
        Me.lblCurrentAddress.Text = "Current Address:"
        Me.lblCurrentAddress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'butTargetRev
        '
        Me.butTargetRev.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butTargetRev.Image = CType(resources.GetObject("butTargetRev.Image"), System.Drawing.Image)
        Me.butTargetRev.Location = New System.Drawing.Point(176, 105)
        Me.butTargetRev.Name = "butTargetRev"
        Me.butTargetRev.Size = New System.Drawing.Size(48, 48)
        Me.butTargetRev.TabIndex = 10
        Me.ToolTips.SetToolTip(Me.butTargetRev, "BACK ONE ADDRESS")
        '
        'lblTargetAddress
        '
        Me.lblTargetAddress.BackColor = System.Drawing.Color.Gainsboro
        Me.lblTargetAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTargetAddress.Location = New System.Drawing.Point(8, 61)
        Me.lblTargetAddress.Name = "lblTargetAddress"
        Me.lblTargetAddress.Size = New System.Drawing.Size(136, 16)
        Me.lblTargetAddress.TabIndex = 5
        Me.lblTargetAddress.Text = "Target Address:"
        Me.lblTargetAddress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'wizConfigure
        '
        Me.wizConfigure.Controls.Add(Me.butConfigRefresh)
        Me.wizConfigure.Controls.Add(Me.optDisplayGroups)
        Me.wizConfigure.Controls.Add(Me.optDisplayDeviceTypes)
        Me.wizConfigure.Controls.Add(Me.optDisplayNone)
        Me.wizConfigure.Controls.Add(Me.butBroadcast)
        Me.wizConfigure.Controls.Add(Me.cboAddrType)
        Me.wizConfigure.Controls.Add(Me.lblAddrType)
        Me.wizConfigure.Controls.Add(Me.tabConfig)
        Me.wizConfigure.Controls.Add(Me.pbConfig)
        Me.wizConfigure.Controls.Add(Me.lvwConfig)
        Me.wizConfigure.Controls.Add(Me.lblConfigureTitle)
        Me.wizConfigure.Description = "Query configuration information and configure arc power and system parameter set" & _
            "tings in DALI control gear."
        Me.wizConfigure.HelpAvailable = True
        Me.wizConfigure.ImageIndex = 5
        Me.wizConfigure.ImageList = Me.imlWizard
        Me.wizConfigure.Index = 6
        Me.wizConfigure.Name = "wizConfigure"
        Me.wizConfigure.Size = New System.Drawing.Size(776, 462)
        Me.wizConfigure.TabIndex = 0
        Me.wizConfigure.Title = "Configure DALI Control Gear"
        Me.wizConfigure.WizardPageParent = Me.DaliWizard
        '
        'butConfigRefresh
        '
        Me.butConfigRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butConfigRefresh.Location = New System.Drawing.Point(660, 425)
        Me.butConfigRefresh.Name = "butConfigRefresh"
        Me.butConfigRefresh.Size = New System.Drawing.Size(60, 25)
        Me.butConfigRefresh.TabIndex = 64
        Me.butConfigRefresh.Text = "Refresh"
        Me.butConfigRefresh.UseVisualStyleBackColor = True
        '
        'optDisplayGroups
        '
        Me.optDisplayGroups.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optDisplayGroups.Appearance = System.Windows.Forms.Appearance.Button
        Me.optDisplayGroups.Location = New System.Drawing.Point(406, 17)
        Me.optDisplayGroups.Name = "optDisplayGroups"
        Me.optDisplayGroups.Size = New System.Drawing.Size(26, 23)
        Me.optDisplayGroups.TabIndex = 63
        Me.optDisplayGroups.Text = " G"
        Me.ToolTips.SetToolTip(Me.optDisplayGroups, "Display by Group")
        Me.optDisplayGroups.UseVisualStyleBackColor = True
        '
        'optDisplayDeviceTypes
        '
        Me.optDisplayDeviceTypes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optDisplayDeviceTypes.Appearance = System.Windows.Forms.Appearance.Button
        Me.optDisplayDeviceTypes.Location = New System.Drawing.Point(382, 17)
        Me.optDisplayDeviceTypes.Name = "optDisplayDeviceTypes"
        Me.optDisplayDeviceTypes.Size = New System.Drawing.Size(26, 23)
        Me.optDisplayDeviceTypes.TabIndex = 62
        Me.optDisplayDeviceTypes.Text = " T"
        Me.ToolTips.SetToolTip(Me.optDisplayDeviceTypes, "Display by Device Type")
        Me.optDisplayDeviceTypes.UseVisualStyleBackColor = True
        '
        'optDisplayNone
        '
        Me.optDisplayNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optDisplayNone.Appearance = System.Windows.Forms.Appearance.Button
        Me.optDisplayNone.AutoSize = True
        Me.optDisplayNone.Location = New System.Drawing.Point(358, 17)
        Me.optDisplayNone.Name = "optDisplayNone"
        Me.optDisplayNone.Size = New System.Drawing.Size(26, 23)
        Me.optDisplayNone.TabIndex = 61
        Me.optDisplayNone.Text = "   "
        Me.ToolTips.SetToolTip(Me.optDisplayNone, "Display by None")
        Me.optDisplayNone.UseVisualStyleBackColor = True
        '
        'butBroadcast
        '
        Me.butBroadcast.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butBroadcast.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butBroadcast.Location = New System.Drawing.Point(684, 47)
        Me.butBroadcast.Name = "butBroadcast"
        Me.butBroadcast.Size = New System.Drawing.Size(36, 24)
        Me.butBroadcast.TabIndex = 60
        Me.butBroadcast.TabStop = False
        Me.butBroadcast.Text = "ALL"
        '
        'cboAddrType
        '
        Me.cboAddrType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAddrType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAddrType.Items.AddRange(New Object() {"All Devices (Broadcast)", "Selected Devices", "Group 1", "Group 2", "Group 3", "Group 4", "Group 5", "Group 6", "Group 7", "Group 8", "Group 9", "Group 10", "Group 11", "Group 12", "Group 13", "Group 14", "Group 15", "Group 16"})
        Me.cboAddrType.Location = New System.Drawing.Point(499, 48)
        Me.cboAddrType.Name = "cboAddrType"
        Me.cboAddrType.Size = New System.Drawing.Size(185, 21)
        Me.cboAddrType.TabIndex = 59
        '
        'lblAddrType
        '
        Me.lblAddrType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAddrType.AutoSize = True
        Me.lblAddrType.Location = New System.Drawing.Point(441, 52)
        Me.lblAddrType.Name = "lblAddrType"
        Me.lblAddrType.Size = New System.Drawing.Size(55, 13)
        Me.lblAddrType.TabIndex = 58
        Me.lblAddrType.Text = "Configure:"
        Me.lblAddrType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tabConfig
        '
        Me.tabConfig.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabConfig.Controls.Add(Me.tpGroups)
        Me.tabConfig.Controls.Add(Me.tpScenes)
        Me.tabConfig.Controls.Add(Me.tpSettings)
        Me.tabConfig.Controls.Add(Me.tpControl)
        Me.tabConfig.Controls.Add(Me.tpExtended)
        Me.tabConfig.Location = New System.Drawing.Point(440, 78)
        Me.tabConfig.Name = "tabConfig"
        Me.tabConfig.SelectedIndex = 0
        Me.tabConfig.Size = New System.Drawing.Size(280, 343)
        Me.tabConfig.TabIndex = 37
        '
        'tpGroups
        '
        Me.tpGroups.BackColor = System.Drawing.SystemColors.Window
        Me.tpGroups.Controls.Add(Me.lblGroups)
        Me.tpGroups.Controls.Add(Me.grbGroups)
        Me.tpGroups.Location = New System.Drawing.Point(4, 22)
        Me.tpGroups.Name = "tpGroups"
        Me.tpGroups.Size = New System.Drawing.Size(272, 317)
        Me.tpGroups.TabIndex = 0
        Me.tpGroups.Text = "Groups"
        '
        'lblGroups
        '
        Me.lblGroups.Location = New System.Drawing.Point(8, 12)
        Me.lblGroups.Name = "lblGroups"
        Me.lblGroups.Size = New System.Drawing.Size(248, 52)
        Me.lblGroups.TabIndex = 0
        Me.lblGroups.Text = "DALI control gear can be a member of up to 16 groups. Select the groups to which " & _
            "the selected control gear will belong."
        '
        'grbGroups
        '
        Me.grbGroups.Controls.Add(Me.chkGrp15)
        Me.grbGroups.Controls.Add(Me.chkGrp14)
        Me.grbGroups.Controls.Add(Me.chkGrp13)
        Me.grbGroups.Controls.Add(Me.chkGrp12)
        Me.grbGroups.Controls.Add(Me.chkGrp11)
        Me.grbGroups.Controls.Add(Me.chkGrp10)
        Me.grbGroups.Controls.Add(Me.chkGrp9)
        Me.grbGroups.Controls.Add(Me.chkGrp8)
        Me.grbGroups.Controls.Add(Me.chkGrp7)
        Me.grbGroups.Controls.Add(Me.chkGrp6)
        Me.grbGroups.Controls.Add(Me.chkGrp5)
        Me.grbGroups.Controls.Add(Me.chkGrp4)
        Me.grbGroups.Controls.Add(Me.chkGrp3)
        Me.grbGroups.Controls.Add(Me.chkGrp2)
        Me.grbGroups.Controls.Add(Me.chkGrp1)
        Me.grbGroups.Controls.Add(Me.chkGrp0)
        Me.grbGroups.Location = New System.Drawing.Point(16, 64)
        Me.grbGroups.Name = "grbGroups"
        Me.grbGroups.Size = New System.Drawing.Size(240, 220)
        Me.grbGroups.TabIndex = 1
        Me.grbGroups.TabStop = False
        Me.grbGroups.Text = "Member of Groups"
        '
        'chkGrp15
        '
        Me.chkGrp15.Location = New System.Drawing.Point(128, 188)
        Me.chkGrp15.Name = "chkGrp15"
        Me.chkGrp15.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp15.TabIndex = 15
        Me.chkGrp15.Tag = "15"
        Me.chkGrp15.Text = "Group 16"
        '
        'chkGrp14
        '
        Me.chkGrp14.Location = New System.Drawing.Point(128, 164)
        Me.chkGrp14.Name = "chkGrp14"
        Me.chkGrp14.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp14.TabIndex = 14
        Me.chkGrp14.Tag = "14"
        Me.chkGrp14.Text = "Group 15"
        '
        'chkGrp13
        '
        Me.chkGrp13.Location = New System.Drawing.Point(128, 140)
        Me.chkGrp13.Name = "chkGrp13"
        Me.chkGrp13.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp13.TabIndex = 13
        Me.chkGrp13.Tag = "13"
        Me.chkGrp13.Text = "Group 14"
        '
        'chkGrp12
        '
        Me.chkGrp12.Location = New System.Drawing.Point(128, 116)
        Me.chkGrp12.Name = "chkGrp12"
        Me.chkGrp12.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp12.TabIndex = 12
        Me.chkGrp12.Tag = "12"
        Me.chkGrp12.Text = "Group 13"
        '
        'chkGrp11
        '
        Me.chkGrp11.Location = New System.Drawing.Point(128, 92)
        Me.chkGrp11.Name = "chkGrp11"
        Me.chkGrp11.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp11.TabIndex = 11
        Me.chkGrp11.Tag = "11"
        Me.chkGrp11.Text = "Group 12"
        '
        'chkGrp10
        '
        Me.chkGrp10.Location = New System.Drawing.Point(128, 68)
        Me.chkGrp10.Name = "chkGrp10"
        Me.chkGrp10.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp10.TabIndex = 10
        Me.chkGrp10.Tag = "10"
        Me.chkGrp10.Text = "Group 11"
        '
        'chkGrp9
        '
        Me.chkGrp9.Location = New System.Drawing.Point(128, 44)
        Me.chkGrp9.Name = "chkGrp9"
        Me.chkGrp9.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp9.TabIndex = 9
        Me.chkGrp9.Tag = "9"
        Me.chkGrp9.Text = "Group 10"
        '
        'chkGrp8
        '
        Me.chkGrp8.Location = New System.Drawing.Point(128, 20)
        Me.chkGrp8.Name = "chkGrp8"
        Me.chkGrp8.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp8.TabIndex = 8
        Me.chkGrp8.Tag = "8"
        Me.chkGrp8.Text = "Group 9"
        '
        'chkGrp7
        '
        Me.chkGrp7.Location = New System.Drawing.Point(16, 188)
        Me.chkGrp7.Name = "chkGrp7"
        Me.chkGrp7.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp7.TabIndex = 7
        Me.chkGrp7.Tag = "7"
        Me.chkGrp7.Text = "Group 8"
        '
        'chkGrp6
        '
        Me.chkGrp6.Location = New System.Drawing.Point(16, 164)
        Me.chkGrp6.Name = "chkGrp6"
        Me.chkGrp6.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp6.TabIndex = 6
        Me.chkGrp6.Tag = "6"
        Me.chkGrp6.Text = "Group 7"
        '
        'chkGrp5
        '
        Me.chkGrp5.Location = New System.Drawing.Point(16, 140)
        Me.chkGrp5.Name = "chkGrp5"
        Me.chkGrp5.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp5.TabIndex = 5
        Me.chkGrp5.Tag = "5"
        Me.chkGrp5.Text = "Group 6"
        '
        'chkGrp4
        '
        Me.chkGrp4.Location = New System.Drawing.Point(16, 116)
        Me.chkGrp4.Name = "chkGrp4"
        Me.chkGrp4.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp4.TabIndex = 4
        Me.chkGrp4.Tag = "4"
        Me.chkGrp4.Text = "Group 5"
        '
        'chkGrp3
        '
        Me.chkGrp3.Location = New System.Drawing.Point(16, 92)
        Me.chkGrp3.Name = "chkGrp3"
        Me.chkGrp3.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp3.TabIndex = 3
        Me.chkGrp3.Tag = "3"
        Me.chkGrp3.Text = "Group 4"
        '
        'chkGrp2
        '
        Me.chkGrp2.Location = New System.Drawing.Point(16, 68)
        Me.chkGrp2.Name = "chkGrp2"
        Me.chkGrp2.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp2.TabIndex = 2
        Me.chkGrp2.Tag = "2"
        Me.chkGrp2.Text = "Group 3"
        '
        'chkGrp1
        '
        Me.chkGrp1.Location = New System.Drawing.Point(16, 44)
        Me.chkGrp1.Name = "chkGrp1"
        Me.chkGrp1.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp1.TabIndex = 1
        Me.chkGrp1.Tag = "1"
        Me.chkGrp1.Text = "Group 2"
        '
        'chkGrp0
        '
        Me.chkGrp0.Location = New System.Drawing.Point(16, 20)
        Me.chkGrp0.Name = "chkGrp0"
        Me.chkGrp0.Size = New System.Drawing.Size(72, 20)
        Me.chkGrp0.TabIndex = 0
        Me.chkGrp0.Tag = "0"
        Me.chkGrp0.Text = "Group 1"
        '
        'tpScenes
        '
        Me.tpScenes.BackColor = System.Drawing.SystemColors.Window
        Me.tpScenes.Controls.Add(Me.lblScenes)
        Me.tpScenes.Controls.Add(Me.grbScenes)
        Me.tpScenes.Location = New System.Drawing.Point(4, 22)
        Me.tpScenes.Name = "tpScenes"
        Me.tpScenes.Size = New System.Drawing.Size(272, 317)
        Me.tpScenes.TabIndex = 2
        Me.tpScenes.Text = "Scenes"
        '
        'lblScenes
        '
        Me.lblScenes.Location = New System.Drawing.Point(8, 12)
        Me.lblScenes.Name = "lblScenes"
        Me.lblScenes.Size = New System.Drawing.Size(248, 52)
        Me.lblScenes.TabIndex = 0
        Me.lblScenes.Text = "DALI control gear can store up to 16 scene levels. Select the scenes and scene le" & _
            "vels for the selected DALI control gear."
        '
        'grbScenes
        '
        Me.grbScenes.Controls.Add(Me.txtScene15)
        Me.grbScenes.Controls.Add(Me.txtScene14)
        Me.grbScenes.Controls.Add(Me.txtScene13)
        Me.grbScenes.Controls.Add(Me.txtScene12)
        Me.grbScenes.Controls.Add(Me.txtScene11)
        Me.grbScenes.Controls.Add(Me.txtScene10)
        Me.grbScenes.Controls.Add(Me.txtScene9)
        Me.grbScenes.Controls.Add(Me.txtScene8)
        Me.grbScenes.Controls.Add(Me.txtScene7)
        Me.grbScenes.Controls.Add(Me.txtScene6)
        Me.grbScenes.Controls.Add(Me.txtScene5)
        Me.grbScenes.Controls.Add(Me.txtScene4)
        Me.grbScenes.Controls.Add(Me.txtScene3)
        Me.grbScenes.Controls.Add(Me.txtScene2)
        Me.grbScenes.Controls.Add(Me.txtScene1)
        Me.grbScenes.Controls.Add(Me.txtScene0)
        Me.grbScenes.Controls.Add(Me.chkScene15)
        Me.grbScenes.Controls.Add(Me.chkScene14)
        Me.grbScenes.Controls.Add(Me.chkScene13)
        Me.grbScenes.Controls.Add(Me.chkScene12)
        Me.grbScenes.Controls.Add(Me.chkScene11)
        Me.grbScenes.Controls.Add(Me.chkScene10)
        Me.grbScenes.Controls.Add(Me.chkScene9)
        Me.grbScenes.Controls.Add(Me.chkScene8)
        Me.grbScenes.Controls.Add(Me.chkScene7)
        Me.grbScenes.Controls.Add(Me.chkScene6)
        Me.grbScenes.Controls.Add(Me.chkScene5)
        Me.grbScenes.Controls.Add(Me.chkScene4)
        Me.grbScenes.Controls.Add(Me.chkScene3)
        Me.grbScenes.Controls.Add(Me.chkScene2)
        Me.grbScenes.Controls.Add(Me.chkScene1)
        Me.grbScenes.Controls.Add(Me.chkScene0)
        Me.grbScenes.Location = New System.Drawing.Point(16, 64)
        Me.grbScenes.Name = "grbScenes"
        Me.grbScenes.Size = New System.Drawing.Size(240, 220)
        Me.grbScenes.TabIndex = 1
        Me.grbScenes.TabStop = False
        Me.grbScenes.Text = "Member of Scenes"
        '
        'txtScene15
        '
        Me.txtScene15.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene15.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene15.Enabled = False
        Me.txtScene15.Location = New System.Drawing.Point(168, 188)
        Me.txtScene15.MaxLength = 3
        Me.txtScene15.Name = "txtScene15"
        Me.txtScene15.ReadOnly = True
        Me.txtScene15.ShortcutsEnabled = False
        Me.txtScene15.Size = New System.Drawing.Size(56, 20)
        Me.txtScene15.TabIndex = 31
        Me.txtScene15.Tag = "15"
        Me.txtScene15.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene14
        '
        Me.txtScene14.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene14.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene14.Enabled = False
        Me.txtScene14.Location = New System.Drawing.Point(168, 164)
        Me.txtScene14.MaxLength = 3
        Me.txtScene14.Name = "txtScene14"
        Me.txtScene14.ReadOnly = True
        Me.txtScene14.ShortcutsEnabled = False
        Me.txtScene14.Size = New System.Drawing.Size(56, 20)
        Me.txtScene14.TabIndex = 29
        Me.txtScene14.Tag = "14"
        Me.txtScene14.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene13
        '
        Me.txtScene13.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene13.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene13.Enabled = False
        Me.txtScene13.Location = New System.Drawing.Point(168, 140)
        Me.txtScene13.MaxLength = 3
        Me.txtScene13.Name = "txtScene13"
        Me.txtScene13.ReadOnly = True
        Me.txtScene13.ShortcutsEnabled = False
        Me.txtScene13.Size = New System.Drawing.Size(56, 20)
        Me.txtScene13.TabIndex = 27
        Me.txtScene13.Tag = "13"
        Me.txtScene13.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene12
        '
        Me.txtScene12.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene12.Enabled = False
        Me.txtScene12.Location = New System.Drawing.Point(168, 116)
        Me.txtScene12.MaxLength = 3
        Me.txtScene12.Name = "txtScene12"
        Me.txtScene12.ReadOnly = True
        Me.txtScene12.ShortcutsEnabled = False
        Me.txtScene12.Size = New System.Drawing.Size(56, 20)
        Me.txtScene12.TabIndex = 25
        Me.txtScene12.Tag = "12"
        Me.txtScene12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene11
        '
        Me.txtScene11.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene11.Enabled = False
        Me.txtScene11.Location = New System.Drawing.Point(168, 92)
        Me.txtScene11.MaxLength = 3
        Me.txtScene11.Name = "txtScene11"
        Me.txtScene11.ReadOnly = True
        Me.txtScene11.ShortcutsEnabled = False
        Me.txtScene11.Size = New System.Drawing.Size(56, 20)
        Me.txtScene11.TabIndex = 23
        Me.txtScene11.Tag = "11"
        Me.txtScene11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene10
        '
        Me.txtScene10.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene10.Enabled = False
        Me.txtScene10.Location = New System.Drawing.Point(168, 68)
        Me.txtScene10.MaxLength = 3
        Me.txtScene10.Name = "txtScene10"
        Me.txtScene10.ReadOnly = True
        Me.txtScene10.ShortcutsEnabled = False
        Me.txtScene10.Size = New System.Drawing.Size(56, 20)
        Me.txtScene10.TabIndex = 21
        Me.txtScene10.Tag = "10"
        Me.txtScene10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene9
        '
        Me.txtScene9.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene9.Enabled = False
        Me.txtScene9.Location = New System.Drawing.Point(168, 44)
        Me.txtScene9.MaxLength = 3
        Me.txtScene9.Name = "txtScene9"
        Me.txtScene9.ReadOnly = True
        Me.txtScene9.ShortcutsEnabled = False
        Me.txtScene9.Size = New System.Drawing.Size(56, 20)
        Me.txtScene9.TabIndex = 19
        Me.txtScene9.Tag = "9"
        Me.txtScene9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene8
        '
        Me.txtScene8.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene8.Enabled = False
        Me.txtScene8.Location = New System.Drawing.Point(168, 20)
        Me.txtScene8.MaxLength = 3
        Me.txtScene8.Name = "txtScene8"
        Me.txtScene8.ReadOnly = True
        Me.txtScene8.ShortcutsEnabled = False
        Me.txtScene8.Size = New System.Drawing.Size(56, 20)
        Me.txtScene8.TabIndex = 17
        Me.txtScene8.Tag = "8"
        Me.txtScene8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene7
        '
        Me.txtScene7.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene7.Enabled = False
        Me.txtScene7.Location = New System.Drawing.Point(48, 188)
        Me.txtScene7.MaxLength = 3
        Me.txtScene7.Name = "txtScene7"
        Me.txtScene7.ReadOnly = True
        Me.txtScene7.ShortcutsEnabled = False
        Me.txtScene7.Size = New System.Drawing.Size(56, 20)
        Me.txtScene7.TabIndex = 15
        Me.txtScene7.Tag = "7"
        Me.txtScene7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene6
        '
        Me.txtScene6.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene6.Enabled = False
        Me.txtScene6.Location = New System.Drawing.Point(48, 164)
        Me.txtScene6.MaxLength = 3
        Me.txtScene6.Name = "txtScene6"
        Me.txtScene6.ReadOnly = True
        Me.txtScene6.ShortcutsEnabled = False
        Me.txtScene6.Size = New System.Drawing.Size(56, 20)
        Me.txtScene6.TabIndex = 13
        Me.txtScene6.Tag = "6"
        Me.txtScene6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene5
        '
        Me.txtScene5.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene5.Enabled = False
        Me.txtScene5.Location = New System.Drawing.Point(48, 140)
        Me.txtScene5.MaxLength = 3
        Me.txtScene5.Name = "txtScene5"
        Me.txtScene5.ReadOnly = True
        Me.txtScene5.ShortcutsEnabled = False
        Me.txtScene5.Size = New System.Drawing.Size(56, 20)
        Me.txtScene5.TabIndex = 11
        Me.txtScene5.Tag = "5"
        Me.txtScene5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene4
        '
        Me.txtScene4.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene4.Enabled = False
        Me.txtScene4.Location = New System.Drawing.Point(48, 116)
        Me.txtScene4.MaxLength = 3
        Me.txtScene4.Name = "txtScene4"
        Me.txtScene4.ReadOnly = True
        Me.txtScene4.ShortcutsEnabled = False
        Me.txtScene4.Size = New System.Drawing.Size(56, 20)
        Me.txtScene4.TabIndex = 9
        Me.txtScene4.Tag = "4"
        Me.txtScene4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene3
        '
        Me.txtScene3.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene3.Enabled = False
        Me.txtScene3.Location = New System.Drawing.Point(48, 92)
        Me.txtScene3.MaxLength = 3
        Me.txtScene3.Name = "txtScene3"
        Me.txtScene3.ReadOnly = True
        Me.txtScene3.ShortcutsEnabled = False
        Me.txtScene3.Size = New System.Drawing.Size(56, 20)
        Me.txtScene3.TabIndex = 7
        Me.txtScene3.Tag = "3"
        Me.txtScene3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene2
        '
        Me.txtScene2.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene2.Enabled = False
        Me.txtScene2.Location = New System.Drawing.Point(48, 68)
        Me.txtScene2.MaxLength = 3
        Me.txtScene2.Name = "txtScene2"
        Me.txtScene2.ReadOnly = True
        Me.txtScene2.ShortcutsEnabled = False
        Me.txtScene2.Size = New System.Drawing.Size(56, 20)
        Me.txtScene2.TabIndex = 5
        Me.txtScene2.Tag = "2"
        Me.txtScene2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene1
        '
        Me.txtScene1.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene1.Enabled = False
        Me.txtScene1.Location = New System.Drawing.Point(48, 44)
        Me.txtScene1.MaxLength = 3
        Me.txtScene1.Name = "txtScene1"
        Me.txtScene1.ReadOnly = True
        Me.txtScene1.ShortcutsEnabled = False
        Me.txtScene1.Size = New System.Drawing.Size(56, 20)
        Me.txtScene1.TabIndex = 3
        Me.txtScene1.Tag = "1"
        Me.txtScene1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtScene0
        '
        Me.txtScene0.BackColor = System.Drawing.SystemColors.Control
        Me.txtScene0.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtScene0.Enabled = False
        Me.txtScene0.Location = New System.Drawing.Point(48, 20)
        Me.txtScene0.MaxLength = 3
        Me.txtScene0.Name = "txtScene0"
        Me.txtScene0.ReadOnly = True
        Me.txtScene0.ShortcutsEnabled = False
        Me.txtScene0.Size = New System.Drawing.Size(56, 20)
        Me.txtScene0.TabIndex = 1
        Me.txtScene0.Tag = "0"
        Me.txtScene0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkScene15
        '
        Me.chkScene15.Location = New System.Drawing.Point(128, 187)
        Me.chkScene15.Name = "chkScene15"
        Me.chkScene15.Size = New System.Drawing.Size(40, 20)
        Me.chkScene15.TabIndex = 30
        Me.chkScene15.Tag = "15"
        Me.chkScene15.Text = "16"
        '
        'chkScene14
        '
        Me.chkScene14.Location = New System.Drawing.Point(128, 163)
        Me.chkScene14.Name = "chkScene14"
        Me.chkScene14.Size = New System.Drawing.Size(40, 20)
        Me.chkScene14.TabIndex = 28
        Me.chkScene14.Tag = "14"
        Me.chkScene14.Text = "15"
        '
        'chkScene13
        '
        Me.chkScene13.Location = New System.Drawing.Point(128, 139)
        Me.chkScene13.Name = "chkScene13"
        Me.chkScene13.Size = New System.Drawing.Size(40, 20)
        Me.chkScene13.TabIndex = 26
        Me.chkScene13.Tag = "13"
        Me.chkScene13.Text = "14"
        '
        'chkScene12
        '
        Me.chkScene12.Location = New System.Drawing.Point(128, 115)
        Me.chkScene12.Name = "chkScene12"
        Me.chkScene12.Size = New System.Drawing.Size(40, 20)
        Me.chkScene12.TabIndex = 24
        Me.chkScene12.Tag = "12"
        Me.chkScene12.Text = "13"
        '
        'chkScene11
        '
        Me.chkScene11.Location = New System.Drawing.Point(128, 91)
        Me.chkScene11.Name = "chkScene11"
        Me.chkScene11.Size = New System.Drawing.Size(40, 20)
        Me.chkScene11.TabIndex = 22
        Me.chkScene11.Tag = "11"
        Me.chkScene11.Text = "12"
        '
        'chkScene10
        '
        Me.chkScene10.Location = New System.Drawing.Point(128, 67)
        Me.chkScene10.Name = "chkScene10"
        Me.chkScene10.Size = New System.Drawing.Size(40, 20)
        Me.chkScene10.TabIndex = 20
        Me.chkScene10.Tag = "10"
        Me.chkScene10.Text = "11"
        '
        'chkScene9
        '
        Me.chkScene9.Location = New System.Drawing.Point(128, 43)
        Me.chkScene9.Name = "chkScene9"
        Me.chkScene9.Size = New System.Drawing.Size(40, 20)
        Me.chkScene9.TabIndex = 18
        Me.chkScene9.Tag = "9"
        Me.chkScene9.Text = "10"
        '
        'chkScene8
        '
        Me.chkScene8.Location = New System.Drawing.Point(128, 19)
        Me.chkScene8.Name = "chkScene8"
        Me.chkScene8.Size = New System.Drawing.Size(40, 20)
        Me.chkScene8.TabIndex = 16
        Me.chkScene8.Tag = "8"
        Me.chkScene8.Text = "9"
        '
        'chkScene7
        '
        Me.chkScene7.Location = New System.Drawing.Point(16, 187)
        Me.chkScene7.Name = "chkScene7"
        Me.chkScene7.Size = New System.Drawing.Size(32, 20)
        Me.chkScene7.TabIndex = 14
        Me.chkScene7.Tag = "7"
        Me.chkScene7.Text = "8"
        '
        'chkScene6
        '
        Me.chkScene6.Location = New System.Drawing.Point(16, 163)
        Me.chkScene6.Name = "chkScene6"
        Me.chkScene6.Size = New System.Drawing.Size(32, 20)
        Me.chkScene6.TabIndex = 12
        Me.chkScene6.Tag = "6"
        Me.chkScene6.Text = "7"
        '
        'chkScene5
        '
        Me.chkScene5.Location = New System.Drawing.Point(16, 139)
        Me.chkScene5.Name = "chkScene5"
        Me.chkScene5.Size = New System.Drawing.Size(32, 20)
        Me.chkScene5.TabIndex = 10
        Me.chkScene5.Tag = "5"
        Me.chkScene5.Text = "6"
        '
        'chkScene4
        '
        Me.chkScene4.Location = New System.Drawing.Point(16, 115)
        Me.chkScene4.Name = "chkScene4"
        Me.chkScene4.Size = New System.Drawing.Size(32, 20)
        Me.chkScene4.TabIndex = 8
        Me.chkScene4.Tag = "4"
        Me.chkScene4.Text = "5"
        '
        'chkScene3
        '
        Me.chkScene3.Location = New System.Drawing.Point(16, 91)
        Me.chkScene3.Name = "chkScene3"
        Me.chkScene3.Size = New System.Drawing.Size(32, 20)
        Me.chkScene3.TabIndex = 6
        Me.chkScene3.Tag = "3"
        Me.chkScene3.Text = "4"
        '
        'chkScene2
        '
        Me.chkScene2.Location = New System.Drawing.Point(16, 67)
        Me.chkScene2.Name = "chkScene2"
        Me.chkScene2.Size = New System.Drawing.Size(32, 20)
        Me.chkScene2.TabIndex = 4
        Me.chkScene2.Tag = "2"
        Me.chkScene2.Text = "3"
        '
        'chkScene1
        '
        Me.chkScene1.Location = New System.Drawing.Point(16, 43)
        Me.chkScene1.Name = "chkScene1"
        Me.chkScene1.Size = New System.Drawing.Size(32, 20)
        Me.chkScene1.TabIndex = 2
        Me.chkScene1.Tag = "1"
        Me.chkScene1.Text = "2"
        '
        'chkScene0
        '
        Me.chkScene0.Location = New System.Drawing.Point(16, 19)
        Me.chkScene0.Name = "chkScene0"
        Me.chkScene0.Size = New System.Drawing.Size(32, 20)
        Me.chkScene0.TabIndex = 0
        Me.chkScene0.Tag = "0"
        Me.chkScene0.Text = "1"
        '
        'tpSettings
        '
        Me.tpSettings.BackColor = System.Drawing.SystemColors.Window
        Me.tpSettings.Controls.Add(Me.txtPhysicalMin)
        Me.tpSettings.Controls.Add(Me.lblPhysicalMin)
        Me.tpSettings.Controls.Add(Me.butRestore)
        Me.tpSettings.Controls.Add(Me.butForceClear)
        Me.tpSettings.Controls.Add(Me.butForceSet)
        Me.tpSettings.Controls.Add(Me.txtFadeRate)
        Me.tpSettings.Controls.Add(Me.txtFadeTime)
        Me.tpSettings.Controls.Add(Me.txtPowerOn)
        Me.tpSettings.Controls.Add(Me.txtSysFail)
        Me.tpSettings.Controls.Add(Me.txtMinLevel)
        Me.tpSettings.Controls.Add(Me.txtMaxLevel)
        Me.tpSettings.Controls.Add(Me.chkPercent)
        Me.tpSettings.Controls.Add(Me.lblSettings)
        Me.tpSettings.Controls.Add(Me.butReset)
        Me.tpSettings.Controls.Add(Me.lblFadeRate)
        Me.tpSettings.Controls.Add(Me.lblFadeTime)
        Me.tpSettings.Controls.Add(Me.lblPowerOn)
        Me.tpSettings.Controls.Add(Me.lblSysFail)
        Me.tpSettings.Controls.Add(Me.lblMin)
        Me.tpSettings.Controls.Add(Me.lblMax)
        Me.tpSettings.Location = New System.Drawing.Point(4, 22)
        Me.tpSettings.Name = "tpSettings"
        Me.tpSettings.Size = New System.Drawing.Size(272, 317)
        Me.tpSettings.TabIndex = 1
        Me.tpSettings.Text = "Settings"
        '
        'txtPhysicalMin
        '
        Me.txtPhysicalMin.BackColor = System.Drawing.SystemColors.Control
        Me.txtPhysicalMin.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtPhysicalMin.Enabled = False
        Me.txtPhysicalMin.Location = New System.Drawing.Point(145, 218)
        Me.txtPhysicalMin.MaxLength = 3
        Me.txtPhysicalMin.Name = "txtPhysicalMin"
        Me.txtPhysicalMin.ReadOnly = True
        Me.txtPhysicalMin.ShortcutsEnabled = False
        Me.txtPhysicalMin.Size = New System.Drawing.Size(64, 20)
        Me.txtPhysicalMin.TabIndex = 14
        Me.txtPhysicalMin.Tag = "47"
        Me.txtPhysicalMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTips.SetToolTip(Me.txtPhysicalMin, "0")
        '
        'lblPhysicalMin
        '
        Me.lblPhysicalMin.Location = New System.Drawing.Point(4, 219)
        Me.lblPhysicalMin.Name = "lblPhysicalMin"
        Me.lblPhysicalMin.Size = New System.Drawing.Size(134, 16)
        Me.lblPhysicalMin.TabIndex = 13
        Me.lblPhysicalMin.Text = "Physical Minimum:"
        Me.lblPhysicalMin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'butRestore
        '
        Me.butRestore.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butRestore.Location = New System.Drawing.Point(208, 250)
        Me.butRestore.Name = "butRestore"
        Me.butRestore.Size = New System.Drawing.Size(64, 24)
        Me.butRestore.TabIndex = 18
        Me.butRestore.Text = "Restore"
        '
        'butForceClear
        '
        Me.butForceClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butForceClear.Location = New System.Drawing.Point(71, 250)
        Me.butForceClear.Name = "butForceClear"
        Me.butForceClear.Size = New System.Drawing.Size(72, 24)
        Me.butForceClear.TabIndex = 16
        Me.butForceClear.Text = "Force Clear"
        '
        'butForceSet
        '
        Me.butForceSet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butForceSet.Location = New System.Drawing.Point(0, 250)
        Me.butForceSet.Name = "butForceSet"
        Me.butForceSet.Size = New System.Drawing.Size(72, 24)
        Me.butForceSet.TabIndex = 15
        Me.butForceSet.Text = "Force Set"
        '
        'txtFadeRate
        '
        Me.txtFadeRate.BackColor = System.Drawing.SystemColors.Control
        Me.txtFadeRate.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtFadeRate.Enabled = False
        Me.txtFadeRate.Location = New System.Drawing.Point(145, 192)
        Me.txtFadeRate.MaxLength = 3
        Me.txtFadeRate.Name = "txtFadeRate"
        Me.txtFadeRate.ReadOnly = True
        Me.txtFadeRate.ShortcutsEnabled = False
        Me.txtFadeRate.Size = New System.Drawing.Size(64, 20)
        Me.txtFadeRate.TabIndex = 12
        Me.txtFadeRate.Tag = "47"
        Me.txtFadeRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTips.SetToolTip(Me.txtFadeRate, "0")
        '
        'txtFadeTime
        '
        Me.txtFadeTime.BackColor = System.Drawing.SystemColors.Control
        Me.txtFadeTime.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtFadeTime.Enabled = False
        Me.txtFadeTime.Location = New System.Drawing.Point(145, 166)
        Me.txtFadeTime.MaxLength = 3
        Me.txtFadeTime.Name = "txtFadeTime"
        Me.txtFadeTime.ReadOnly = True
        Me.txtFadeTime.ShortcutsEnabled = False
        Me.txtFadeTime.Size = New System.Drawing.Size(64, 20)
        Me.txtFadeTime.TabIndex = 10
        Me.txtFadeTime.Tag = "46"
        Me.txtFadeTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTips.SetToolTip(Me.txtFadeTime, "0")
        '
        'txtPowerOn
        '
        Me.txtPowerOn.BackColor = System.Drawing.SystemColors.Control
        Me.txtPowerOn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtPowerOn.Enabled = False
        Me.txtPowerOn.Location = New System.Drawing.Point(145, 140)
        Me.txtPowerOn.MaxLength = 3
        Me.txtPowerOn.Name = "txtPowerOn"
        Me.txtPowerOn.ReadOnly = True
        Me.txtPowerOn.ShortcutsEnabled = False
        Me.txtPowerOn.Size = New System.Drawing.Size(64, 20)
        Me.txtPowerOn.TabIndex = 8
        Me.txtPowerOn.Tag = "45"
        Me.txtPowerOn.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTips.SetToolTip(Me.txtPowerOn, "0")
        '
        'txtSysFail
        '
        Me.txtSysFail.BackColor = System.Drawing.SystemColors.Control
        Me.txtSysFail.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtSysFail.Enabled = False
        Me.txtSysFail.Location = New System.Drawing.Point(145, 114)
        Me.txtSysFail.MaxLength = 3
        Me.txtSysFail.Name = "txtSysFail"
        Me.txtSysFail.ReadOnly = True
        Me.txtSysFail.ShortcutsEnabled = False
        Me.txtSysFail.Size = New System.Drawing.Size(64, 20)
        Me.txtSysFail.TabIndex = 6
        Me.txtSysFail.Tag = "44"
        Me.txtSysFail.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTips.SetToolTip(Me.txtSysFail, "0")
        '
        'txtMinLevel
        '
        Me.txtMinLevel.BackColor = System.Drawing.SystemColors.Control
        Me.txtMinLevel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtMinLevel.Enabled = False
        Me.txtMinLevel.Location = New System.Drawing.Point(145, 88)
        Me.txtMinLevel.MaxLength = 3
        Me.txtMinLevel.Name = "txtMinLevel"
        Me.txtMinLevel.ReadOnly = True
        Me.txtMinLevel.ShortcutsEnabled = False
        Me.txtMinLevel.Size = New System.Drawing.Size(64, 20)
        Me.txtMinLevel.TabIndex = 4
        Me.txtMinLevel.Tag = "43"
        Me.txtMinLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTips.SetToolTip(Me.txtMinLevel, "0")
        '
        'txtMaxLevel
        '
        Me.txtMaxLevel.BackColor = System.Drawing.SystemColors.Control
        Me.txtMaxLevel.ContextMenuStrip = Me.mnuPercent
        Me.txtMaxLevel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtMaxLevel.Enabled = False
        Me.txtMaxLevel.Location = New System.Drawing.Point(145, 62)
        Me.txtMaxLevel.MaxLength = 3
        Me.txtMaxLevel.Name = "txtMaxLevel"
        Me.txtMaxLevel.ReadOnly = True
        Me.txtMaxLevel.Size = New System.Drawing.Size(64, 20)
        Me.txtMaxLevel.TabIndex = 2
        Me.txtMaxLevel.Tag = "42"
        Me.txtMaxLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTips.SetToolTip(Me.txtMaxLevel, "0")
        '
        'mnuPercent
        '
        Me.mnuPercent.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPercent1, Me.mnuPercent2, Me.mnuPercent3, Me.mnuPercent4, Me.mnuPercent5, Me.mnuPercent6, Me.mnuPercent7, Me.mnuPercent8, Me.mnuPercent9, Me.mnuPercent10})
        Me.mnuPercent.Name = "mnuPercent"
        Me.mnuPercent.Size = New System.Drawing.Size(115, 224)
        '
        'mnuPercent1
        '
        Me.mnuPercent1.Name = "mnuPercent1"
        Me.mnuPercent1.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent1.Tag = "254"
        Me.mnuPercent1.Text = "100%"
        '
        'mnuPercent2
        '
        Me.mnuPercent2.Name = "mnuPercent2"
        Me.mnuPercent2.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent2.Tag = "244"
        Me.mnuPercent2.Text = "75%"
        '
        'mnuPercent3
        '
        Me.mnuPercent3.Name = "mnuPercent3"
        Me.mnuPercent3.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent3.Tag = "229"
        Me.mnuPercent3.Text = "50%"
        '
        'mnuPercent4
        '
        Me.mnuPercent4.Name = "mnuPercent4"
        Me.mnuPercent4.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent4.Tag = "210"
        Me.mnuPercent4.Text = "30%"
        '
        'mnuPercent5
        '
        Me.mnuPercent5.Name = "mnuPercent5"
        Me.mnuPercent5.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent5.Tag = "195"
        Me.mnuPercent5.Text = "20%"
        '
        'mnuPercent6
        '
        Me.mnuPercent6.Name = "mnuPercent6"
        Me.mnuPercent6.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent6.Tag = "170"
        Me.mnuPercent6.Text = "10%"
        '
        'mnuPercent7
        '
        Me.mnuPercent7.Name = "mnuPercent7"
        Me.mnuPercent7.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent7.Tag = "145"
        Me.mnuPercent7.Text = "5%"
        '
        'mnuPercent8
        '
        Me.mnuPercent8.Name = "mnuPercent8"
        Me.mnuPercent8.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent8.Tag = "111"
        Me.mnuPercent8.Text = "2%"
        '
        'mnuPercent9
        '
        Me.mnuPercent9.Name = "mnuPercent9"
        Me.mnuPercent9.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent9.Tag = "85"
        Me.mnuPercent9.Text = "1%"
        '
        'mnuPercent10
        '
        Me.mnuPercent10.Name = "mnuPercent10"
        Me.mnuPercent10.Size = New System.Drawing.Size(114, 22)
        Me.mnuPercent10.Tag = "1"
        Me.mnuPercent10.Text = "0.1%"
        '
        'chkPercent
        '
        Me.chkPercent.Checked = True
        Me.chkPercent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPercent.Location = New System.Drawing.Point(16, 284)
        Me.chkPercent.Name = "chkPercent"
        Me.chkPercent.Size = New System.Drawing.Size(248, 20)
        Me.chkPercent.TabIndex = 19
        Me.chkPercent.Text = "Show levels as Percentages"
        '
        'lblSettings
        '
        Me.lblSettings.Location = New System.Drawing.Point(8, 12)
        Me.lblSettings.Name = "lblSettings"
        Me.lblSettings.Size = New System.Drawing.Size(248, 40)
        Me.lblSettings.TabIndex = 0
        Me.lblSettings.Text = "DALI control gear are intelligent and store their own settings. Enter the arc pow" & _
            "er parameter settings for the selected DALI control gear."
        '
        'butReset
        '
        Me.butReset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butReset.Location = New System.Drawing.Point(145, 250)
        Me.butReset.Name = "butReset"
        Me.butReset.Size = New System.Drawing.Size(64, 24)
        Me.butReset.TabIndex = 17
        Me.butReset.Text = "Reset"
        '
        'lblFadeRate
        '
        Me.lblFadeRate.Location = New System.Drawing.Point(4, 193)
        Me.lblFadeRate.Name = "lblFadeRate"
        Me.lblFadeRate.Size = New System.Drawing.Size(134, 16)
        Me.lblFadeRate.TabIndex = 11
        Me.lblFadeRate.Text = "Fade Rate: (steps/sec)"
        Me.lblFadeRate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFadeTime
        '
        Me.lblFadeTime.Location = New System.Drawing.Point(2, 167)
        Me.lblFadeTime.Name = "lblFadeTime"
        Me.lblFadeTime.Size = New System.Drawing.Size(136, 16)
        Me.lblFadeTime.TabIndex = 9
        Me.lblFadeTime.Text = "Fade Time: (sec)"
        Me.lblFadeTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPowerOn
        '
        Me.lblPowerOn.Location = New System.Drawing.Point(2, 140)
        Me.lblPowerOn.Name = "lblPowerOn"
        Me.lblPowerOn.Size = New System.Drawing.Size(136, 16)
        Me.lblPowerOn.TabIndex = 7
        Me.lblPowerOn.Text = "Power On Level:"
        Me.lblPowerOn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSysFail
        '
        Me.lblSysFail.Location = New System.Drawing.Point(2, 114)
        Me.lblSysFail.Name = "lblSysFail"
        Me.lblSysFail.Size = New System.Drawing.Size(136, 16)
        Me.lblSysFail.TabIndex = 5
        Me.lblSysFail.Text = "System Fail Level:"
        Me.lblSysFail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMin
        '
        Me.lblMin.Location = New System.Drawing.Point(2, 88)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(136, 16)
        Me.lblMin.TabIndex = 3
        Me.lblMin.Text = "Minimum Level:"
        Me.lblMin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMax
        '
        Me.lblMax.Location = New System.Drawing.Point(2, 62)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(136, 16)
        Me.lblMax.TabIndex = 1
        Me.lblMax.Text = "Maximum Level:"
        Me.lblMax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tpControl
        '
        Me.tpControl.BackColor = System.Drawing.SystemColors.Window
        Me.tpControl.Controls.Add(Me.rptOnStepUp)
        Me.tpControl.Controls.Add(Me.rptStepDnOff)
        Me.tpControl.Controls.Add(Me.rptStepUp)
        Me.tpControl.Controls.Add(Me.rptStepDn)
        Me.tpControl.Controls.Add(Me.rptUp)
        Me.tpControl.Controls.Add(Me.rptDown)
        Me.tpControl.Controls.Add(Me.txtArcLevel)
        Me.tpControl.Controls.Add(Me.butArc)
        Me.tpControl.Controls.Add(Me.lblControlArc)
        Me.tpControl.Controls.Add(Me.butScene15)
        Me.tpControl.Controls.Add(Me.butScene14)
        Me.tpControl.Controls.Add(Me.butScene13)
        Me.tpControl.Controls.Add(Me.butScene12)
        Me.tpControl.Controls.Add(Me.butScene11)
        Me.tpControl.Controls.Add(Me.butScene10)
        Me.tpControl.Controls.Add(Me.butScene9)
        Me.tpControl.Controls.Add(Me.butScene8)
        Me.tpControl.Controls.Add(Me.butScene7)
        Me.tpControl.Controls.Add(Me.butScene6)
        Me.tpControl.Controls.Add(Me.butScene5)
        Me.tpControl.Controls.Add(Me.butScene4)
        Me.tpControl.Controls.Add(Me.butScene3)
        Me.tpControl.Controls.Add(Me.butScene2)
        Me.tpControl.Controls.Add(Me.butScene1)
        Me.tpControl.Controls.Add(Me.butScene0)
        Me.tpControl.Controls.Add(Me.butOff)
        Me.tpControl.Controls.Add(Me.butRecallMin)
        Me.tpControl.Controls.Add(Me.butRecallMax)
        Me.tpControl.Controls.Add(Me.lblControlScene)
        Me.tpControl.Controls.Add(Me.lblControl)
        Me.tpControl.Controls.Add(Me.sldArc)
        Me.tpControl.Location = New System.Drawing.Point(4, 22)
        Me.tpControl.Name = "tpControl"
        Me.tpControl.Size = New System.Drawing.Size(272, 317)
        Me.tpControl.TabIndex = 3
        Me.tpControl.Text = "Control"
        '
        'rptOnStepUp
        '
        Me.rptOnStepUp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rptOnStepUp.Interval = 100
        Me.rptOnStepUp.Location = New System.Drawing.Point(184, 124)
        Me.rptOnStepUp.Name = "rptOnStepUp"
        Me.rptOnStepUp.Size = New System.Drawing.Size(80, 24)
        Me.rptOnStepUp.TabIndex = 9
        Me.rptOnStepUp.Tag = "8"
        Me.rptOnStepUp.Text = "ON && UP"
        '
        'rptStepDnOff
        '
        Me.rptStepDnOff.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rptStepDnOff.Interval = 100
        Me.rptStepDnOff.Location = New System.Drawing.Point(96, 124)
        Me.rptStepDnOff.Name = "rptStepDnOff"
        Me.rptStepDnOff.Size = New System.Drawing.Size(80, 24)
        Me.rptStepDnOff.TabIndex = 6
        Me.rptStepDnOff.Tag = "7"
        Me.rptStepDnOff.Text = "DN && OFF"
        '
        'rptStepUp
        '
        Me.rptStepUp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rptStepUp.Interval = 100
        Me.rptStepUp.Location = New System.Drawing.Point(184, 96)
        Me.rptStepUp.Name = "rptStepUp"
        Me.rptStepUp.Size = New System.Drawing.Size(80, 24)
        Me.rptStepUp.TabIndex = 8
        Me.rptStepUp.Tag = "3"
        Me.rptStepUp.Text = "STEP UP"
        '
        'rptStepDn
        '
        Me.rptStepDn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rptStepDn.Interval = 100
        Me.rptStepDn.Location = New System.Drawing.Point(96, 96)
        Me.rptStepDn.Name = "rptStepDn"
        Me.rptStepDn.Size = New System.Drawing.Size(80, 24)
        Me.rptStepDn.TabIndex = 5
        Me.rptStepDn.Tag = "4"
        Me.rptStepDn.Text = "STEP DN"
        '
        'rptUp
        '
        Me.rptUp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rptUp.Interval = 100
        Me.rptUp.Location = New System.Drawing.Point(184, 68)
        Me.rptUp.Name = "rptUp"
        Me.rptUp.Size = New System.Drawing.Size(80, 24)
        Me.rptUp.TabIndex = 7
        Me.rptUp.Tag = "1"
        Me.rptUp.Text = "UP"
        '
        'rptDown
        '
        Me.rptDown.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rptDown.Interval = 100
        Me.rptDown.Location = New System.Drawing.Point(96, 68)
        Me.rptDown.Name = "rptDown"
        Me.rptDown.Size = New System.Drawing.Size(80, 24)
        Me.rptDown.TabIndex = 4
        Me.rptDown.Tag = "2"
        Me.rptDown.Text = "DOWN"
        '
        'txtArcLevel
        '
        Me.txtArcLevel.BackColor = System.Drawing.SystemColors.Window
        Me.txtArcLevel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtArcLevel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtArcLevel.Location = New System.Drawing.Point(170, 253)
        Me.txtArcLevel.MaxLength = 3
        Me.txtArcLevel.Name = "txtArcLevel"
        Me.txtArcLevel.ReadOnly = True
        Me.txtArcLevel.ShortcutsEnabled = False
        Me.txtArcLevel.Size = New System.Drawing.Size(56, 20)
        Me.txtArcLevel.TabIndex = 29
        Me.txtArcLevel.Tag = ""
        Me.txtArcLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTips.SetToolTip(Me.txtArcLevel, "0")
        '
        'butArc
        '
        Me.butArc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butArc.Location = New System.Drawing.Point(227, 251)
        Me.butArc.Name = "butArc"
        Me.butArc.Size = New System.Drawing.Size(36, 24)
        Me.butArc.TabIndex = 30
        Me.butArc.Text = "GO"
        '
        'lblControlArc
        '
        Me.lblControlArc.AutoSize = True
        Me.lblControlArc.Location = New System.Drawing.Point(8, 228)
        Me.lblControlArc.Name = "lblControlArc"
        Me.lblControlArc.Size = New System.Drawing.Size(88, 13)
        Me.lblControlArc.TabIndex = 27
        Me.lblControlArc.Text = "Arc Power Level:"
        '
        'butScene15
        '
        Me.butScene15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene15.Location = New System.Drawing.Point(232, 196)
        Me.butScene15.Name = "butScene15"
        Me.butScene15.Size = New System.Drawing.Size(31, 24)
        Me.butScene15.TabIndex = 26
        Me.butScene15.Tag = "31"
        Me.butScene15.Text = "16"
        '
        'butScene14
        '
        Me.butScene14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene14.Location = New System.Drawing.Point(200, 196)
        Me.butScene14.Name = "butScene14"
        Me.butScene14.Size = New System.Drawing.Size(31, 24)
        Me.butScene14.TabIndex = 25
        Me.butScene14.Tag = "30"
        Me.butScene14.Text = "15"
        '
        'butScene13
        '
        Me.butScene13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene13.Location = New System.Drawing.Point(168, 196)
        Me.butScene13.Name = "butScene13"
        Me.butScene13.Size = New System.Drawing.Size(31, 24)
        Me.butScene13.TabIndex = 24
        Me.butScene13.Tag = "29"
        Me.butScene13.Text = "14"
        '
        'butScene12
        '
        Me.butScene12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene12.Location = New System.Drawing.Point(136, 196)
        Me.butScene12.Name = "butScene12"
        Me.butScene12.Size = New System.Drawing.Size(31, 24)
        Me.butScene12.TabIndex = 23
        Me.butScene12.Tag = "28"
        Me.butScene12.Text = "13"
        '
        'butScene11
        '
        Me.butScene11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene11.Location = New System.Drawing.Point(104, 196)
        Me.butScene11.Name = "butScene11"
        Me.butScene11.Size = New System.Drawing.Size(31, 24)
        Me.butScene11.TabIndex = 22
        Me.butScene11.Tag = "27"
        Me.butScene11.Text = "12"
        '
        'butScene10
        '
        Me.butScene10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene10.Location = New System.Drawing.Point(72, 196)
        Me.butScene10.Name = "butScene10"
        Me.butScene10.Size = New System.Drawing.Size(31, 24)
        Me.butScene10.TabIndex = 21
        Me.butScene10.Tag = "26"
        Me.butScene10.Text = "11"
        '
        'butScene9
        '
        Me.butScene9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene9.Location = New System.Drawing.Point(40, 196)
        Me.butScene9.Name = "butScene9"
        Me.butScene9.Size = New System.Drawing.Size(31, 24)
        Me.butScene9.TabIndex = 20
        Me.butScene9.Tag = "25"
        Me.butScene9.Text = "10"
        '
        'butScene8
        '
        Me.butScene8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene8.Location = New System.Drawing.Point(8, 196)
        Me.butScene8.Name = "butScene8"
        Me.butScene8.Size = New System.Drawing.Size(31, 24)
        Me.butScene8.TabIndex = 19
        Me.butScene8.Tag = "24"
        Me.butScene8.Text = "9"
        '
        'butScene7
        '
        Me.butScene7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene7.Location = New System.Drawing.Point(232, 172)
        Me.butScene7.Name = "butScene7"
        Me.butScene7.Size = New System.Drawing.Size(31, 24)
        Me.butScene7.TabIndex = 18
        Me.butScene7.Tag = "23"
        Me.butScene7.Text = "8"
        '
        'butScene6
        '
        Me.butScene6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene6.Location = New System.Drawing.Point(200, 172)
        Me.butScene6.Name = "butScene6"
        Me.butScene6.Size = New System.Drawing.Size(31, 24)
        Me.butScene6.TabIndex = 17
        Me.butScene6.Tag = "22"
        Me.butScene6.Text = "7"
        '
        'butScene5
        '
        Me.butScene5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene5.Location = New System.Drawing.Point(168, 172)
        Me.butScene5.Name = "butScene5"
        Me.butScene5.Size = New System.Drawing.Size(31, 24)
        Me.butScene5.TabIndex = 16
        Me.butScene5.Tag = "21"
        Me.butScene5.Text = "6"
        '
        'butScene4
        '
        Me.butScene4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene4.Location = New System.Drawing.Point(136, 172)
        Me.butScene4.Name = "butScene4"
        Me.butScene4.Size = New System.Drawing.Size(31, 24)
        Me.butScene4.TabIndex = 15
        Me.butScene4.Tag = "20"
        Me.butScene4.Text = "5"
        '
        'butScene3
        '
        Me.butScene3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene3.Location = New System.Drawing.Point(104, 172)
        Me.butScene3.Name = "butScene3"
        Me.butScene3.Size = New System.Drawing.Size(31, 24)
        Me.butScene3.TabIndex = 14
        Me.butScene3.Tag = "19"
        Me.butScene3.Text = "4"
        '
        'butScene2
        '
        Me.butScene2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene2.Location = New System.Drawing.Point(72, 172)
        Me.butScene2.Name = "butScene2"
        Me.butScene2.Size = New System.Drawing.Size(31, 24)
        Me.butScene2.TabIndex = 13
        Me.butScene2.Tag = "18"
        Me.butScene2.Text = "3"
        '
        'butScene1
        '
        Me.butScene1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene1.Location = New System.Drawing.Point(40, 172)
        Me.butScene1.Name = "butScene1"
        Me.butScene1.Size = New System.Drawing.Size(31, 24)
        Me.butScene1.TabIndex = 12
        Me.butScene1.Tag = "17"
        Me.butScene1.Text = "2"
        '
        'butScene0
        '
        Me.butScene0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butScene0.Location = New System.Drawing.Point(8, 172)
        Me.butScene0.Name = "butScene0"
        Me.butScene0.Size = New System.Drawing.Size(31, 24)
        Me.butScene0.TabIndex = 11
        Me.butScene0.Tag = "16"
        Me.butScene0.Text = "1"
        '
        'butOff
        '
        Me.butOff.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butOff.Location = New System.Drawing.Point(8, 124)
        Me.butOff.Name = "butOff"
        Me.butOff.Size = New System.Drawing.Size(80, 24)
        Me.butOff.TabIndex = 3
        Me.butOff.Tag = "0"
        Me.butOff.Text = "OFF"
        '
        'butRecallMin
        '
        Me.butRecallMin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butRecallMin.Location = New System.Drawing.Point(8, 96)
        Me.butRecallMin.Name = "butRecallMin"
        Me.butRecallMin.Size = New System.Drawing.Size(80, 24)
        Me.butRecallMin.TabIndex = 2
        Me.butRecallMin.Tag = "6"
        Me.butRecallMin.Text = "MINIMUM"
        '
        'butRecallMax
        '
        Me.butRecallMax.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butRecallMax.Location = New System.Drawing.Point(8, 68)
        Me.butRecallMax.Name = "butRecallMax"
        Me.butRecallMax.Size = New System.Drawing.Size(80, 24)
        Me.butRecallMax.TabIndex = 1
        Me.butRecallMax.Tag = "5"
        Me.butRecallMax.Text = "MAXIMUM"
        '
        'lblControlScene
        '
        Me.lblControlScene.AutoSize = True
        Me.lblControlScene.Location = New System.Drawing.Point(8, 156)
        Me.lblControlScene.Name = "lblControlScene"
        Me.lblControlScene.Size = New System.Drawing.Size(46, 13)
        Me.lblControlScene.TabIndex = 10
        Me.lblControlScene.Text = "Scenes:"
        '
        'lblControl
        '
        Me.lblControl.Location = New System.Drawing.Point(8, 12)
        Me.lblControl.Name = "lblControl"
        Me.lblControl.Size = New System.Drawing.Size(260, 52)
        Me.lblControl.TabIndex = 0
        Me.lblControl.Text = "DALI commands can be sent to individual devices, groups or broadcast to all devic" & _
            "es. Select what you want to control and then click a control button."
        '
        'sldArc
        '
        Me.sldArc.LargeChange = 10
        Me.sldArc.Location = New System.Drawing.Point(2, 244)
        Me.sldArc.Maximum = 254
        Me.sldArc.Name = "sldArc"
        Me.sldArc.Size = New System.Drawing.Size(168, 45)
        Me.sldArc.TabIndex = 28
        Me.sldArc.TickFrequency = 32
        Me.sldArc.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'tpExtended
        '
        Me.tpExtended.BackColor = System.Drawing.SystemColors.Window
        Me.tpExtended.Controls.Add(Me.butAdvanced)
        Me.tpExtended.Controls.Add(Me.butExtendedClear)
        Me.tpExtended.Controls.Add(Me.lblExtendedCommands)
        Me.tpExtended.Controls.Add(Me.lblExtendedQueries)
        Me.tpExtended.Controls.Add(Me.butExtendedEdit)
        Me.tpExtended.Controls.Add(Me.butExtendedQuery)
        Me.tpExtended.Controls.Add(Me.cboExtendedQuery)
        Me.tpExtended.Controls.Add(Me.butExtendedCmd)
        Me.tpExtended.Controls.Add(Me.cboExtendedCmd)
        Me.tpExtended.Controls.Add(Me.lvwExtended)
        Me.tpExtended.Location = New System.Drawing.Point(4, 22)
        Me.tpExtended.Name = "tpExtended"
        Me.tpExtended.Size = New System.Drawing.Size(272, 317)
        Me.tpExtended.TabIndex = 4
        Me.tpExtended.Text = "Extended"
        '
        'butAdvanced
        '
        Me.butAdvanced.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butAdvanced.Location = New System.Drawing.Point(186, 221)
        Me.butAdvanced.Name = "butAdvanced"
        Me.butAdvanced.Size = New System.Drawing.Size(78, 24)
        Me.butAdvanced.TabIndex = 9
        Me.butAdvanced.Text = "Advanced..."
        '
        'butExtendedClear
        '
        Me.butExtendedClear.Enabled = False
        Me.butExtendedClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butExtendedClear.Location = New System.Drawing.Point(68, 221)
        Me.butExtendedClear.Name = "butExtendedClear"
        Me.butExtendedClear.Size = New System.Drawing.Size(56, 24)
        Me.butExtendedClear.TabIndex = 8
        Me.butExtendedClear.Text = "Clear"
        '
        'lblExtendedCommands
        '
        Me.lblExtendedCommands.AutoSize = True
        Me.lblExtendedCommands.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExtendedCommands.Location = New System.Drawing.Point(8, 257)
        Me.lblExtendedCommands.Name = "lblExtendedCommands"
        Me.lblExtendedCommands.Size = New System.Drawing.Size(124, 13)
        Me.lblExtendedCommands.TabIndex = 5
        Me.lblExtendedCommands.Text = "Extended Commands"
        '
        'lblExtendedQueries
        '
        Me.lblExtendedQueries.AutoSize = True
        Me.lblExtendedQueries.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExtendedQueries.Location = New System.Drawing.Point(8, 4)
        Me.lblExtendedQueries.Name = "lblExtendedQueries"
        Me.lblExtendedQueries.Size = New System.Drawing.Size(107, 13)
        Me.lblExtendedQueries.TabIndex = 0
        Me.lblExtendedQueries.Text = "Extended Queries"
        '
        'butExtendedEdit
        '
        Me.butExtendedEdit.Enabled = False
        Me.butExtendedEdit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butExtendedEdit.Location = New System.Drawing.Point(8, 221)
        Me.butExtendedEdit.Name = "butExtendedEdit"
        Me.butExtendedEdit.Size = New System.Drawing.Size(56, 24)
        Me.butExtendedEdit.TabIndex = 4
        Me.butExtendedEdit.Text = "Edit"
        '
        'butExtendedQuery
        '
        Me.butExtendedQuery.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butExtendedQuery.Location = New System.Drawing.Point(228, 18)
        Me.butExtendedQuery.Name = "butExtendedQuery"
        Me.butExtendedQuery.Size = New System.Drawing.Size(36, 24)
        Me.butExtendedQuery.TabIndex = 2
        Me.butExtendedQuery.Text = "GO"
        '
        'cboExtendedQuery
        '
        Me.cboExtendedQuery.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExtendedQuery.Location = New System.Drawing.Point(8, 20)
        Me.cboExtendedQuery.Name = "cboExtendedQuery"
        Me.cboExtendedQuery.Size = New System.Drawing.Size(218, 21)
        Me.cboExtendedQuery.TabIndex = 1
        '
        'butExtendedCmd
        '
        Me.butExtendedCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butExtendedCmd.Location = New System.Drawing.Point(228, 271)
        Me.butExtendedCmd.Name = "butExtendedCmd"
        Me.butExtendedCmd.Size = New System.Drawing.Size(36, 24)
        Me.butExtendedCmd.TabIndex = 7
        Me.butExtendedCmd.Text = "GO"
        '
        'cboExtendedCmd
        '
        Me.cboExtendedCmd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExtendedCmd.Location = New System.Drawing.Point(8, 273)
        Me.cboExtendedCmd.Name = "cboExtendedCmd"
        Me.cboExtendedCmd.Size = New System.Drawing.Size(218, 21)
        Me.cboExtendedCmd.TabIndex = 6
        '
        'lvwExtended
        '
        Me.lvwExtended.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvwExtended.FullRowSelect = True
        Me.lvwExtended.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwExtended.HideSelection = False
        Me.lvwExtended.Location = New System.Drawing.Point(8, 48)
        Me.lvwExtended.Name = "lvwExtended"
        Me.lvwExtended.Size = New System.Drawing.Size(256, 167)
        Me.lvwExtended.TabIndex = 3
        Me.lvwExtended.UseCompatibleStateImageBehavior = False
        Me.lvwExtended.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Variable"
        Me.ColumnHeader1.Width = 174
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Value"
        Me.ColumnHeader2.Width = 77
        '
        'pbConfig
        '
        Me.pbConfig.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbConfig.Location = New System.Drawing.Point(56, 427)
        Me.pbConfig.Maximum = 64
        Me.pbConfig.Name = "pbConfig"
        Me.pbConfig.Size = New System.Drawing.Size(605, 20)
        Me.pbConfig.Step = 8
        Me.pbConfig.TabIndex = 27
        '
        'lvwConfig
        '
        Me.lvwConfig.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwConfig.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colCnfgAddress, Me.colCnfgType, Me.colCnfgStatus})
        Me.lvwConfig.ContextMenu = Me.mnuControl
        Me.lvwConfig.FullRowSelect = True
        Me.lvwConfig.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwConfig.HideSelection = False
        Me.lvwConfig.Location = New System.Drawing.Point(56, 48)
        Me.lvwConfig.Name = "lvwConfig"
        Me.lvwConfig.Size = New System.Drawing.Size(376, 371)
        Me.lvwConfig.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwConfig.TabIndex = 26
        Me.lvwConfig.UseCompatibleStateImageBehavior = False
        Me.lvwConfig.View = System.Windows.Forms.View.Details
        '
        'colCnfgAddress
        '
        Me.colCnfgAddress.Text = "Address"
        Me.colCnfgAddress.Width = 50
        '
        'colCnfgType
        '
        Me.colCnfgType.Text = "Device Type"
        Me.colCnfgType.Width = 100
        '
        'colCnfgStatus
        '
        Me.colCnfgStatus.Text = "Status"
        Me.colCnfgStatus.Width = 200
        '
        'lblConfigureTitle
        '
        Me.lblConfigureTitle.AutoSize = True
        Me.lblConfigureTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConfigureTitle.Location = New System.Drawing.Point(40, 16)
        Me.lblConfigureTitle.Name = "lblConfigureTitle"
        Me.lblConfigureTitle.Size = New System.Drawing.Size(121, 16)
        Me.lblConfigureTitle.TabIndex = 13
        Me.lblConfigureTitle.Text = "Configure ECG's"
        '
        'wizAnalyzeEnhanced
        '
        Me.wizAnalyzeEnhanced.Controls.Add(Me.tabConfigEnhanced)
        Me.wizAnalyzeEnhanced.Controls.Add(Me.lvwConfigEnhanced)
        Me.wizAnalyzeEnhanced.Controls.Add(Me.butAnalyzeRefreshEnhanced)
        Me.wizAnalyzeEnhanced.Controls.Add(Me.pbScanEnhanced)
        Me.wizAnalyzeEnhanced.Controls.Add(Me.Label1)
        Me.wizAnalyzeEnhanced.Description = "Search the DALI line for control devices including switches, sensors etc."
        Me.wizAnalyzeEnhanced.HelpAvailable = True
        Me.wizAnalyzeEnhanced.Index = 8
        Me.wizAnalyzeEnhanced.Name = "wizAnalyzeEnhanced"
        Me.wizAnalyzeEnhanced.Size = New System.Drawing.Size(776, 462)
        Me.wizAnalyzeEnhanced.TabIndex = 0
        Me.wizAnalyzeEnhanced.Title = "Analyze and Address ECD's on the DALI line"
        Me.wizAnalyzeEnhanced.WizardPageParent = Me.DaliWizard
        '
        'tabConfigEnhanced
        '
        Me.tabConfigEnhanced.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabConfigEnhanced.Controls.Add(Me.TabPage3)
        Me.tabConfigEnhanced.Location = New System.Drawing.Point(440, 48)
        Me.tabConfigEnhanced.Name = "tabConfigEnhanced"
        Me.tabConfigEnhanced.SelectedIndex = 0
        Me.tabConfigEnhanced.Size = New System.Drawing.Size(280, 373)
        Me.tabConfigEnhanced.TabIndex = 2
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(272, 347)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "Configuration"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmdStatus)
        Me.GroupBox4.Enabled = False
        Me.GroupBox4.Location = New System.Drawing.Point(12, 295)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(252, 40)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Status"
        Me.GroupBox4.Visible = False
        '
        'cmdStatus
        '
        Me.cmdStatus.Location = New System.Drawing.Point(15, 16)
        Me.cmdStatus.Name = "cmdStatus"
        Me.cmdStatus.Size = New System.Drawing.Size(75, 23)
        Me.cmdStatus.TabIndex = 0
        Me.cmdStatus.Text = "Show"
        Me.cmdStatus.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdGetProfile)
        Me.GroupBox1.Controls.Add(Me.txtCurrentProfile)
        Me.GroupBox1.Controls.Add(Me.cmdSetProfile4)
        Me.GroupBox1.Controls.Add(Me.cmdSetProfile3)
        Me.GroupBox1.Controls.Add(Me.cmdSetProfile2)
        Me.GroupBox1.Controls.Add(Me.cmdSetProfile1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 172)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(252, 117)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Set Profile"
        '
        'cmdGetProfile
        '
        Me.cmdGetProfile.Location = New System.Drawing.Point(145, 78)
        Me.cmdGetProfile.Name = "cmdGetProfile"
        Me.cmdGetProfile.Size = New System.Drawing.Size(80, 24)
        Me.cmdGetProfile.TabIndex = 8
        Me.cmdGetProfile.Text = "Query"
        Me.cmdGetProfile.UseVisualStyleBackColor = True
        '
        'txtCurrentProfile
        '
        Me.txtCurrentProfile.Location = New System.Drawing.Point(17, 80)
        Me.txtCurrentProfile.Name = "txtCurrentProfile"
        Me.txtCurrentProfile.Size = New System.Drawing.Size(119, 20)
        Me.txtCurrentProfile.TabIndex = 4
        Me.txtCurrentProfile.TabStop = False
        Me.txtCurrentProfile.Text = "Current Profile"
        '
        'cmdSetProfile4
        '
        Me.cmdSetProfile4.Location = New System.Drawing.Point(145, 48)
        Me.cmdSetProfile4.Name = "cmdSetProfile4"
        Me.cmdSetProfile4.Size = New System.Drawing.Size(80, 24)
        Me.cmdSetProfile4.TabIndex = 7
        Me.cmdSetProfile4.Text = "Profile 4"
        Me.cmdSetProfile4.UseVisualStyleBackColor = True
        '
        'cmdSetProfile3
        '
        Me.cmdSetProfile3.Location = New System.Drawing.Point(16, 48)
        Me.cmdSetProfile3.Name = "cmdSetProfile3"
        Me.cmdSetProfile3.Size = New System.Drawing.Size(80, 24)
        Me.cmdSetProfile3.TabIndex = 6
        Me.cmdSetProfile3.Text = "Profile 3"
        Me.cmdSetProfile3.UseVisualStyleBackColor = True
        '
        'cmdSetProfile2
        '
        Me.cmdSetProfile2.Location = New System.Drawing.Point(145, 19)
        Me.cmdSetProfile2.Name = "cmdSetProfile2"
        Me.cmdSetProfile2.Size = New System.Drawing.Size(80, 24)
        Me.cmdSetProfile2.TabIndex = 5
        Me.cmdSetProfile2.Text = "Profile 2"
        Me.cmdSetProfile2.UseVisualStyleBackColor = True
        '
        'cmdSetProfile1
        '
        Me.cmdSetProfile1.Location = New System.Drawing.Point(15, 19)
        Me.cmdSetProfile1.Name = "cmdSetProfile1"
        Me.cmdSetProfile1.Size = New System.Drawing.Size(80, 24)
        Me.cmdSetProfile1.TabIndex = 4
        Me.cmdSetProfile1.Text = "Profile 1"
        Me.cmdSetProfile1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.butReplaceEnhanced)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.cmdConfigureOptionsEnhanced)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 104)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(252, 59)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Configure"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(107, 57)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(145, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Check the list against the line"
        Me.Label4.Visible = False
        '
        'butReplaceEnhanced
        '
        Me.butReplaceEnhanced.Location = New System.Drawing.Point(21, 51)
        Me.butReplaceEnhanced.Name = "butReplaceEnhanced"
        Me.butReplaceEnhanced.Size = New System.Drawing.Size(80, 24)
        Me.butReplaceEnhanced.TabIndex = 2
        Me.butReplaceEnhanced.Text = "Verify"
        Me.ToolTips.SetToolTip(Me.butReplaceEnhanced, "Verify DALI against the devices in the list")
        Me.butReplaceEnhanced.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(104, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(148, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Configure the selected device"
        '
        'cmdConfigureOptionsEnhanced
        '
        Me.cmdConfigureOptionsEnhanced.Location = New System.Drawing.Point(20, 19)
        Me.cmdConfigureOptionsEnhanced.Name = "cmdConfigureOptionsEnhanced"
        Me.cmdConfigureOptionsEnhanced.Size = New System.Drawing.Size(80, 24)
        Me.cmdConfigureOptionsEnhanced.TabIndex = 0
        Me.cmdConfigureOptionsEnhanced.Text = "Open..."
        Me.cmdConfigureOptionsEnhanced.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.cmdSelectEnhanced)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.cmdIdendifyEnhanced)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(252, 87)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Identification"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(101, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Physically select a device"
        '
        'cmdSelectEnhanced
        '
        Me.cmdSelectEnhanced.Location = New System.Drawing.Point(17, 48)
        Me.cmdSelectEnhanced.Name = "cmdSelectEnhanced"
        Me.cmdSelectEnhanced.Size = New System.Drawing.Size(80, 24)
        Me.cmdSelectEnhanced.TabIndex = 3
        Me.cmdSelectEnhanced.Text = "Select"
        Me.cmdSelectEnhanced.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(101, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Identify the target device"
        '
        'cmdIdendifyEnhanced
        '
        Me.cmdIdendifyEnhanced.Location = New System.Drawing.Point(17, 19)
        Me.cmdIdendifyEnhanced.Name = "cmdIdendifyEnhanced"
        Me.cmdIdendifyEnhanced.Size = New System.Drawing.Size(80, 24)
        Me.cmdIdendifyEnhanced.TabIndex = 2
        Me.cmdIdendifyEnhanced.Text = "Identify"
        Me.cmdIdendifyEnhanced.UseVisualStyleBackColor = True
        '
        'lvwConfigEnhanced
        '
        Me.lvwConfigEnhanced.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwConfigEnhanced.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader15, Me.ColumnHeader16, Me.ColumnHeader17, Me.ColumnHeader18})
        Me.lvwConfigEnhanced.ContextMenu = Me.mnuEnhancedMenu
        Me.lvwConfigEnhanced.FullRowSelect = True
        Me.lvwConfigEnhanced.HideSelection = False
        Me.lvwConfigEnhanced.Location = New System.Drawing.Point(56, 48)
        Me.lvwConfigEnhanced.MultiSelect = False
        Me.lvwConfigEnhanced.Name = "lvwConfigEnhanced"
        Me.lvwConfigEnhanced.Size = New System.Drawing.Size(376, 371)
        Me.lvwConfigEnhanced.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwConfigEnhanced.TabIndex = 1
        Me.lvwConfigEnhanced.UseCompatibleStateImageBehavior = False
        Me.lvwConfigEnhanced.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Address"
        Me.ColumnHeader7.Width = 50
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Device Type"
        Me.ColumnHeader8.Width = 200
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Version"
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Status"
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = "T1"
        '
        'ColumnHeader16
        '
        Me.ColumnHeader16.Text = "T2"
        '
        'ColumnHeader17
        '
        Me.ColumnHeader17.Text = "T3"
        '
        'ColumnHeader18
        '
        Me.ColumnHeader18.Text = "T4"
        '
        'mnuEnhancedMenu
        '
        Me.mnuEnhancedMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuControlE, Me.mnuControlIdentifyE, Me.MenuItem18, Me.mnuControlPropertiesE, Me.MenuItem3, Me.mnuProfile, Me.MenuItem8, Me.mnuConfigClear, Me.mnuConfigLoad, Me.mnuConfigMerge, Me.mnuConfigSave, Me.MenuItem1, Me.mnuSetInhibit, Me.mnuResetInhibit, Me.MenuItem2, Me.mnuFactoryReset, Me.mnuEnhancedDTR, Me.MenuItem14, Me.MenuItem15, Me.mnuQuickConfigure})
        '
        'mnuControlE
        '
        Me.mnuControlE.Index = 0
        Me.mnuControlE.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuControlDisplayE, Me.mnuDisplayDeviceTypeE})
        Me.mnuControlE.Text = "Display by"
        '
        'mnuControlDisplayE
        '
        Me.mnuControlDisplayE.Checked = True
        Me.mnuControlDisplayE.Index = 0
        Me.mnuControlDisplayE.RadioCheck = True
        Me.mnuControlDisplayE.Text = "None"
        '
        'mnuDisplayDeviceTypeE
        '
        Me.mnuDisplayDeviceTypeE.Index = 1
        Me.mnuDisplayDeviceTypeE.RadioCheck = True
        Me.mnuDisplayDeviceTypeE.Text = "Device Type"
        '
        'mnuControlIdentifyE
        '
        Me.mnuControlIdentifyE.Enabled = False
        Me.mnuControlIdentifyE.Index = 1
        Me.mnuControlIdentifyE.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEnhancedIdentifyOn, Me.mnuEnhancedIdentifyOff})
        Me.mnuControlIdentifyE.Text = "Identify"
        '
        'mnuEnhancedIdentifyOn
        '
        Me.mnuEnhancedIdentifyOn.Index = 0
        Me.mnuEnhancedIdentifyOn.Text = "Identify On"
        '
        'mnuEnhancedIdentifyOff
        '
        Me.mnuEnhancedIdentifyOff.Index = 1
        Me.mnuEnhancedIdentifyOff.Text = "Identify Off"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 2
        Me.MenuItem18.Text = "-"
        '
        'mnuControlPropertiesE
        '
        Me.mnuControlPropertiesE.Index = 3
        Me.mnuControlPropertiesE.Text = "Properties"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 4
        Me.MenuItem3.Text = "-"
        '
        'mnuProfile
        '
        Me.mnuProfile.Index = 5
        Me.mnuProfile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDisplayCurrentProfile, Me.mnuSetProfile1, Me.mnuSetProfile2, Me.mnuSetProfile3, Me.mnuSetProfile4})
        Me.mnuProfile.Text = "Profiles"
        '
        'mnuDisplayCurrentProfile
        '
        Me.mnuDisplayCurrentProfile.Index = 0
        Me.mnuDisplayCurrentProfile.Text = "Display Current"
        '
        'mnuSetProfile1
        '
        Me.mnuSetProfile1.Index = 1
        Me.mnuSetProfile1.Text = "Set Profile 1"
        '
        'mnuSetProfile2
        '
        Me.mnuSetProfile2.Index = 2
        Me.mnuSetProfile2.Text = "Set Profile 2"
        '
        'mnuSetProfile3
        '
        Me.mnuSetProfile3.Index = 3
        Me.mnuSetProfile3.Text = "Set Profile 3"
        '
        'mnuSetProfile4
        '
        Me.mnuSetProfile4.Index = 4
        Me.mnuSetProfile4.Text = "Set Profile 4"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 6
        Me.MenuItem8.Text = "-"
        '
        'mnuConfigClear
        '
        Me.mnuConfigClear.Index = 7
        Me.mnuConfigClear.Text = "Clear File..."
        '
        'mnuConfigLoad
        '
        Me.mnuConfigLoad.Index = 8
        Me.mnuConfigLoad.Text = "Load..."
        '
        'mnuConfigMerge
        '
        Me.mnuConfigMerge.Index = 9
        Me.mnuConfigMerge.Text = "Merge..."
        '
        'mnuConfigSave
        '
        Me.mnuConfigSave.Index = 10
        Me.mnuConfigSave.Text = "Save..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 11
        Me.MenuItem1.Text = "-"
        '
        'mnuSetInhibit
        '
        Me.mnuSetInhibit.Index = 12
        Me.mnuSetInhibit.Text = "Set inhibit"
        '
        'mnuResetInhibit
        '
        Me.mnuResetInhibit.Index = 13
        Me.mnuResetInhibit.Text = "Reset Inhibit"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 14
        Me.MenuItem2.Text = "-"
        '
        'mnuFactoryReset
        '
        Me.mnuFactoryReset.Index = 15
        Me.mnuFactoryReset.Text = "Factory Reset..."
        '
        'mnuEnhancedDTR
        '
        Me.mnuEnhancedDTR.Index = 16
        Me.mnuEnhancedDTR.Text = "Advanced..."
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 17
        Me.MenuItem14.Text = "-"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 18
        Me.MenuItem15.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEnhancedControllerRunMode, Me.mnuEnhancedControllerStopMode})
        Me.MenuItem15.Text = "Controller"
        '
        'mnuEnhancedControllerRunMode
        '
        Me.mnuEnhancedControllerRunMode.Index = 0
        Me.mnuEnhancedControllerRunMode.Text = "Run Mode"
        '
        'mnuEnhancedControllerStopMode
        '
        Me.mnuEnhancedControllerStopMode.Index = 1
        Me.mnuEnhancedControllerStopMode.Text = "Stop Mode"
        '
        'mnuQuickConfigure
        '
        Me.mnuQuickConfigure.Index = 19
        Me.mnuQuickConfigure.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuQC_LastOn, Me.mnuQC_AuxProfile, Me.MenuItem17, Me.mnuClearLastOn, Me.MenuItem16})
        Me.mnuQuickConfigure.Text = "Quick configure"
        '
        'mnuQC_LastOn
        '
        Me.mnuQC_LastOn.Index = 0
        Me.mnuQC_LastOn.Text = "Last On"
        '
        'mnuQC_AuxProfile
        '
        Me.mnuQC_AuxProfile.Index = 1
        Me.mnuQC_AuxProfile.Text = "Aux Profile"
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 2
        Me.MenuItem17.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDoubleSensor, Me.mnuDoubleSwitch, Me.mnuDoubleSensorSwitch})
        Me.MenuItem17.Text = "Double targets"
        '
        'mnuDoubleSensor
        '
        Me.mnuDoubleSensor.Index = 0
        Me.mnuDoubleSensor.Text = "Sensor"
        '
        'mnuDoubleSwitch
        '
        Me.mnuDoubleSwitch.Index = 1
        Me.mnuDoubleSwitch.Text = "Switch"
        '
        'mnuDoubleSensorSwitch
        '
        Me.mnuDoubleSensorSwitch.Index = 2
        Me.mnuDoubleSensorSwitch.Text = "Switch & Sensor"
        '
        'mnuClearLastOn
        '
        Me.mnuClearLastOn.Index = 3
        Me.mnuClearLastOn.Text = "Clear Last On"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 4
        Me.MenuItem16.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmdCQ_AskPermission_Enabled, Me.cmdCQ_AskPermission_Disable, Me.cmdCQ_AskPermission_Enabled_On, Me.cmdCQ_AskPermission_Disabled_Off})
        Me.MenuItem16.Text = "Ask Permisson"
        '
        'cmdCQ_AskPermission_Enabled
        '
        Me.cmdCQ_AskPermission_Enabled.Index = 0
        Me.cmdCQ_AskPermission_Enabled.Text = "Enable Always turn Off"
        '
        'cmdCQ_AskPermission_Disable
        '
        Me.cmdCQ_AskPermission_Disable.Index = 1
        Me.cmdCQ_AskPermission_Disable.Text = "Disable Always turn Off"
        '
        'butAnalyzeRefreshEnhanced
        '
        Me.butAnalyzeRefreshEnhanced.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butAnalyzeRefreshEnhanced.Enabled = False
        Me.butAnalyzeRefreshEnhanced.Location = New System.Drawing.Point(660, 423)
        Me.butAnalyzeRefreshEnhanced.Name = "butAnalyzeRefreshEnhanced"
        Me.butAnalyzeRefreshEnhanced.Size = New System.Drawing.Size(60, 25)
        Me.butAnalyzeRefreshEnhanced.TabIndex = 9
        Me.butAnalyzeRefreshEnhanced.Text = "Refresh"
        Me.butAnalyzeRefreshEnhanced.UseVisualStyleBackColor = True
        Me.butAnalyzeRefreshEnhanced.Visible = False
        '
        'pbScanEnhanced
        '
        Me.pbScanEnhanced.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbScanEnhanced.Location = New System.Drawing.Point(56, 425)
        Me.pbScanEnhanced.Maximum = 64
        Me.pbScanEnhanced.Name = "pbScanEnhanced"
        Me.pbScanEnhanced.Size = New System.Drawing.Size(605, 20)
        Me.pbScanEnhanced.Step = 8
        Me.pbScanEnhanced.TabIndex = 3
        Me.pbScanEnhanced.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(48, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(121, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Configure ECD's"
        '
        'wizFinal
        '
        Me.wizFinal.BackColor = System.Drawing.Color.White
        Me.wizFinal.Description = "You have completed the DALI Commissioning Wizard."
        Me.wizFinal.Description2 = ""
        Me.wizFinal.FinishPage = True
        Me.wizFinal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.wizFinal.HeaderImage = CType(resources.GetObject("wizFinal.HeaderImage"), System.Drawing.Image)
        Me.wizFinal.HelpAvailable = True
        Me.wizFinal.ImageIndex = 0
        Me.wizFinal.ImageList = Me.imlWizard
        Me.wizFinal.Index = 9
        Me.wizFinal.Name = "wizFinal"
        Me.wizFinal.Size = New System.Drawing.Size(792, 526)
        Me.wizFinal.TabIndex = 0
        Me.wizFinal.Title = "DALI Control Configuration Wizard"
        Me.wizFinal.WelcomePage = True
        Me.wizFinal.WizardPageParent = Me.DaliWizard
        '
        'wizStatus
        '
        Me.wizStatus.Description = "Check the status of the DALI control gear."
        Me.wizStatus.ImageIndex = 6
        Me.wizStatus.ImageList = Me.imlWizard
        Me.wizStatus.Index = 7
        Me.wizStatus.Name = "wizStatus"
        Me.wizStatus.Size = New System.Drawing.Size(776, 455)
        Me.wizStatus.TabIndex = 0
        Me.wizStatus.Title = "Status"
        Me.wizStatus.WizardPageParent = Me.DaliWizard
        '
        'wizWiring
        '
        Me.wizWiring.Description = "Verify that the installation and wiring of the DALI control gear is correct."
        Me.wizWiring.ImageIndex = 3
        Me.wizWiring.ImageList = Me.imlWizard
        Me.wizWiring.Index = 3
        Me.wizWiring.Name = "wizWiring"
        Me.wizWiring.Size = New System.Drawing.Size(776, 455)
        Me.wizWiring.TabIndex = 0
        Me.wizWiring.Title = "Installation Test"
        Me.wizWiring.WizardPageParent = Me.DaliWizard
        '
        'WizardFinalPage1
        '
        Me.WizardFinalPage1.BackColor = System.Drawing.Color.White
        Me.WizardFinalPage1.Description = ""
        Me.WizardFinalPage1.Description2 = ""
        Me.WizardFinalPage1.FinishPage = True
        Me.WizardFinalPage1.Index = 3
        Me.WizardFinalPage1.Name = "WizardFinalPage1"
        Me.WizardFinalPage1.Size = New System.Drawing.Size(728, 443)
        Me.WizardFinalPage1.TabIndex = 0
        Me.WizardFinalPage1.Title = ""
        Me.WizardFinalPage1.WelcomePage = True
        Me.WizardFinalPage1.WizardPageParent = Me.DaliWizard
        '
        'tmrCycle
        '
        Me.tmrCycle.Interval = 2000
        '
        'tmrScan
        '
        Me.tmrScan.Interval = 10
        '
        'tmrShortAddress
        '
        Me.tmrShortAddress.Interval = 10
        '
        'tmrTarget
        '
        Me.tmrTarget.Interval = 1000
        '
        'tmrPorts
        '
        Me.tmrPorts.Interval = 20
        '
        'tmrIdentify
        '
        Me.tmrIdentify.Interval = 10000
        '
        'tmrWatchdog
        '
        Me.tmrWatchdog.Enabled = True
        Me.tmrWatchdog.Interval = 30000
        '
        'imlTarget
        '
        Me.imlTarget.ImageStream = CType(resources.GetObject("imlTarget.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlTarget.TransparentColor = System.Drawing.Color.Transparent
        Me.imlTarget.Images.SetKeyName(0, "stop_32.png")
        '
        'tmrPollSelect
        '
        Me.tmrPollSelect.Interval = 4000
        '
        'helpProvider
        '
        Me.helpProvider.HelpNamespace = "DC_WZD_HELP.chm"
        '
        'cmdCQ_AskPermission_Enabled_On
        '
        Me.cmdCQ_AskPermission_Enabled_On.Index = 2
        Me.cmdCQ_AskPermission_Enabled_On.Text = "Enable Always turn On"
        '
        'cmdCQ_AskPermission_Disabled_Off
        '
        Me.cmdCQ_AskPermission_Disabled_Off.Index = 3
        Me.cmdCQ_AskPermission_Disabled_Off.Text = "Disable Always turn On"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.Add(Me.DaliWizard)
        Me.helpProvider.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(700, 600)
        Me.Name = "frmMain"
        Me.helpProvider.SetShowHelp(Me, True)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "DALI Configuration Wizard - CybeVio"
        Me.wizPrerequisites.ResumeLayout(False)
        Me.wizPrerequisites.PerformLayout()
        Me.wizCommunications.ResumeLayout(False)
        Me.wizCommunications.PerformLayout()
        CType(Me.nudLevel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCycleRate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wizAnalyze.ResumeLayout(False)
        Me.wizAnalyze.PerformLayout()
        Me.tabAnalyze.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.wizAddressing.ResumeLayout(False)
        Me.wizAddressing.PerformLayout()
        Me.pnlAddress.ResumeLayout(False)
        Me.pnlAddress.PerformLayout()
        CType(Me.nudTarget, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wizConfigure.ResumeLayout(False)
        Me.wizConfigure.PerformLayout()
        Me.tabConfig.ResumeLayout(False)
        Me.tpGroups.ResumeLayout(False)
        Me.grbGroups.ResumeLayout(False)
        Me.tpScenes.ResumeLayout(False)
        Me.grbScenes.ResumeLayout(False)
        Me.grbScenes.PerformLayout()
        Me.tpSettings.ResumeLayout(False)
        Me.tpSettings.PerformLayout()
        Me.mnuPercent.ResumeLayout(False)
        Me.tpControl.ResumeLayout(False)
        Me.tpControl.PerformLayout()
        CType(Me.sldArc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpExtended.ResumeLayout(False)
        Me.tpExtended.PerformLayout()
        Me.wizAnalyzeEnhanced.ResumeLayout(False)
        Me.wizAnalyzeEnhanced.PerformLayout()
        Me.tabConfigEnhanced.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
