Imports AcadHost

''' <summary>
''' Starts the example host with this plug-in, as a user would. The user's settings go to a folder of the test run.
''' </summary>
Public Module TestHost

    Public ReadOnly SettingsHome As String = IO.Path.Combine(IO.Path.GetTempPath(), "licad-tests-" & Process.GetCurrentProcess().Id)

    Public ReadOnly Property PluginPath As String
        Get
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", SettingsHome)
            Return GetType(DRALAVIK.Licad4Acad.Commands).Assembly.Location
        End Get
    End Property

    Public Function Start(Optional version As Integer = 21) As HostSession
        Dim session As New HostSession()
        session.Start(PluginPath, version)
        Return session
    End Function

End Module
