' Example host program (stand-in for the CAD host): console entry point, a thin wrapper over HostSession.
' Usage: AcadHost [--version N] <plug-in.dll>   (typed lines on standard input, output on standard output)
Imports System.Runtime.InteropServices
Imports System.Threading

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
        Console.Out.Flush()
        ' The .NET Framework (the CAD host's runtime) gives the ProcessExit handlers 2 seconds in all and then ends the
        ' process; Mono waits for them without end. So the host ends the process itself (exit code 0) if they have not
        ' ended by then. A plug-in's library can hang there: FirebirdClient's pool cleanup detaches on a thread-pool thread
        ' whose errno a garbage collection's suspend signal left at EINTR, and Firebird 3.0.11 (a fault mended in
        ' 3.0.13) then loops for ever on fstat in openCreateSharedFile.
        Dim limit As New Thread(Sub()
                                    Thread.Sleep(2000)
                                    EndProcess(0)
                                End Sub) With {.IsBackground = True}
        limit.Start()
        Return 0
    End Function

    ''' <summary>Ends the process at once, without the ProcessExit handlers (POSIX _exit).</summary>
    <DllImport("libc", EntryPoint:="_exit")>
    Private Sub EndProcess(status As Integer)
    End Sub
End Module
