Namespace My

    ''' <summary>
    ''' The settings class's own events. SettingsSaving is raised before the values are written.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Gives each setting still at its default that value before the save: under Mono a setting
        ''' that user.config does not hold yet is written as an empty value unless it was assigned.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each value As Global.System.Configuration.SettingsPropertyValue In Me.PropertyValues
                Dim current = value.PropertyValue ' one not read yet is read now, from user.config or its default
                If value.UsingDefaultValue Then value.PropertyValue = current
            Next
        End Sub
    End Class
End Namespace
