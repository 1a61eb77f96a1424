' Reads one catalog part's dimension record from a Firebird database and supplies the
' Firebird-specific objects that the shared data-access base class works with.
' LiDB_GetType79_34_39 appends a length filter to the query from strSqlSelect, runs it through
' CreateDbCommandObject and CreateDbDataReader, and copies the first row into a TYPE79_34_39
' structure. ClassDimDataDb overrides the factory members: CreateDbConnection finds the database
' file and returns a FirebirdClient connection. CreateDbCommandObject binds each command to the
' shared m_conn, so commands run on whatever connection m_conn holds when they are created.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Reflection
Imports System.Data.Common
Imports System.IO

Partial Module GlobalDbVar
#Region "database connection"

#Region "Firebird interface"

#Region "Provider FirebirdClient"
    Partial Public Class CustomPart3DdataDB

#Region "general implementations"
        ''' <summary>
        ''' Returns the row for strArtNo with the smallest L that is not below CurrentLdim, or
        ''' throws EPart3DdataDB when no row qualifies.
        ''' </summary>
        Public Function LiDB_GetType79_34_39(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE79_34_39
            Dim result As New TypeStructs.TYPE79_34_39
            ' The invariant culture keeps a decimal point in the SQL, so 12.5 becomes "12.5" and
            ' never "12,5". Ascending order puts the nearest length first: with rows L=10, 20 and
            ' 30 and CurrentLdim=15, the first row read has L=20.
            Dim strSQL As String = strSqlSelect(strArtNo) & " and ((L*1) >= " & CurrentLdim.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") order by L"
            Using tmpCommand As DbCommand = CreateDbCommandObject(strSQL)
                Using dataReader As DbDataReader = CreateDbDataReader(tmpCommand)
                    ' Only the first row is read, and any further rows are ignored.
                    If dataReader.Read Then
                        result.l = dataReader("l")
                        result.TypNr = dataReader("TypNr")
                        ' DBNull in the text columns becomes an empty string. The numeric columns
                        ' below are assigned directly, with implicit conversion allowed under
                        ' Option Strict Off.
                        If IsDBNull(dataReader("CAT_METRIC")) Then
                            result.CAT_METRIC = "" ' for (System.String)
                        Else
                            result.CAT_METRIC = dataReader("CAT_METRIC")
                        End If
                        If IsDBNull(dataReader("CAT_IMPERIAL")) Then
                            result.CAT_IMPERIAL = "" ' for (System.String)
                        Else
                            result.CAT_IMPERIAL = dataReader("CAT_IMPERIAL")
                        End If
                        If IsDBNull(dataReader("IS_NUCLEAR")) Then
                            result.IS_NUCLEAR = "" ' for (System.String)
                        Else
                            result.IS_NUCLEAR = dataReader("IS_NUCLEAR")
                        End If

                        result.l = dataReader("l")
                        result.U = dataReader("U")
                        result.w = dataReader("w")
                        result.s = dataReader("s")
                        result.B = dataReader("B")
                        result.e = dataReader("e")

                        result.r = dataReader("r")
                        result.c = dataReader("c")
                        result.v = dataReader("v")
                        result.t = dataReader("t")

                        result.P = dataReader("P")
                        result.Q = dataReader("Q")

                        Return result
                    Else
                        result = Nothing
                        Dim strText As String =
                            "Function " & Reflection.MethodBase.GetCurrentMethod().Name & ": Part " & strArtNo & " not found in data table ! " & "" &
                            vbCrLf & "SQL : " & """" & tmpCommand.CommandText & """"
                        ' The message holds the method name, the article number and the exact SQL
                        ' text, so the failed query can be reproduced.
                        Throw New EPart3DdataDB(strText)
                    End If
                End Using
            End Using
        End Function


#End Region


    End Class
#End Region

#Region "FIREBIRD"

    ''' <summary>
    '''         Class Database Implementation Firebird
    ''' </summary>
    Public NotInheritable Class ClassDimDataDb

        Inherits CustomPart3DdataDB

        ''' <summary>
        ''' The default database file name, looked for next to the plugin assembly when no
        ''' DatabaseName setting is given.
        ''' </summary>
        Const FIREBIRD_DB_FILENAME As String = "Dralavik3Dcatalog_db.fdb"

        Private Function GetFirebirdConnectionString(ByVal User As String,
                                                       ByVal Password As String,
                                                       ByVal Database As String,
                                                       ByVal DataSource As String,
                                                       ByVal Port As String,
                                                       ByVal Dialect As Integer,
                                                       ByVal Charset As String,
                                                       ByVal Role As String,
                                                       ByVal Connection_lifetime As Integer,
                                                       ByVal Pooling As Boolean,
                                                       ByVal MinPoolSize As Integer,
                                                       ByVal MaxPoolSize As Integer,
                                                       ByVal Packet_Size As Integer,
                                                       ByVal ServerType As Char) As String

            ' The returned string is built from User, Password, Database, Dialect and ServerType,
            ' in that key order.
            Return String.Format("User={0};Password={1};Database={2};Dialect={3};ServerType={4}",
                                    User,
                                    Password,
                                    Database,
                                    Dialect,
                                    ServerType)
        End Function

        Public Overrides Function CreateDbConnection() As System.Data.Common.DbConnection
            Dim strDBname As String
            ' A non-empty DatabaseName setting is used as given. Otherwise the path is the
            ' directory of the executing assembly's first module joined with FIREBIRD_DB_FILENAME.
            If (Not My.LicadAcadPlugInSettings.DatabaseName.Equals(String.Empty)) Then
                strDBname = My.LicadAcadPlugInSettings.DatabaseName
            Else
                strDBname = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName)
                strDBname = Path.Combine(strDBname, FIREBIRD_DB_FILENAME)
            End If

            ' The file is checked before any connection object exists, so a missing file fails
            ' here with a message that names the resolved path.
            If Not File.Exists(strDBname) Then
                Throw New Exception(String.Format(My.Resources.DatabaseFileX0NotFound, strDBname))
            End If

            Dim strServerType As String = "1"
            Dim User As String = "SYSDBA"
            Dim Database As String = strDBname
            Dim Password As String = "masterkey"
            Dim DataSource As String = ""
            Dim Port As String = ""
            Dim Dialect As Integer = 3
            Dim Charset As String = "NONE"
            Dim Role As String = ""
            Dim Connection_lifetime As Integer = 15
            Dim Pooling As Boolean = True
            Dim MinPoolSize As Integer = 0
            Dim MaxPoolSize As Integer = 50
            Dim Packet_Size As Integer = 8192
            ' Under Option Strict Off, the one-character string "1" converts implicitly to the
            ' Char '1'.
            Dim ServerType As Char = strServerType

            ' The FbConnection is returned without being opened, and opening and disposing it are
            ' left to the caller.
            Return New FirebirdSql.Data.FirebirdClient.FbConnection(GetFirebirdConnectionString(
                User, Password, Database, DataSource, Port, Dialect, Charset, Role, Connection_lifetime, Pooling,
                MinPoolSize, MaxPoolSize, Packet_Size, ServerType))

        End Function
        Public Overrides Function CreateDbCommandObject(ByVal strSQL As String) As DbCommand
            ' The command is attached to the shared m_conn instead of a fresh connection from
            ' CreateDbConnection.
            Return New FirebirdSql.Data.FirebirdClient.FbCommand() With {
                    .CommandText = strSQL,
                    .Connection = m_conn
                }
        End Function
        Public Overrides Function InternalCreateDataAdapter() As System.Data.Common.DbDataAdapter
            ' The adapter is created with no select command, so one must be assigned before it can
            ' fill anything.
            Return New FirebirdSql.Data.FirebirdClient.FbDataAdapter()
        End Function

        Public Overrides ReadOnly Property FileOpenDialogFilter() As String
            Get
                ' The text uses the description|pattern format of a file-dialog filter.
                Return "Firebird database files (*.fdb)|*.fdb"
            End Get
        End Property

        Public Overrides ReadOnly Property order_by_TypNr() As String
            Get
                ' The value is assigned through the property name, which serves as the return
                ' value.
                order_by_TypNr = "order by TypNr"
            End Get
        End Property

    End Class

#End Region

#End Region


#End Region 'database connection

End Module
