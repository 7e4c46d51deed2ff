Partial Friend NotInheritable Class Settings

    ''' <summary>
    ''' Every setting is given its value before saving. Mono's settings provider writes a setting
    ''' that still holds its default as empty, so string settings would come back as "" at the next
    ''' start instead of their defaults.
    ''' </summary>
    Private Sub Settings_SettingsSaving(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
        For Each value As System.Configuration.SettingsPropertyValue In PropertyValues
            value.PropertyValue = value.PropertyValue
        Next
    End Sub
End Class
