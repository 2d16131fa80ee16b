Namespace My

    ''' <summary>
    ''' Mono's settings provider saves a user setting that still holds its default as an empty value,
    ''' so the next start would read "" (DevMachine would then end the start in SetEnvMode). Before
    ''' each save every user setting is given its own value again, which makes it saved as it is.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        Private Sub MySettings_SettingsSaving(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each oProperty As System.Configuration.SettingsProperty In Me.Properties
                If oProperty.Attributes.ContainsKey(GetType(System.Configuration.UserScopedSettingAttribute)) Then Me(oProperty.Name) = Me(oProperty.Name)
            Next
        End Sub
    End Class
End Namespace
