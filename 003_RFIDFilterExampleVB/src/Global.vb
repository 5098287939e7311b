''' <summary>
''' Starts the Windows Forms application and supplies its connection settings from the application
''' configuration file. Each getter reads one appSettings key on every call and throws
''' InvalidConfigurationException when that key is absent.
''' </summary>
Module [Global]
    Sub Main()
        Dim ApplicationForm As FrmMain

        ApplicationForm = New FrmMain
        ' Application.Run shows the form and blocks in its message loop until that form closes,
        ' which ends Main.
        Application.Run(ApplicationForm)
    End Sub

    Public Function HostName() As String
        ' Assigning to the function name sets the return value, and the check below tests that
        ' same value, so a missing key never reaches a caller.
        HostName = System.Configuration.ConfigurationSettings.AppSettings("HostName")
        If HostName Is Nothing Then
            Throw New InvalidConfigurationException("Either App.config missing or HostName key not found")
        End If
    End Function

    Public Function RemotePort() As String
        ' The port comes back as a string, so callers must parse it themselves.
        RemotePort = System.Configuration.ConfigurationSettings.AppSettings("RemotePort")
        If RemotePort Is Nothing Then
            Throw New InvalidConfigurationException("Either App.config missing or RemotePort key not found")
        End If
    End Function

    Public Function Protocol() As String
        Protocol = System.Configuration.ConfigurationSettings.AppSettings("Protocol")
        If Protocol Is Nothing Then
            Throw New InvalidConfigurationException("Either App.config missing or Protocol key not found")
        End If
    End Function

    Public Function URI() As String
        URI = System.Configuration.ConfigurationSettings.AppSettings("URI")
        If URI Is Nothing Then
            Throw New InvalidConfigurationException("Either App.config missing or URI key not found")
        End If
    End Function

    Public Function HostPort() As String
        HostPort = System.Configuration.ConfigurationSettings.AppSettings("HostPort")
        If HostPort Is Nothing Then
            Throw New InvalidConfigurationException("Either App.config missing or HostPort key not found")
        End If
    End Function
End Module
