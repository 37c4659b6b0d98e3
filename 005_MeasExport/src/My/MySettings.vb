Namespace My

    ''' <summary>
    ''' Mono's settings provider writes every user setting on Save, and one still at its default as
    ''' empty text, which the next start then reads instead of the default (WARN_LOG becomes "").
    ''' Each value is handed to the provider in its serialized form before saving.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.SettingsSaving
            For Each value As System.Configuration.SettingsPropertyValue In Me.PropertyValues
                If Not value.IsDirty Then value.PropertyValue = value.PropertyValue
            Next
        End Sub

    End Class
End Namespace
