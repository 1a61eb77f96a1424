Namespace Global.DRALAVIK.Log

    ''' <summary>
    ''' The error dialog that GlobalFunctions.ShowExceptionMessage shows after logging.
    ''' </summary>
    Public Class ExceptionLog
        Public Shared Sub Show(ByVal message As String, ByVal ex As System.Exception)
            Dim text As String = If(message = "", "", message & vbNewLine & vbNewLine) & ex.Message
            MessageBox.Show(text, ex.GetType().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub
    End Class

End Namespace
