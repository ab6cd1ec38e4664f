Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents rptUp As RepeatButton.RepeatButton
    Friend WithEvents rptStepDn As RepeatButton.RepeatButton
    Friend WithEvents rptStepUp As RepeatButton.RepeatButton
    Friend WithEvents rptStepDnOff As RepeatButton.RepeatButton
    Friend WithEvents rptOnStepUp As RepeatButton.RepeatButton

End Class
