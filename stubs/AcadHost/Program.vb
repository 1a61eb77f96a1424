' Example host program (stand-in for the CAD host): console entry point, a thin wrapper over HostSession.
' Usage: AcadHost [--version N] <plug-in.dll>   (typed lines on standard input, output on standard output)
Module Program
    <STAThread>
    Function Main(args As String()) As Integer
        Dim version As Integer = 21
        Dim plugin As String = Nothing
        Dim i As Integer = 0
        While i < args.Length
            If args(i) = "--version" AndAlso i + 1 < args.Length AndAlso Integer.TryParse(args(i + 1), version) Then
                i += 1
            ElseIf plugin Is Nothing AndAlso Not args(i).StartsWith("--", StringComparison.Ordinal) Then
                plugin = args(i)
            Else
                plugin = Nothing
                Exit While
            End If
            i += 1
        End While
        If plugin Is Nothing Then
            Console.Error.WriteLine("Usage: AcadHost [--version N] <plug-in.dll>")
            Return 2
        End If
        Dim session As New HostSession(Console.Out)
        session.Start(plugin, version)
        session.RunConsole(Console.In)
        session.Finish()
        Return 0
    End Function
End Module
