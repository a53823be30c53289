' Keeps the splash screen up for a minimum time before normal startup goes on.
Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Function OnInitialize(ByVal commandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
            ' 2000 milliseconds, set before the base call so that startup uses it.
            Me.MinimumSplashScreenDisplayTime = 2000
            Return MyBase.OnInitialize(commandLineArgs)
        End Function

    End Class

End Namespace
