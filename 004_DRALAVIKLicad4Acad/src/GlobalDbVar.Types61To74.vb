' Loads one catalog row per article number and copies its columns into a typed structure, with one
' method per part type. Every method follows the same path. It builds a command from
' strSqlSelect(strArtNo) through CreateDbCommandObject and opens a reader with CreateDbDataReader.
' It then looks only at the first row, maps the three catalog text columns with DBNull turned into
' empty strings, and converts the columns specific to that type. Nested Using blocks dispose the
' reader and then the command on every exit, whether the method returns or throws. When no row
' comes back, LiDB_GetType70_LT returns Nothing and every other method throws EPart3DdataDB,
' naming itself, the article number and the SQL text.
Option Strict Off
Option Explicit On 

Imports System.Data.OleDb

Imports FirebirdSql.Data.FirebirdClient

Imports LICAD.Acad
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Data.Common
Imports Dralavik.Base.Model
Imports Dralavik.Base.Integration.Acad
Imports System.Reflection

Partial Module GlobalDbVar

        Partial Public MustInherit Class CustomPart3DdataDB

            ''' <summary>
            ''' Returns the first row matched for strArtNo as a TYPE61. result is filled field by
            ''' field without New, so it is a structure whose fields start at their defaults until
            ''' assigned.
            ''' </summary>
            Public Function LiDB_GetType61(ByVal strArtNo As String) As TypeStructs.TYPE61
                Dim result As TypeStructs.TYPE61
                ' The query text comes from strSqlSelect for this article number. The not-found
                ' message quotes cmd.CommandText, so the exact query can be rerun by hand when a
                ' lookup fails.
                Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using reader As DbDataReader = CreateDbDataReader(cmd)
                        ' Only the first row is used. If the query matches several rows for one
                        ' article number, the others are silently ignored and no duplicate is
                        ' reported.
                        If reader.Read() Then
                            ' TypNr is converted without a DBNull check, unlike the three catalog
                            ' columns below. A NULL TypNr makes CStr throw InvalidCastException
                            ' instead of yielding an empty string.
                            result.TypNr = CStr(reader("TypNr"))
                            ' A NULL CAT_METRIC becomes "", so after a hit the three catalog
                            ' fields are never Nothing and can be compared or concatenated
                            ' directly.
                            If IsDBNull(reader("CAT_METRIC")) Then
                                result.CAT_METRIC = ""
                            Else
                                result.CAT_METRIC = CStr(reader("CAT_METRIC"))
                            End If
                            If IsDBNull(reader("CAT_IMPERIAL")) Then
                                result.CAT_IMPERIAL = ""
                            Else
                                result.CAT_IMPERIAL = CStr(reader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(reader("IS_NUCLEAR")) Then
                                result.IS_NUCLEAR = ""
                            Else
                                result.IS_NUCLEAR = CStr(reader("IS_NUCLEAR"))
                            End If
                            ' The dimension columns are converted with CDbl and no null check. A
                            ' NULL in any of them throws InvalidCastException, and the whole
                            ' lookup fails even though the row exists. A numeric column holding
                            ' 12.5 arrives as the Double 12.5.
                            result.D1 = CDbl(reader("D1"))
                            result.k = CDbl(reader("k"))
                            result.F = CDbl(reader("F"))
                            result.L1 = CDbl(reader("L1"))
                            result.a = CDbl(reader("a"))
                            result.x = CDbl(reader("x"))
                            result.e = CDbl(reader("e"))
                            result.c = CDbl(reader("c"))
                            result.g = CDbl(reader("g"))
                            ' Returning from inside both Using blocks still disposes the reader
                            ' and then the command before the caller receives the structure.
                            Return result
                        End If
                        ' GetCurrentMethod().Name yields "LiDB_GetType61" here. For article "X"
                        ' the message becomes "Function LiDB_GetType61: Part X not found in data
                        ' table ! ", followed by a line break and the quoted SQL.
                        Dim strFunction As String = MethodBase.GetCurrentMethod().Name
                        ' The throw happens inside the Using blocks, so cmd.CommandText is read
                        ' while the command is still alive, and both objects are disposed as the
                        ' exception leaves the method.
                        Throw New EPart3DdataDB("Function " & strFunction & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & cmd.CommandText & """")
                    End Using
                End Using
            End Function

            ''' <summary>
            ''' Returns TYPE62 for strArtNo. It follows the same read, map and throw-on-miss
            ''' sequence as LiDB_GetType61, but fills only a, B and x after the shared catalog
            ''' columns.
            ''' </summary>
            Public Function LiDB_GetType62(ByVal strArtNo As String) As TypeStructs.TYPE62
                Dim result As TypeStructs.TYPE62
                Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using reader As DbDataReader = CreateDbDataReader(cmd)
                        ' Reaching the code after this If means Read returned False, meaning the
                        ' query produced no row at all.
                        If reader.Read() Then
                            result.TypNr = CStr(reader("TypNr"))
                            If IsDBNull(reader("CAT_METRIC")) Then
                                result.CAT_METRIC = ""
                            Else
                                result.CAT_METRIC = CStr(reader("CAT_METRIC"))
                            End If
                            If IsDBNull(reader("CAT_IMPERIAL")) Then
                                result.CAT_IMPERIAL = ""
                            Else
                                result.CAT_IMPERIAL = CStr(reader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(reader("IS_NUCLEAR")) Then
                                result.IS_NUCLEAR = ""
                            Else
                                result.IS_NUCLEAR = CStr(reader("IS_NUCLEAR"))
                            End If
                            ' These three conversions use the reader indexer directly, so a NULL
                            ' in a, B or x raises InvalidCastException rather than producing 0.
                            result.a = CDbl(reader("a"))
                            result.B = CDbl(reader("B"))
                            result.x = CDbl(reader("x"))
                            Return result
                        End If
                        ' The method name is taken at runtime, so the error text stays accurate if
                        ' this block is copied into another LiDB_GetType method.
                        Dim strFunction As String = MethodBase.GetCurrentMethod().Name
                        Throw New EPart3DdataDB("Function " & strFunction & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & cmd.CommandText & """")
                    End Using
                End Using
            End Function

            ''' <summary>
            ''' Returns TYPE63 for strArtNo with the dimension fields M, G, S, H and Gew. A missing
            ''' row raises EPart3DdataDB.
            ''' </summary>
            Public Function LiDB_GetType63(ByVal strArtNo As String) As TypeStructs.TYPE63
                Dim result As TypeStructs.TYPE63
                Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using reader As DbDataReader = CreateDbDataReader(cmd)
                        If reader.Read() Then
                            result.TypNr = CStr(reader("TypNr"))
                            If IsDBNull(reader("CAT_METRIC")) Then
                                result.CAT_METRIC = ""
                            Else
                                result.CAT_METRIC = CStr(reader("CAT_METRIC"))
                            End If
                            If IsDBNull(reader("CAT_IMPERIAL")) Then
                                result.CAT_IMPERIAL = ""
                            Else
                                result.CAT_IMPERIAL = CStr(reader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(reader("IS_NUCLEAR")) Then
                                result.IS_NUCLEAR = ""
                            Else
                                result.IS_NUCLEAR = CStr(reader("IS_NUCLEAR"))
                            End If
                            ' Each of these columns must be non-NULL and convertible to Double.
                            ' Otherwise CDbl throws and no partial structure is returned.
                            result.M = CDbl(reader("M"))
                            result.G = CDbl(reader("G"))
                            result.S = CDbl(reader("S"))
                            result.H = CDbl(reader("H"))
                            ' Gew is read the same way as the dimensions. A stored value of 3
                            ' arrives as 3.0 in the structure.
                            result.Gew = CDbl(reader("Gew"))
                            Return result
                        End If
                        Dim strFunction As String = MethodBase.GetCurrentMethod().Name
                        Throw New EPart3DdataDB("Function " & strFunction & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & cmd.CommandText & """")
                    End Using
                End Using
            End Function

            ''' <summary>
            ''' Returns TYPE64 for strArtNo. It reads the same two columns, a and B, as
            ''' LiDB_GetType72, but into its own structure type.
            ''' </summary>
            Public Function LiDB_GetType64(ByVal strArtNo As String) As TypeStructs.TYPE64
                Dim result As TypeStructs.TYPE64
                Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using reader As DbDataReader = CreateDbDataReader(cmd)
                        If reader.Read() Then
                            result.TypNr = CStr(reader("TypNr"))
                            If IsDBNull(reader("CAT_METRIC")) Then
                                result.CAT_METRIC = ""
                            Else
                                result.CAT_METRIC = CStr(reader("CAT_METRIC"))
                            End If
                            If IsDBNull(reader("CAT_IMPERIAL")) Then
                                result.CAT_IMPERIAL = ""
                            Else
                                result.CAT_IMPERIAL = CStr(reader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(reader("IS_NUCLEAR")) Then
                                result.IS_NUCLEAR = ""
                            Else
                                result.IS_NUCLEAR = CStr(reader("IS_NUCLEAR"))
                            End If
                            ' Only a and B are mapped. Any other columns the query returns are
                            ' ignored.
                            result.a = CDbl(reader("a"))
                            result.B = CDbl(reader("B"))
                            Return result
                        End If
                        Dim strFunction As String = MethodBase.GetCurrentMethod().Name
                        Throw New EPart3DdataDB("Function " & strFunction & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & cmd.CommandText & """")
                    End Using
                End Using
            End Function

            ''' <summary>
            ''' Returns TYPE65 for strArtNo with the fields l and D2. A missing row raises
            ''' EPart3DdataDB.
            ''' </summary>
            Public Function LiDB_GetType65(ByVal strArtNo As String) As TypeStructs.TYPE65
                Dim result As TypeStructs.TYPE65
                Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using reader As DbDataReader = CreateDbDataReader(cmd)
                        If reader.Read() Then
                            result.TypNr = CStr(reader("TypNr"))
                            If IsDBNull(reader("CAT_METRIC")) Then
                                result.CAT_METRIC = ""
                            Else
                                result.CAT_METRIC = CStr(reader("CAT_METRIC"))
                            End If
                            If IsDBNull(reader("CAT_IMPERIAL")) Then
                                result.CAT_IMPERIAL = ""
                            Else
                                result.CAT_IMPERIAL = CStr(reader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(reader("IS_NUCLEAR")) Then
                                result.IS_NUCLEAR = ""
                            Else
                                result.IS_NUCLEAR = CStr(reader("IS_NUCLEAR"))
                            End If
                            ' The lowercase column name "l" is looked up exactly as written, next
                            ' to the mixed-case "D2". Both must be present in the result set, or
                            ' the reader indexer throws.
                            result.l = CDbl(reader("l"))
                            result.D2 = CDbl(reader("D2"))
                            Return result
                        End If
                        Dim strFunction As String = MethodBase.GetCurrentMethod().Name
                        Throw New EPart3DdataDB("Function " & strFunction & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & cmd.CommandText & """")
                    End Using
                End Using
            End Function

            ''' <summary>
            ''' Returns TYPE70_LT for strArtNo. Unlike every other method here, it does not throw
            ''' when no row matches, so callers must test the result themselves.
            ''' </summary>
            Public Function LiDB_GetType70_LT(ByVal strArtNo As String) As TypeStructs.TYPE70_LT
                Dim result As TypeStructs.TYPE70_LT
                Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using reader As DbDataReader = CreateDbDataReader(cmd)
                        If reader.Read() Then
                            result.TypNr = CStr(reader("TypNr"))
                            If IsDBNull(reader("CAT_METRIC")) Then
                                result.CAT_METRIC = ""
                            Else
                                result.CAT_METRIC = CStr(reader("CAT_METRIC"))
                            End If
                            If IsDBNull(reader("CAT_IMPERIAL")) Then
                                result.CAT_IMPERIAL = ""
                            Else
                                result.CAT_IMPERIAL = CStr(reader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(reader("IS_NUCLEAR")) Then
                                result.IS_NUCLEAR = ""
                            Else
                                result.IS_NUCLEAR = CStr(reader("IS_NUCLEAR"))
                            End If
                            ' T and L1 are read through the Value helper instead of the reader
                            ' indexer, as in LiDB_GetType70, and the helper's result is then
                            ' converted with CDbl.
                            result.T = CDbl(Value(reader, "T"))
                            result.L1 = CDbl(Value(reader, "L1"))
                            Return result
                        End If
                        ' A miss returns Nothing. For this structure that is a default instance:
                        ' TypNr and the catalog fields are Nothing rather than "", and T and L1
                        ' are 0. A TypNr of Nothing therefore marks a missing part, because a hit
                        ' always stores a string there.
                        Return Nothing
                    End Using
                End Using
            End Function

            ''' <summary>
            ''' Returns TYPE70 for strArtNo. Its columns are read through the Value helper like
            ''' those of LiDB_GetType70_LT, but a miss throws EPart3DdataDB instead of returning
            ''' Nothing.
            ''' </summary>
            Public Function LiDB_GetType70(ByVal strArtNo As String) As TypeStructs.TYPE70
                Dim result As TypeStructs.TYPE70
                Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using reader As DbDataReader = CreateDbDataReader(cmd)
                        If reader.Read() Then
                            result.TypNr = CStr(reader("TypNr"))
                            If IsDBNull(reader("CAT_METRIC")) Then
                                result.CAT_METRIC = ""
                            Else
                                result.CAT_METRIC = CStr(reader("CAT_METRIC"))
                            End If
                            If IsDBNull(reader("CAT_IMPERIAL")) Then
                                result.CAT_IMPERIAL = ""
                            Else
                                result.CAT_IMPERIAL = CStr(reader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(reader("IS_NUCLEAR")) Then
                                result.IS_NUCLEAR = ""
                            Else
                                result.IS_NUCLEAR = CStr(reader("IS_NUCLEAR"))
                            End If
                            ' Variante and Gln go through CInt, which rounds half to even when
                            ' given a fractional number. A value of 2.5 becomes 2 and 3.5 becomes
                            ' 4. A value outside the Integer range throws OverflowException.
                            result.Variante = CInt(Value(reader, "Variante"))
                            ' The remaining fields use CDbl, so D, DA, A, B, C, H, Gla and Glb
                            ' keep any fractional part exactly as the helper returns it.
                            result.D = CDbl(Value(reader, "D"))
                            result.DA = CDbl(Value(reader, "DA"))
                            result.A = CDbl(Value(reader, "A"))
                            result.B = CDbl(Value(reader, "B"))
                            result.C = CDbl(Value(reader, "C"))
                            result.H = CDbl(Value(reader, "H"))
                            ' Gln is the second integer field. It sits between the Double fields H
                            ' and Gla, so each field's conversion must match its declared type in
                            ' TYPE70.
                            result.Gln = CInt(Value(reader, "Gln"))
                            result.Gla = CDbl(Value(reader, "Gla"))
                            result.Glb = CDbl(Value(reader, "Glb"))
                            Return result
                        End If
                        ' This is the throwing path for a missing row. It differs deliberately
                        ' from the Return Nothing in LiDB_GetType70_LT just above.
                        Dim strFunction As String = MethodBase.GetCurrentMethod().Name
                        Throw New EPart3DdataDB("Function " & strFunction & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & cmd.CommandText & """")
                    End Using
                End Using
            End Function

            ''' <summary>
            ''' Returns TYPE71 for strArtNo with ten numeric fields, from e through ANZ. A missing
            ''' row raises EPart3DdataDB.
            ''' </summary>
            Public Function LiDB_GetType71(ByVal strArtNo As String) As TypeStructs.TYPE71
                Dim result As TypeStructs.TYPE71
                Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using reader As DbDataReader = CreateDbDataReader(cmd)
                        If reader.Read() Then
                            result.TypNr = CStr(reader("TypNr"))
                            If IsDBNull(reader("CAT_METRIC")) Then
                                result.CAT_METRIC = ""
                            Else
                                result.CAT_METRIC = CStr(reader("CAT_METRIC"))
                            End If
                            If IsDBNull(reader("CAT_IMPERIAL")) Then
                                result.CAT_IMPERIAL = ""
                            Else
                                result.CAT_IMPERIAL = CStr(reader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(reader("IS_NUCLEAR")) Then
                                result.IS_NUCLEAR = ""
                            Else
                                result.IS_NUCLEAR = CStr(reader("IS_NUCLEAR"))
                            End If
                            ' The column names are case-sensitive in how they are written here.
                            ' For example, "t" and "U" must resolve in the reader alongside "F"
                            ' and "L1".
                            result.e = CDbl(reader("e"))
                            result.a = CDbl(reader("a"))
                            result.a1 = CDbl(reader("a1"))
                            result.b1 = CDbl(reader("b1"))
                            result.F = CDbl(reader("F"))
                            result.t = CDbl(reader("t"))
                            result.U = CDbl(reader("U"))
                            result.L1 = CDbl(reader("L1"))
                            ' n and ANZ are converted with CDbl like the other fields, unlike the
                            ' CInt fields of LiDB_GetType70, so a stored 4 arrives as 4.0.
                            result.n = CDbl(reader("n"))
                            result.ANZ = CDbl(reader("ANZ"))
                            Return result
                        End If
                        Dim strFunction As String = MethodBase.GetCurrentMethod().Name
                        Throw New EPart3DdataDB("Function " & strFunction & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & cmd.CommandText & """")
                    End Using
                End Using
            End Function

            ''' <summary>
            ''' Returns TYPE72 for strArtNo, reading the same a and B columns as LiDB_GetType64 into
            ''' a separate structure type.
            ''' </summary>
            Public Function LiDB_GetType72(ByVal strArtNo As String) As TypeStructs.TYPE72
                Dim result As TypeStructs.TYPE72
                Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using reader As DbDataReader = CreateDbDataReader(cmd)
                        If reader.Read() Then
                            result.TypNr = CStr(reader("TypNr"))
                            If IsDBNull(reader("CAT_METRIC")) Then
                                result.CAT_METRIC = ""
                            Else
                                result.CAT_METRIC = CStr(reader("CAT_METRIC"))
                            End If
                            If IsDBNull(reader("CAT_IMPERIAL")) Then
                                result.CAT_IMPERIAL = ""
                            Else
                                result.CAT_IMPERIAL = CStr(reader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(reader("IS_NUCLEAR")) Then
                                result.IS_NUCLEAR = ""
                            Else
                                result.IS_NUCLEAR = CStr(reader("IS_NUCLEAR"))
                            End If
                            ' A NULL in either column throws, so a TYPE72 is only returned when
                            ' both dimensions are present.
                            result.a = CDbl(reader("a"))
                            result.B = CDbl(reader("B"))
                            Return result
                        End If
                        Dim strFunction As String = MethodBase.GetCurrentMethod().Name
                        Throw New EPart3DdataDB("Function " & strFunction & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & cmd.CommandText & """")
                    End Using
                End Using
            End Function

            ''' <summary>
            ''' Returns TYPE73 for strArtNo with eight dimension fields. Several of them (a, e, k,
            ''' D1, g, F, c) share names with TYPE61 but belong to this structure type.
            ''' </summary>
            Public Function LiDB_GetType73(ByVal strArtNo As String) As TypeStructs.TYPE73
                Dim result As TypeStructs.TYPE73
                Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using reader As DbDataReader = CreateDbDataReader(cmd)
                        If reader.Read() Then
                            result.TypNr = CStr(reader("TypNr"))
                            If IsDBNull(reader("CAT_METRIC")) Then
                                result.CAT_METRIC = ""
                            Else
                                result.CAT_METRIC = CStr(reader("CAT_METRIC"))
                            End If
                            If IsDBNull(reader("CAT_IMPERIAL")) Then
                                result.CAT_IMPERIAL = ""
                            Else
                                result.CAT_IMPERIAL = CStr(reader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(reader("IS_NUCLEAR")) Then
                                result.IS_NUCLEAR = ""
                            Else
                                result.IS_NUCLEAR = CStr(reader("IS_NUCLEAR"))
                            End If
                            ' The order of assignment has no effect on the result. Each field is
                            ' read independently by column name from the same row.
                            result.a = CDbl(reader("a"))
                            result.e = CDbl(reader("e"))
                            result.k = CDbl(reader("k"))
                            result.D1 = CDbl(reader("D1"))
                            result.g = CDbl(reader("g"))
                            ' The lowercase "h" is read here, while LiDB_GetType63 reads an
                            ' uppercase "H" into its own structure.
                            result.h = CDbl(reader("h"))
                            result.F = CDbl(reader("F"))
                            result.c = CDbl(reader("c"))
                            Return result
                        End If
                        Dim strFunction As String = MethodBase.GetCurrentMethod().Name
                        Throw New EPart3DdataDB("Function " & strFunction & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & cmd.CommandText & """")
                    End Using
                End Using
            End Function

            ''' <summary>
            ''' Returns TYPE74 for strArtNo with only a and e after the shared catalog columns. A
            ''' missing row raises EPart3DdataDB.
            ''' </summary>
            Public Function LiDB_GetType74(ByVal strArtNo As String) As TypeStructs.TYPE74
                Dim result As TypeStructs.TYPE74
                Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                    Using reader As DbDataReader = CreateDbDataReader(cmd)
                        If reader.Read() Then
                            result.TypNr = CStr(reader("TypNr"))
                            If IsDBNull(reader("CAT_METRIC")) Then
                                result.CAT_METRIC = ""
                            Else
                                result.CAT_METRIC = CStr(reader("CAT_METRIC"))
                            End If
                            If IsDBNull(reader("CAT_IMPERIAL")) Then
                                result.CAT_IMPERIAL = ""
                            Else
                                result.CAT_IMPERIAL = CStr(reader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(reader("IS_NUCLEAR")) Then
                                result.IS_NUCLEAR = ""
                            Else
                                result.IS_NUCLEAR = CStr(reader("IS_NUCLEAR"))
                            End If
                            ' Both conversions need non-NULL numeric columns. If either is NULL,
                            ' CDbl throws before the structure is returned.
                            result.a = CDbl(reader("a"))
                            result.e = CDbl(reader("e"))
                            Return result
                        End If
                        ' As in every throwing method here, the message carries the method name,
                        ' the article number and the executed SQL, so a failed lookup can be
                        ' traced to its query.
                        Dim strFunction As String = MethodBase.GetCurrentMethod().Name
                        Throw New EPart3DdataDB("Function " & strFunction & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & cmd.CommandText & """")
                    End Using
                End Using
            End Function

        End Class

End Module
