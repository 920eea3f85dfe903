Namespace My

    Partial Friend NotInheritable Class MySettings

        ' Mono writes a setting that still holds its default value as an empty value, so ServerIP
        ' would read back "" after the first Save. Assigning the value once makes it written as it is.
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.SettingsSaving
            For Each value As System.Configuration.SettingsPropertyValue In Me.PropertyValues
                If value.UsingDefaultValue Then value.PropertyValue = value.PropertyValue
            Next
        End Sub

    End Class

End Namespace
