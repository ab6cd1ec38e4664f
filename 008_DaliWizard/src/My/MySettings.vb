Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Under Mono a setting that was only read at its default is saved as an empty value, which
        ''' a String setting (ShowQuickConfig) then reads back as "" at the next start. Each value
        ''' is read and set again before the save, so every setting is written as it stands.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each p As System.Configuration.SettingsProperty In Properties
                PropertyValues(p.Name).PropertyValue = Me(p.Name)
            Next
        End Sub
    End Class
End Namespace
