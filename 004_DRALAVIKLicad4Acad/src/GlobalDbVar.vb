' Provides catalog database access for parts through an abstract base class that leaves
' connection, command and adapter creation to provider-specific subclasses. On top of those it
' builds nested connections, a connectivity check and SQL lookups. An article number passes
' through strLiTyp, which turns it into a type code, then TableName, which adds the TYP prefix,
' then strSqlSelect, which queries that table by TypNr. DBopen and DBclose share a stack of
' earlier connections, so they must be called in pairs. Lookup failures raise EPart3DdataDB.
Partial Module GlobalDbVar

    ''' <summary>
    ''' Created when the module is first used, and shared by all code through the module.
    ''' </summary>
    Public DimDataDb As New ClassDimDataDb

    Public Class EPart3DdataDB
        Inherits Exception
        Public Sub New(ByVal ErrMsg As String)
            MyBase.New(ErrMsg)
        End Sub

        ''' <summary>
        ''' Adds a fixed prefix so that catalog lookup errors can be told apart in shown messages.
        ''' </summary>
        Public Overrides ReadOnly Property Message As String
            Get
                Return "EPart3DdataDB : " & MyBase.Message
            End Get
        End Property
    End Class

    Partial Public MustInherit Class CustomPart3DdataDB
        Protected Const DEFAULT_DB_FILENAME As String = "Dralavik3Dcatalog_db"

        ''' <summary>
        ''' Holds the connection most recently opened by DBopen, and is Nothing before the first
        ''' call.
        ''' </summary>
        Protected Friend m_conn As Common.DbConnection
        ''' <summary>
        ''' The first DBopen pushes Nothing, so the matching DBclose puts m_conn back to Nothing.
        ''' </summary>
        Private m_connBefore As New Stack(Of Common.DbConnection)

        Public MustOverride ReadOnly Property order_by_TypNr As String

        Public MustOverride ReadOnly Property FileOpenDialogFilter As String

        Public MustOverride Function CreateDbConnection() As Common.DbConnection

        Public MustOverride Function CreateDbCommandObject(ByVal strSQL As String) As Common.DbCommand

        Public MustOverride Function InternalCreateDataAdapter() As Common.DbDataAdapter

        ''' <summary>
        ''' Returns 0 on success, or the negative stage reached when an exception hit: -1 during
        ''' open, -2 while building the command or reader, -3 while reading, -4 while closing.
        ''' </summary>
        Public Function Dbok() As Integer
            Dbok = -1
            Try
                DBopen()
                Dbok = -2
                ' Runs a real lookup for a fixed article number, so the path through strSqlSelect,
                ' the table naming and the provider is tested as a whole.
                Dim strArtNo As String = "112115"
                Using cmd As Common.DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using dr As Common.DbDataReader = CreateDbDataReader(cmd)
                        Dbok = -3
                        dr.Read()
                    End Using
                End Using
                Dbok = -4
                DBclose()
                Dbok = 0
            Catch ex As Exception
                Call ShowExceptionMessage(ex)
                ' Only stages -2 and -3 had an open connection still owing a close; at -4 the
                ' close itself failed, so it is not retried.
                If Dbok = -2 Or Dbok = -3 Then DBclose()
            End Try
        End Function

        ''' <summary>
        ''' Overridable so that a provider whose SQL dialect writes booleans differently can replace
        ''' the literal.
        ''' </summary>
        Public Overridable Function SqlTrue() As String
            Return "1"
        End Function

        Public Overridable Function SqlFalse() As String
            Return "0"
        End Function

        ''' <summary>
        ''' Pairs the provider's adapter with the caller's command, so a Fill runs that command.
        ''' </summary>
        Public Function CreateDataAdapter(ByVal objCommand As Common.DbCommand) As Common.DbDataAdapter
            CreateDataAdapter = InternalCreateDataAdapter()
            CreateDataAdapter.SelectCommand = objCommand
        End Function

        ''' <summary>
        ''' The caller owns the returned reader and must dispose it before DBclose, as Dbok does
        ''' with Using.
        ''' </summary>
        Public Function CreateDbDataReader(ByVal objCommand As Common.DbCommand) As Common.DbDataReader
            CreateDbDataReader = objCommand.ExecuteReader()
        End Function

        ''' <summary>
        ''' Each call puts a new connection in m_conn. DBclose closes the connection opened last and
        ''' puts back the one before it, which an open dialog may still use.
        ''' </summary>
        Public Sub DBopen()
            m_connBefore.Push(m_conn)
            m_conn = CreateDbConnection()
            m_conn.Open()
        End Sub
        ''' <summary>
        ''' Without a matching DBopen, the pop hits an empty stack and throws
        ''' InvalidOperationException.
        ''' </summary>
        Public Sub DBclose()
            m_conn.Close()
            m_conn = m_connBefore.Pop()
        End Sub

        ''' <summary>
        ''' Maps a database null to the boxed Integer 0, so callers get a number instead of DBNull.
        ''' </summary>
        Private Function Value(ByVal dr As Common.DbDataReader, ByVal key As String) As Object
            If IsDBNull(dr(key)) Then
                Value = 0
            Else
                Value = dr(key)
            End If
        End Function

        ''' <summary>
        ''' Reads the two characters at positions 3 and 4 (1-based) of the clamp number and looks
        ''' them up as text, so "T0" to "T4" are valid codes. For example, "xx05…" gives 48.3.
        ''' </summary>
        Public Function GetLiRohrDMFromClampNo(ByVal strLiArtikel As String) As Double
            Dim strLiArtikelId As String = Mid(strLiArtikel, 3, 2)
            Select Case strLiArtikelId
                Case "01" : Return 21.3
                Case "02" : Return 26.9
                Case "03" : Return 33.7
                Case "04" : Return 42.4
                Case "05" : Return 48.3
                Case "06" : Return 60.3
                Case "07" : Return 73.0
                Case "08" : Return 76.1
                Case "09" : Return 88.9
                Case "10" : Return 108.0
                Case "11" : Return 114.3
                Case "13" : Return 133.0
                Case "14" : Return 139.7
                Case "16" : Return 159.0
                Case "17" : Return 168.3
                Case "19" : Return 193.7
                Case "22" : Return 219.1
                Case "24" : Return 244.5
                Case "26" : Return 267.0
                Case "27" : Return 273.0
                Case "32" : Return 323.9
                Case "36" : Return 355.6
                Case "37" : Return 368.0
                Case "38" : Return 377.0
                Case "41" : Return 406.4
                Case "42" : Return 419.0
                Case "46" : Return 457.2
                Case "51" : Return 508.0
                Case "56" : Return 558.8
                Case "61" : Return 609.6
                Case "66" : Return 660.4
                Case "71" : Return 711.2
                Case "76" : Return 762.0
                Case "81" : Return 812.8
                Case "86" : Return 864.0
                Case "91" : Return 914.4
                Case "97" : Return 965.0
                Case "T0" : Return 1016.0
                Case "T1" : Return 1067.0
                Case "T2" : Return 1118.0
                Case "T3" : Return 1168.0
                Case "T4" : Return 1219.0
                ' Any code not listed, including a too-short input where Mid yields fewer
                ' characters, throws with the method name and the code it read.
                Case Else
                    Dim strFuncName As String = Reflection.MethodBase.GetCurrentMethod().Name
                    Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0RohrIdX1NotDefined, strFuncName, strLiArtikelId))
            End Select
        End Function

        ''' <summary>
        ''' Starts from the first two characters and appends a suffix chosen by the first matching
        ''' branch, so branch order decides overlaps. For example, "161210" has third character "1",
        ''' not 8 or 9, and fifth character "1", which gives "16_15". An "-IP" ending beats every
        ''' other rule.
        ''' </summary>
        Public Function strLiTyp(ByVal strArtNo As String) As String
            strLiTyp = Left(strArtNo, 2)
            If Right(strArtNo, 3) = "-IP" Then
                strLiTyp = "__IP"
            ElseIf strLiTyp = "42" And Mid(strArtNo, 3, 2) = "00" Then
                strLiTyp &= "00"
            ElseIf (strLiTyp = "12" Or strLiTyp = "13" Or strLiTyp = "14") And Mid(strArtNo, 4, 1) = "9" Then
                strLiTyp = "12_9"
            ElseIf (strLiTyp = "12" Or strLiTyp = "13" Or strLiTyp = "14") And Mid(strArtNo, 4, 1) <> "9" Then
                strLiTyp = "12"
            ElseIf strLiTyp = "16" And (Mid(strArtNo, 3, 1) = "8" Or Mid(strArtNo, 3, 1) = "9") And (Right(strArtNo, 1) = "9" Or Right(strArtNo, 1) = "7" Or Right(strArtNo, 1) = "6") Then
                strLiTyp &= "_9"
            ElseIf strLiTyp = "16" And (Mid(strArtNo, 5, 1) = "1" Or Mid(strArtNo, 5, 1) = "5") Then
                strLiTyp &= "_15"
            ElseIf strLiTyp = "16" And (Mid(strArtNo, 5, 1) = "2" Or Mid(strArtNo, 5, 1) = "6") Then
                strLiTyp &= "_25"
            ElseIf strLiTyp = "19" And (Mid(strArtNo, 5, 1) = "3" Or Mid(strArtNo, 5, 1) = "4" Or Mid(strArtNo, 5, 1) = "7" Or Mid(strArtNo, 5, 1) = "8") Then
                strLiTyp &= "_G"
            ElseIf strLiTyp = "20" And Mid(strArtNo, 4, 1) = "2" Then
                strLiTyp &= "2"
            ElseIf strLiTyp = "20" And Mid(strArtNo, 4, 1) = "9" Then
                strLiTyp &= "9"
            ElseIf strLiTyp = "27" And Mid(strArtNo, 4, 1) = "2" Then
                strLiTyp &= "_2"
            ElseIf strLiTyp = "27" And Mid(strArtNo, 4, 1) = "9" Then
                strLiTyp &= "_9"
            ElseIf strLiTyp = "29" And Mid(strArtNo, 4, 1) <> "9" And (Mid(strArtNo, 5, 1) = "1" Or Mid(strArtNo, 5, 1) = "5") Then
                strLiTyp &= "_1"
            ElseIf strLiTyp = "29" And Mid(strArtNo, 4, 1) <> "9" And (Mid(strArtNo, 5, 1) = "2" Or Mid(strArtNo, 5, 1) = "6") Then
                strLiTyp &= "_2"
            ElseIf strLiTyp = "29" And Mid(strArtNo, 4, 1) = "9" Then
                strLiTyp &= "_9"
            ElseIf strLiTyp = "41" And Mid(strArtNo, 6, 1) < "3" Then
                strLiTyp &= "_1"
            ElseIf strLiTyp = "41" And Mid(strArtNo, 6, 1) >= "3" Then
                strLiTyp &= "_3"
            ElseIf strLiTyp = "42" And Mid(strArtNo, 3, 2) = "00" Then
                strLiTyp &= "_00"
            ElseIf strLiTyp = "42" And Mid(strArtNo, 5, 2) = "17" Then
                strLiTyp &= "_17"
            ElseIf strLiTyp = "44" And Mid(strArtNo, 5, 1) = "5" Then
                strLiTyp &= "_5"
            ElseIf strLiTyp = "49" And Mid(strArtNo, 5, 2) < "10" Then
                strLiTyp &= "_0"
            ElseIf strLiTyp = "49" And Mid(strArtNo, 6, 1) < "3" Then
                strLiTyp &= "_1"
            ElseIf strLiTyp = "49" And Mid(strArtNo, 6, 1) >= "3" Then
                strLiTyp &= "_2"
            ElseIf strLiTyp = "41" And Mid(strArtNo, 5, 2) = "17" Or strLiTyp = "53" Or strLiTyp = "54" Or strLiTyp = "57" Then
                strLiTyp &= "_" & Right(strArtNo, 2)
            ElseIf strLiTyp = "70" And Mid(strArtNo, 5, 2) = "13" Or strLiTyp = "70" And Mid(strArtNo, 5, 2) = "1D" Then
                strLiTyp &= "_LT"
            ElseIf strLiTyp = "79" And Mid(strArtNo, 5, 2) = "11" Or strLiTyp = "79" And Mid(strArtNo, 5, 2) = "21" Or strLiTyp = "79" And Mid(strArtNo, 5, 2) = "51" Or strLiTyp = "79" And Mid(strArtNo, 5, 2) = "61" Then
                strLiTyp &= "_11"
            ElseIf strLiTyp = "79" And Right(strArtNo, 1) = "5" Then
                strLiTyp &= "_15"
            ElseIf strLiTyp = "79" And Mid(strArtNo, 5, 2) = "19" Or strLiTyp = "79" And Mid(strArtNo, 5, 2) = "29" Or strLiTyp = "79" And Mid(strArtNo, 5, 2) = "59" Or strLiTyp = "79" And Mid(strArtNo, 5, 2) = "69" Then
                strLiTyp &= "_19"
            ElseIf strLiTyp = "79" And Mid(strArtNo, 5, 2) = "17" Or strLiTyp = "79" And Mid(strArtNo, 5, 2) = "27" Or strLiTyp = "79" And Mid(strArtNo, 5, 2) = "57" Or strLiTyp = "79" And Mid(strArtNo, 5, 2) = "67" Then
                strLiTyp &= "_17"
            ElseIf strLiTyp = "79" And Right(strArtNo, 1) = "6" Then
                strLiTyp &= "_26"
            ElseIf strLiTyp = "79" And Right(strArtNo, 1) = "7" Then
                strLiTyp &= "_37"
            ElseIf strLiTyp = "79" And (Mid(strArtNo, 5, 2) = "34" Or Mid(strArtNo, 5, 2) = "39" Or Mid(strArtNo, 5, 2) = "84" Or Mid(strArtNo, 5, 2) = "89") Then
                strLiTyp &= "_34_39"
            ElseIf strLiTyp = "44..5." And Mid(strArtNo, 5, 1) = "5" Then
                strLiTyp &= "_5"
            ElseIf strLiTyp = "58" And (Mid(strArtNo, 6, 1) = "1" Or Mid(strArtNo, 6, 1) = "2") Then
                strLiTyp &= "_12"
            ElseIf strLiTyp = "58" Then
                strLiTyp &= "_3456"
            ElseIf strLiTyp = "66" Or strLiTyp = "67" Then
                strLiTyp = "65"
            ElseIf strLiTyp = "76" And Mid(strArtNo, 3, 2) = "00" Then
                strLiTyp &= "0"
            ElseIf strLiTyp = "76" Then
                strLiTyp &= "1"
            End If
        End Function

        Public Function TableName(ByVal strArtNo As String) As String
            Return "TYP" & strLiTyp(strArtNo)
        End Function

        Public Function strSqlSelect(ByVal strArtNo As String) As String
            ' Doubles single quotes so the article number stays inside the string literal. The
            ' table name is inserted unquoted, as strLiTyp derived it.
            Return "SELECT * FROM " & TableName(strArtNo) & " WHERE (TypNr = '" & Replace(strArtNo, "'", "''") & "')"
        End Function

        ''' <summary>
        ''' Overridable so that each provider can supply its own rounding function name around the
        ''' given SQL expression.
        ''' </summary>
        Public Overridable Function SqlRound(s As String) As String
            Return "FLOOR( " & s & ")"
        End Function

    End Class
End Module
