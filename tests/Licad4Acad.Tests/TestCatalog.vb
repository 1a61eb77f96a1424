Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' Article rows for the catalogue that the build creates beside the plug-in: the tests insert their own.
''' </summary>
Public Module TestCatalog

    Private ReadOnly Property ConnectionString As String
        Get
            Dim file = IO.Path.Combine(IO.Path.GetDirectoryName(TestHost.PluginPath), "Dralavik3Dcatalog_db.fdb")
            Return "User=SYSDBA;Password=masterkey;Database=" & file & ";Dialect=3;ServerType=1"
        End Get
    End Property

    ''' <summary>Inserts one row: pairs of column name and value.</summary>
    Public Sub Insert(table As String, ParamArray columnsAndValues As Object())
        Using conn As New FbConnection(ConnectionString)
            conn.Open()
            Dim names As New List(Of String)
            Using cmd = conn.CreateCommand()
                For i = 0 To columnsAndValues.Length - 1 Step 2
                    names.Add(CStr(columnsAndValues(i)))
                    cmd.Parameters.AddWithValue("@p" & i, columnsAndValues(i + 1))
                Next
                cmd.CommandText = "INSERT INTO " & table & " (" & String.Join(", ", names) & ") VALUES (" &
                                  String.Join(", ", Enumerable.Range(0, names.Count).Select(Function(k) "@p" & (2 * k))) & ")"
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Deletes every row of the table.</summary>
    Public Sub Clear(table As String)
        Using conn As New FbConnection(ConnectionString)
            conn.Open()
            Using cmd = conn.CreateCommand()
                cmd.CommandText = "DELETE FROM " & table
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

End Module
