Imports UtilityLibrary
Imports UtilityLibrary.EditForms
Imports UtilityLibrary.Wizards
Imports SensorEdit
Imports ADC
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Controls"

#End Region

End Class
