''' <summary>
''' Formats exception reports and writes timestamped entries to the application's default log file.
''' ShowExceptionMessage logs the caller's text if it is not empty, then logs the exception report
''' built by ExMsgFormat, and finally passes both to ExceptionLog.Show. LogAndPrint writes only
''' while logging is enabled, and it also writes when the setting cannot be read. DebugPrint has an
''' empty body, and its calls are dropped from non-DEBUG builds.
''' </summary>
Module GlobalFunctions
    Private Function ExMsgFormat(ByVal e As System.Exception)
        ' Every {0} in this header becomes vbNewLine, so the banner and its instruction line end
        ' up on separate lines.
        Dim sMsg As String = String.Format(My.Resources.LICADPlugInForAutoCADERRORX0 &
                                           "====================================================" &
                                           "{0}" & My.Resources.PleaseMakeAScreenShotOfThisMessageAndSendI &
                                           "====================================================" & "{0}" &
                                           "{0}",
                                           vbNewLine)

        ' Append the assembly and file information
        Dim sAssyName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        Dim sAssyPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim sAssyVersion As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()

        sMsg &= "Assembly name      : " & sAssyName & vbNewLine
        sMsg &= "Assembly version   : " & sAssyVersion & vbNewLine
        sMsg &= "Assembly file path : " & vbNewLine & sAssyPath & vbNewLine & vbNewLine

        ' Indicate where the exception was generated
        sMsg &= "====================================================" & vbNewLine & vbNewLine

        ' The second resource string takes vbNewLine as a fourth argument, and it is used only
        ' when formatting with the first one throws.
        Try
            ' Append the exception information
            sMsg = String.Format("{0}{1}", sMsg,
                                 String.Format(My.Resources.An_0_Exception_occured_in_Function_1_Details & vbNewLine,
                                               e.Message, e.TargetSite.Name, e.ToString))
        Catch ex As System.Exception
            sMsg = String.Format("{0}{1}", sMsg,
                                 String.Format(My.Resources.AnX0ExceptionOccuredInFunctionX1DetailsX2X,
                                               e.Message, e.TargetSite.Name, e.ToString, vbNewLine))
        End Try

        Try
            ' Finally, append the stack trace
            Dim sStackTrace As String = String.Format("StackTrace: '{0}'", Environment.StackTrace)
            sMsg &= vbNewLine & "=================================================================" &
                    vbNewLine & sStackTrace
        Catch ex As System.Exception
        End Try

        Return sMsg ' return the string
    End Function

    ' https://www.codeproject.com/articles/42628/standalone-exception-messagebox

    Public Sub ShowExceptionMessage(ByVal str As String, ByVal e As System.Exception)

        ' An empty caller text is skipped, so only the exception report is logged.
        If Not str.Equals("") Then
            LogAndPrint(str)
        End If

        LogAndPrint(e)

        Dralavik.Log.ExceptionLog.Show(str, e)
    End Sub
    ''' <summary>
    ''' Passes an empty text, so only the exception is logged before the dialog is shown.
    ''' </summary>
    Public Sub ShowExceptionMessage(ByVal e As System.Exception)
        ShowExceptionMessage("", e)
    End Sub

    <Conditional("DEBUG")> Public Sub DebugPrint(ByVal s As String)
    End Sub


    'Protokollieren eines Strings 
    Public Sub LogAndPrint(ByVal s As String)
        Dim sNowS As String = Now.ToString & " : "
        Dim sSpaces As String = ""
        ' Builds one space for each prefix character; for a 22-character timestamp plus " : "
        ' prefix, 22 spaces follow each line break, so continuation lines line up under the
        ' message text.
        For i As Integer = 1 To sNowS.Length
            sSpaces = sSpaces & " "
        Next

        sSpaces = vbNewLine & sSpaces
        Dim sLog As String = sNowS & s.Replace(vbNewLine, sSpaces)

        Dim bLogging As Boolean
        ' A failure to read the setting turns logging on rather than losing the entry.
        Try
            ' This will fail when running from within Visual Studio...
            bLogging = My.LicadAcadPlugInSettings.LoggingEnabled
        Catch ex As System.Exception
            bLogging = True
        End Try

        If bLogging = True Then
            My.Application.Log.DefaultFileLogWriter.WriteLine(sLog)
            ' Flushing after each line makes every entry reach the file right away.
            My.Application.Log.DefaultFileLogWriter.Flush()
        End If
    End Sub
    ' Protokollieren der Infos eines Fehlers sowie Aufzeichnen des aktuellen Stackframes
    ' siehe auch http://www.codeproject.com/KB/dotnet/logging_framework.aspx
    Public Sub LogAndPrint(ByVal ex As System.Exception)
        ' Sends the formatted report through the string overload, so it gets the same timestamp,
        ' indentation and logging check.
        LogAndPrint(ExMsgFormat(ex))
    End Sub
End Module
