Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Sets each loaded value again, so that Save writes every setting as it stands: Mono's settings provider writes a
        ''' setting still at its default as an empty value, which the next start would read.
        ''' </summary>
        Private Sub MySettings_SettingsLoaded(ByVal sender As Object, ByVal e As System.Configuration.SettingsLoadedEventArgs) Handles Me.SettingsLoaded
            For Each value As System.Configuration.SettingsPropertyValue In PropertyValues
                value.PropertyValue = value.PropertyValue
            Next
        End Sub
    End Class
End Namespace
