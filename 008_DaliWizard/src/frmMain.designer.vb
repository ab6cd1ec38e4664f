Partial Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents mnuControlBreak2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControlRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIdentifyMinMax As System.Windows.Forms.MenuItem
    Friend WithEvents butExtendedClear As System.Windows.Forms.Button
    Friend WithEvents butRestore As System.Windows.Forms.Button
    Friend WithEvents mnuDisplayGroup As System.Windows.Forms.MenuItem
    Friend WithEvents txtPhysicalMin As System.Windows.Forms.TextBox
    Friend WithEvents lblPhysicalMin As System.Windows.Forms.Label
    Friend WithEvents mnuControlProperties As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControlBreak3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDisplayDeviceType As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControlDisplay As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDisplayNone As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPercent As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPercent1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPercent10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuControlRefreshSelection As System.Windows.Forms.MenuItem
    Friend WithEvents optDisplayNone As System.Windows.Forms.RadioButton
    Friend WithEvents optDisplayGroups As System.Windows.Forms.RadioButton
    Friend WithEvents butConfigRefresh As System.Windows.Forms.Button
    Friend WithEvents butAnalyzeRefresh As System.Windows.Forms.Button
    Friend WithEvents mnuControlOnMin As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControllAllOnMin As System.Windows.Forms.MenuItem
    Friend WithEvents lblSerialNum As System.Windows.Forms.Label
    Friend WithEvents txtSerialNum As System.Windows.Forms.TextBox
    Friend WithEvents butFindSerialNum As System.Windows.Forms.Button
    Friend WithEvents optFF As System.Windows.Forms.RadioButton
    Friend WithEvents optFwd As System.Windows.Forms.RadioButton
    Friend WithEvents optStop As System.Windows.Forms.RadioButton
    Friend WithEvents optRev As System.Windows.Forms.RadioButton
    Friend WithEvents optFR As System.Windows.Forms.RadioButton
    Friend WithEvents imlTarget As System.Windows.Forms.ImageList
    Friend WithEvents butAdvanced As System.Windows.Forms.Button
    Friend WithEvents wizAnalyzeEnhanced As UtilityLibrary.Wizards.WizardPageBase
    Friend WithEvents butAnalyzeRefreshEnhanced As System.Windows.Forms.Button
    Friend WithEvents pbScanEnhanced As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents wizWelcome As UtilityLibrary.Wizards.WizardWelcomePage
    Friend WithEvents mnuEnhancedMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuControlE As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControlDisplayE As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDisplayDeviceTypeE As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControlIdentifyE As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuControlPropertiesE As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProfile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDisplayCurrentProfile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetProfile1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetProfile2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetProfile3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetProfile4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEnhancedIdentifyOn As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEnhancedIdentifyOff As System.Windows.Forms.MenuItem
#End Region

End Class
