' Loads the first database row for an article number and copies its columns into the matching
' TypeStructs record, one method per part type. Every method takes the same path: strSqlSelect
' builds the SQL from the article number, CreateDbCommandObject wraps it, CreateDbDataReader runs
' it, and a single Read decides between filling the record and throwing. The text columns
' CAT_METRIC, CAT_IMPERIAL and IS_NUCLEAR map DBNull to an empty string, while the other columns
' are copied as read. When no row comes back, an EPart3DdataDB is raised whose message carries the
' method name, the article number and the SQL text. Only LiDB_GetType29 reshapes values after
' reading them, choosing columns by a character of the article number.
Imports System.Data.Common

Partial Module GlobalDbVar
    Partial Public MustInherit Class CustomPart3DdataDB

        ''' <summary>
        ''' Returns the record for one article number with TypNr, the three catalogue text fields
        ''' and the columns r, F, SG and k, or throws when the query yields no row.
        ''' </summary>
        Public Function LiDB_GetType209(ByVal strArtNo As String) As TypeStructs.TYPE209
            ' The nested Using blocks dispose the reader before the command, and both run even
            ' when the not-found exception below leaves the method.
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using reader As DbDataReader = CreateDbDataReader(cmd)
                    ' Read is called once, so only the first returned row is used and any further
                    ' rows are ignored; an empty result goes to the Else branch.
                    If reader.Read Then
                        ' The result is built in the function's own return variable, field by
                        ' field, and TypNr is copied without a DBNull check, so the row must hold
                        ' a value there.
                        LiDB_GetType209.TypNr = reader.Item("TypNr")
                        ' A DBNull here becomes an empty string, so callers of this record see ""
                        ' rather than DBNull for a missing catalogue entry.
                        If IsDBNull(reader.Item("CAT_METRIC")) Then
                            LiDB_GetType209.CAT_METRIC = ""
                        Else
                            LiDB_GetType209.CAT_METRIC = reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(reader.Item("CAT_IMPERIAL")) Then
                            LiDB_GetType209.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType209.CAT_IMPERIAL = reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(reader.Item("IS_NUCLEAR")) Then
                            LiDB_GetType209.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType209.IS_NUCLEAR = reader.Item("IS_NUCLEAR")
                        End If
                        ' These dimension columns have no DBNull guard, so the table is expected
                        ' to hold a value in each of them for every article.
                        LiDB_GetType209.r = reader.Item("r")
                        LiDB_GetType209.F = reader.Item("F")
                        LiDB_GetType209.SG = reader.Item("SG")
                        LiDB_GetType209.k = reader.Item("k")
                    Else
                        ' The method name is taken at run time, so the message names
                        ' LiDB_GetType209 without a hard-coded string.
                        Dim strcurrentmethod$ = System.Reflection.MethodBase.GetCurrentMethod.Name
                        ' The message is built while cmd is still open inside the Using, so its
                        ' CommandText can be shown; the four arguments fill the resource string's
                        ' placeholders, with vbCrLf putting the SQL on its own line.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX34, strcurrentmethod, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Same lookup as the other readers, filling the dimension fields x, a, e, B and h for this
        ''' part type.
        ''' </summary>
        Public Function LiDB_GetType21(ByVal strArtNo As String) As TypeStructs.TYPE21
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                ' A column name missing from the result set makes the named reader.Item lookup
                ' throw, so the SQL from strSqlSelect must return every column read below.
                Using reader As DbDataReader = CreateDbDataReader(cmd)
                    If reader.Read Then
                        LiDB_GetType21.TypNr = reader.Item("TypNr")
                        If IsDBNull(reader.Item("CAT_METRIC")) Then
                            LiDB_GetType21.CAT_METRIC = ""
                        Else
                            LiDB_GetType21.CAT_METRIC = reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(reader.Item("CAT_IMPERIAL")) Then
                            LiDB_GetType21.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType21.CAT_IMPERIAL = reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(reader.Item("IS_NUCLEAR")) Then
                            LiDB_GetType21.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType21.IS_NUCLEAR = reader.Item("IS_NUCLEAR")
                        End If
                        ' Copied straight from the reader, so a DBNull in any of these five
                        ' columns is not turned into a default value.
                        LiDB_GetType21.x = reader.Item("x")
                        LiDB_GetType21.a = reader.Item("a")
                        LiDB_GetType21.e = reader.Item("e")
                        LiDB_GetType21.B = reader.Item("B")
                        LiDB_GetType21.h = reader.Item("h")
                    Else
                        ' Reached only when Read found no row for strArtNo.
                        Dim strcurrentmethod$ = System.Reflection.MethodBase.GetCurrentMethod.Name
                        ' Each method formats its own resource string, but all of them take the
                        ' same four arguments in the same order.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX35, strcurrentmethod, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Reads eight dimension columns for this part type, including r, SG and D2, after the
        ''' shared TypNr and catalogue text fields.
        ''' </summary>
        Public Function LiDB_GetType22(ByVal strArtNo As String) As TypeStructs.TYPE22
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using reader As DbDataReader = CreateDbDataReader(cmd)
                    ' Missing rows end in the exception below rather than in a record with default
                    ' values.
                    If reader.Read Then
                        LiDB_GetType22.TypNr = reader.Item("TypNr")
                        If IsDBNull(reader.Item("CAT_METRIC")) Then
                            LiDB_GetType22.CAT_METRIC = ""
                        Else
                            LiDB_GetType22.CAT_METRIC = reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(reader.Item("CAT_IMPERIAL")) Then
                            LiDB_GetType22.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType22.CAT_IMPERIAL = reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(reader.Item("IS_NUCLEAR")) Then
                            LiDB_GetType22.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType22.IS_NUCLEAR = reader.Item("IS_NUCLEAR")
                        End If
                        ' The order of these assignments does not matter, since each one reads a
                        ' different named column from the same row.
                        LiDB_GetType22.h = reader.Item("h")
                        LiDB_GetType22.c = reader.Item("c")
                        LiDB_GetType22.r = reader.Item("r")
                        LiDB_GetType22.SG = reader.Item("SG")
                        LiDB_GetType22.D2 = reader.Item("D2")
                        LiDB_GetType22.a = reader.Item("a")
                        LiDB_GetType22.e = reader.Item("e")
                        LiDB_GetType22.x = reader.Item("x")
                    Else
                        Dim strcurrentmethod$ = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX36, strcurrentmethod, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Smallest of these readers: beyond the shared fields it copies only x, a and h.
        ''' </summary>
        Public Function LiDB_GetType25(ByVal strArtNo As String) As TypeStructs.TYPE25
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using reader As DbDataReader = CreateDbDataReader(cmd)
                    If reader.Read Then
                        LiDB_GetType25.TypNr = reader.Item("TypNr")
                        If IsDBNull(reader.Item("CAT_METRIC")) Then
                            LiDB_GetType25.CAT_METRIC = ""
                        Else
                            LiDB_GetType25.CAT_METRIC = reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(reader.Item("CAT_IMPERIAL")) Then
                            LiDB_GetType25.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType25.CAT_IMPERIAL = reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(reader.Item("IS_NUCLEAR")) Then
                            LiDB_GetType25.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType25.IS_NUCLEAR = reader.Item("IS_NUCLEAR")
                        End If
                        ' No DBNull check on these three columns, so each must be filled for the
                        ' article.
                        LiDB_GetType25.x = reader.Item("x")
                        LiDB_GetType25.a = reader.Item("a")
                        LiDB_GetType25.h = reader.Item("h")
                    Else
                        Dim strcurrentmethod$ = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX37, strcurrentmethod, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Fills a, B, D2, h and x; the not-found path formats its own resource string, like each
        ''' method in this group.
        ''' </summary>
        Public Function LiDB_GetType26(ByVal strArtNo As String) As TypeStructs.TYPE26
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using reader As DbDataReader = CreateDbDataReader(cmd)
                    ' Only one row is consumed, so duplicate rows for the same article number do
                    ' not change the result.
                    If reader.Read Then
                        LiDB_GetType26.TypNr = reader.Item("TypNr")
                        If IsDBNull(reader.Item("CAT_METRIC")) Then
                            LiDB_GetType26.CAT_METRIC = ""
                        Else
                            LiDB_GetType26.CAT_METRIC = reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(reader.Item("CAT_IMPERIAL")) Then
                            LiDB_GetType26.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType26.CAT_IMPERIAL = reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(reader.Item("IS_NUCLEAR")) Then
                            LiDB_GetType26.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType26.IS_NUCLEAR = reader.Item("IS_NUCLEAR")
                        End If
                        ' Column names are looked up as written here, with no fallback if a name
                        ' differs in the table.
                        LiDB_GetType26.a = reader.Item("a")
                        LiDB_GetType26.B = reader.Item("B")
                        LiDB_GetType26.D2 = reader.Item("D2")
                        LiDB_GetType26.h = reader.Item("h")
                        LiDB_GetType26.x = reader.Item("x")
                    Else
                        Dim strcurrentmethod$ = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX39, strcurrentmethod, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Reads the widest set of dimension columns in this group, ten of them, from e through s.
        ''' </summary>
        Public Function LiDB_GetType27_2(ByVal strArtNo As String) As TypeStructs.TYPE27_2
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using reader As DbDataReader = CreateDbDataReader(cmd)
                    If reader.Read Then
                        LiDB_GetType27_2.TypNr = reader.Item("TypNr")
                        If IsDBNull(reader.Item("CAT_METRIC")) Then
                            LiDB_GetType27_2.CAT_METRIC = ""
                        Else
                            LiDB_GetType27_2.CAT_METRIC = reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(reader.Item("CAT_IMPERIAL")) Then
                            LiDB_GetType27_2.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType27_2.CAT_IMPERIAL = reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(reader.Item("IS_NUCLEAR")) Then
                            LiDB_GetType27_2.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType27_2.IS_NUCLEAR = reader.Item("IS_NUCLEAR")
                        End If
                        ' All ten assignments copy the value read, so a DBNull in any of these
                        ' columns is not replaced by a default.
                        LiDB_GetType27_2.e = reader.Item("e")
                        LiDB_GetType27_2.h = reader.Item("h")
                        LiDB_GetType27_2.c = reader.Item("c")
                        LiDB_GetType27_2.F = reader.Item("F")
                        LiDB_GetType27_2.f1 = reader.Item("f1")
                        LiDB_GetType27_2.r = reader.Item("r")
                        LiDB_GetType27_2.D1 = reader.Item("D1")
                        LiDB_GetType27_2.D2 = reader.Item("D2")
                        LiDB_GetType27_2.d3 = reader.Item("d3")
                        LiDB_GetType27_2.s = reader.Item("s")
                    Else
                        ' The name captured here is LiDB_GetType27_2, matching the method that
                        ' failed.
                        Dim strcurrentmethod$ = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX310, strcurrentmethod, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Fills c, F, r, D1, D2 and s; it shares several column names with LiDB_GetType27_2 but
        ''' reads fewer of them.
        ''' </summary>
        Public Function LiDB_GetType27_9(ByVal strArtNo As String) As TypeStructs.TYPE27_9
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using reader As DbDataReader = CreateDbDataReader(cmd)
                    If reader.Read Then
                        LiDB_GetType27_9.TypNr = reader.Item("TypNr")
                        If IsDBNull(reader.Item("CAT_METRIC")) Then
                            LiDB_GetType27_9.CAT_METRIC = ""
                        Else
                            LiDB_GetType27_9.CAT_METRIC = reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(reader.Item("CAT_IMPERIAL")) Then
                            LiDB_GetType27_9.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType27_9.CAT_IMPERIAL = reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(reader.Item("IS_NUCLEAR")) Then
                            LiDB_GetType27_9.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType27_9.IS_NUCLEAR = reader.Item("IS_NUCLEAR")
                        End If
                        ' Dimension values are copied without any DBNull handling.
                        LiDB_GetType27_9.c = reader.Item("c")
                        LiDB_GetType27_9.F = reader.Item("F")
                        LiDB_GetType27_9.r = reader.Item("r")
                        LiDB_GetType27_9.D1 = reader.Item("D1")
                        LiDB_GetType27_9.D2 = reader.Item("D2")
                        LiDB_GetType27_9.s = reader.Item("s")
                    Else
                        Dim strcurrentmethod$ = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX311, strcurrentmethod, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Reads a, B, d, e, h and s for this part type.
        ''' </summary>
        Public Function LiDB_GetType28(ByVal strArtNo As String) As TypeStructs.TYPE28
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using reader As DbDataReader = CreateDbDataReader(cmd)
                    If reader.Read Then
                        LiDB_GetType28.TypNr = reader.Item("TypNr")
                        If IsDBNull(reader.Item("CAT_METRIC")) Then
                            LiDB_GetType28.CAT_METRIC = ""
                        Else
                            LiDB_GetType28.CAT_METRIC = reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(reader.Item("CAT_IMPERIAL")) Then
                            LiDB_GetType28.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType28.CAT_IMPERIAL = reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(reader.Item("IS_NUCLEAR")) Then
                            LiDB_GetType28.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType28.IS_NUCLEAR = reader.Item("IS_NUCLEAR")
                        End If
                        LiDB_GetType28.a = reader.Item("a")
                        LiDB_GetType28.B = reader.Item("B")
                        ' Lower-case d is a column of its own, read by name apart from any D
                        ' elsewhere in this group.
                        LiDB_GetType28.d = reader.Item("d")
                        LiDB_GetType28.e = reader.Item("e")
                        LiDB_GetType28.h = reader.Item("h")
                        LiDB_GetType28.s = reader.Item("s")
                    Else
                        Dim strcurrentmethod$ = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX312, strcurrentmethod, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Unlike its siblings, reads its dimensions through the Value helper and then adjusts them
        ''' according to the fifth character of the article number and to d1.
        ''' </summary>
        Public Function LiDB_GetType29(ByVal strArtNo As String) As TypeStructs.TYPE29
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using reader As DbDataReader = CreateDbDataReader(cmd)
                    If reader.Read Then
                        LiDB_GetType29.TypNr = reader.Item("TypNr")
                        If IsDBNull(reader.Item("CAT_METRIC")) Then
                            LiDB_GetType29.CAT_METRIC = ""
                        Else
                            LiDB_GetType29.CAT_METRIC = reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(reader.Item("CAT_IMPERIAL")) Then
                            LiDB_GetType29.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType29.CAT_IMPERIAL = reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(reader.Item("IS_NUCLEAR")) Then
                            LiDB_GetType29.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType29.IS_NUCLEAR = reader.Item("IS_NUCLEAR")
                        End If
                        ' Dimension fields here go through Value(reader, name) instead of
                        ' reader.Item.
                        LiDB_GetType29.A = Value(reader, "A")
                        LiDB_GetType29.B = Value(reader, "B")
                        LiDB_GetType29.D = Value(reader, "D")
                        LiDB_GetType29.d1 = Value(reader, "d1")
                        ' d2 starts at 0 and keeps it unless the branch below reads the d2 column;
                        ' E is set in both branches, so its 0 is always replaced.
                        LiDB_GetType29.d2 = 0
                        LiDB_GetType29.s = Value(reader, "s")
                        LiDB_GetType29.t = Value(reader, "t")
                        LiDB_GetType29.E = 0
                        ' LA is read before the branch, because the Else path adjusts this stored
                        ' value rather than reading it again.
                        LiDB_GetType29.F = Value(reader, "F")
                        LiDB_GetType29.LA = Value(reader, "LA")

                        ' Mid is 1-based, so an article such as "ABCD6X" has "6" at position 5 and
                        ' takes the first branch; an article shorter than five characters yields
                        ' "" and falls to Else.
                        If Mid(strArtNo, 5, 1) = "2" Or Mid(strArtNo, 5, 1) = "6" Then
                            ' Only articles with "2" or "6" at position 5 read d2, and they take E
                            ' from the Emax column instead of E.
                            LiDB_GetType29.d2 = Value(reader, "d2")
                            LiDB_GetType29.E = Value(reader, "Emax")
                        Else
                            ' All other articles read E from the E column and leave d2 at 0.
                            LiDB_GetType29.E = Value(reader, "E")
                            ' s was read earlier, so this subtraction works on values already
                            ' read: LA 120 with s 8 becomes 112.
                            LiDB_GetType29.LA = LiDB_GetType29.LA - LiDB_GetType29.s
                        End If
                        ' Runs after both branches, so a zero d1 is replaced by D in every case;
                        ' with D 40 and d1 0, d1 ends as 40.
                        If 0 = LiDB_GetType29.d1 Then
                            LiDB_GetType29.d1 = LiDB_GetType29.D
                        End If
                    Else
                        ' Reached only when the query returned no row for this article number.
                        Dim strcurrentmethod$ = System.Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX313, strcurrentmethod, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Fills B, s, e and a with plain reader.Item reads, with none of the article-based
        ''' adjustments used in LiDB_GetType29.
        ''' </summary>
        Public Function LiDB_GetType29_9(ByVal strArtNo As String) As TypeStructs.TYPE29_9
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using reader As DbDataReader = CreateDbDataReader(cmd)
                    ' As in the other readers, only the first row counts, and an empty result goes
                    ' to the exception below.
                    If reader.Read Then
                        LiDB_GetType29_9.TypNr = reader.Item("TypNr")
                        If IsDBNull(reader.Item("CAT_METRIC")) Then
                            LiDB_GetType29_9.CAT_METRIC = ""
                        Else
                            LiDB_GetType29_9.CAT_METRIC = reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(reader.Item("CAT_IMPERIAL")) Then
                            LiDB_GetType29_9.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType29_9.CAT_IMPERIAL = reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(reader.Item("IS_NUCLEAR")) Then
                            LiDB_GetType29_9.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType29_9.IS_NUCLEAR = reader.Item("IS_NUCLEAR")
                        End If
                        ' These four columns are copied unguarded, so each must hold a value for
                        ' every article of this type.
                        LiDB_GetType29_9.B = reader.Item("B")
                        LiDB_GetType29_9.s = reader.Item("s")
                        LiDB_GetType29_9.e = reader.Item("e")
                        LiDB_GetType29_9.a = reader.Item("a")
                    Else
                        Dim strcurrentmethod$ = System.Reflection.MethodBase.GetCurrentMethod.Name
                        ' The message shows the exact SQL text sent, so the failing query can be
                        ' rerun by hand.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX314, strcurrentmethod, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

    End Class

End Module
