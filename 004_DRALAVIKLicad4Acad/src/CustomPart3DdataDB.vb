Imports Dralavik.Log
Imports System.Data.Common
Imports DRALAVIK.Licad4Acad.GlobalDbVar

Partial Module GlobalDbVar


    Partial MustInherit Class CustomPart3DdataDB

        ''' <summary>
        ''' Get part catalogue attributes of a part based on type 41-1 from data base
        ''' </summary>
        ''' <remarks>New attributes Jan 2017; Add further attributes instantly needed</remarks>
        Public Function LiDB_GetType41_1(ByVal strArtNo As String) As TypeStructs.TYPE41_1
            ' Builds the command from the SELECT text that strSqlSelect returns for the article
            ' number. The outer Using disposes the command after the inner one disposes the
            ' reader, on every exit path, including the exception thrown below when no row is
            ' found.
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                ' The reader is opened once and only its first row is consumed; any further rows
                ' that match the article number are left unread and are discarded when this Using
                ' block disposes the reader.
                Using myReader As DbDataReader = CreateDbDataReader(cmd)
                    ' Read returns False when the query yields no row, which is the only path to
                    ' the not-found exception in the Else branch; True positions the reader on the
                    ' first row, so every named-column lookup that follows reads from that row.
                    If (myReader.Read()) Then
                        ' Fields are written straight onto the function's implicit return
                        ' variable, so the result is built up member by member and handed back
                        ' when the method ends. TypNr is taken without a DBNull check, unlike the
                        ' three text columns after it.
                        LiDB_GetType41_1.TypNr = myReader("TypNr")

                        ' service catalogue number in metric units
                        If (IsDBNull(myReader("CAT_METRIC"))) Then
                            ' A DBNull column is mapped to an empty string, so a caller gets ""
                            ' both for a null and for an empty stored value and needs no null test
                            ' on this field.
                            LiDB_GetType41_1.CAT_METRIC = ""
                        Else
                            LiDB_GetType41_1.CAT_METRIC = CStr(myReader("CAT_METRIC"))
                        End If

                        ' service catalogue number in imperial units
                        If (IsDBNull(myReader("CAT_IMPERIAL"))) Then
                            LiDB_GetType41_1.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType41_1.CAT_IMPERIAL = CStr(myReader("CAT_IMPERIAL"))
                        End If

                        ' Uses the same DBNull-to-empty mapping as the catalogue numbers; the flag
                        ' is kept as text via CStr and is not interpreted here, so its meaning is
                        ' left to the callers.
                        If (IsDBNull(myReader("IS_NUCLEAR"))) Then
                            LiDB_GetType41_1.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType41_1.IS_NUCLEAR = CStr(myReader("IS_NUCLEAR"))
                        End If

                        ' Dimension columns are assigned from the reader's Object values with no
                        ' DBNull check, so each of them must hold a value in the row for the
                        ' conversion to the field's type to succeed. A column name that is absent
                        ' from the result set makes the reader's lookup by name throw.
                        LiDB_GetType41_1.a = myReader("a")
                        LiDB_GetType41_1.h = myReader("h")
                        LiDB_GetType41_1.c = myReader("c")
                        LiDB_GetType41_1.g = myReader("g")
                        LiDB_GetType41_1.r = myReader("r")
                        LiDB_GetType41_1.t = myReader("t")
                    Else
                        ' Resets the return value just before throwing; because the Throw follows
                        ' at once, the caller never receives this value.
                        LiDB_GetType41_1 = Nothing
                        ' Reflection yields the running method's own name at run time, here
                        ' LiDB_GetType41_1, so the message names the failing lookup without a
                        ' hard-coded string.
                        Dim FuncName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' Format arguments 0 to 3 are the method name, the article number, a line
                        ' break and the executed SQL text, so the message shows which query
                        ' returned no row. The exception passes out through both Using blocks,
                        ' which still dispose the reader and the command.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX322, FuncName, strArtNo, vbNewLine, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Get part catalogue attributes of a part based on type 41-3 from data base
        ''' </summary>
        ''' <remarks>New attributes Jan 2017; Add further attributes instantly needed</remarks>
        Public Function LiDB_GetType41_3(ByVal strArtNo As String) As TypeStructs.TYPE41_3
            ' Follows the same sequence as LiDB_GetType41_1: one query per article number, first
            ' row only, and EPart3DdataDB when no row matches.
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using myReader As DbDataReader = CreateDbDataReader(cmd)
                    If (myReader.Read()) Then
                        ' TypNr and the three text columns are read exactly as in the other
                        ' lookups; only the dimension block below is specific to this type.
                        LiDB_GetType41_3.TypNr = myReader("TypNr")

                        ' service catalogue number in metric units
                        If (IsDBNull(myReader("CAT_METRIC"))) Then
                            LiDB_GetType41_3.CAT_METRIC = ""
                        Else
                            LiDB_GetType41_3.CAT_METRIC = CStr(myReader("CAT_METRIC"))
                        End If

                        ' service catalogue number in imperial units
                        If (IsDBNull(myReader("CAT_IMPERIAL"))) Then
                            LiDB_GetType41_3.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType41_3.CAT_IMPERIAL = CStr(myReader("CAT_IMPERIAL"))
                        End If

                        If (IsDBNull(myReader("IS_NUCLEAR"))) Then
                            LiDB_GetType41_3.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType41_3.IS_NUCLEAR = CStr(myReader("IS_NUCLEAR"))
                        End If

                        ' Nine dimension columns are read for this type, each converted implicitly
                        ' from the reader's Object value to the field's declared type.
                        LiDB_GetType41_3.e = myReader("e")
                        LiDB_GetType41_3.r = myReader("r")
                        LiDB_GetType41_3.RA = myReader("RA")
                        LiDB_GetType41_3.R1 = myReader("R1")
                        LiDB_GetType41_3.t = myReader("t")
                        LiDB_GetType41_3.c = myReader("c")
                        LiDB_GetType41_3.g = myReader("g")
                        ' The fields a1 and a2 are filled from the columns named Alpha1 and
                        ' Alpha2, so here the member names differ from the column names; renaming
                        ' either side means changing this mapping as well.
                        LiDB_GetType41_3.a1 = myReader("Alpha1")
                        LiDB_GetType41_3.a2 = myReader("Alpha2")
                    Else
                        LiDB_GetType41_3 = Nothing
                        Dim FuncName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' Formats a resource message of its own, with the same four arguments as
                        ' the other lookups: method name, article number, line break and SQL text.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX323, FuncName, strArtNo, vbNewLine, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Get part catalogue attributes of a part base on type 42 from data base
        ''' </summary>
        ''' <remarks>New attributes Jan 2017; Add further attributes instantly needed</remarks>
        Public Function LiDB_GetType42(ByVal strArtNo As String) As TypeStructs.TYPE42
            ' For type 42 the query, the first-row rule and the not-found handling match the other
            ' lookups; only the set of dimension columns read after the text columns differs.
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using myReader As DbDataReader = CreateDbDataReader(cmd)
                    If (myReader.Read()) Then
                        LiDB_GetType42.TypNr = myReader("TypNr")

                        ' service catalogue number in metric units
                        If (IsDBNull(myReader("CAT_METRIC"))) Then
                            LiDB_GetType42.CAT_METRIC = ""
                        Else
                            LiDB_GetType42.CAT_METRIC = CStr(myReader("CAT_METRIC"))
                        End If

                        ' service catalogue number in imperial units
                        If (IsDBNull(myReader("CAT_IMPERIAL"))) Then
                            LiDB_GetType42.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType42.CAT_IMPERIAL = CStr(myReader("CAT_IMPERIAL"))
                        End If

                        If (IsDBNull(myReader("IS_NUCLEAR"))) Then
                            LiDB_GetType42.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType42.IS_NUCLEAR = CStr(myReader("IS_NUCLEAR"))
                        End If

                        ' Six dimension columns, B, s, c, D2, e and F, must be present in the
                        ' result set and non-null for these implicit conversions to succeed.
                        LiDB_GetType42.B = myReader("B")
                        LiDB_GetType42.s = myReader("s")
                        LiDB_GetType42.c = myReader("c")
                        LiDB_GetType42.D2 = myReader("D2")
                        LiDB_GetType42.e = myReader("e")
                        LiDB_GetType42.F = myReader("F")

                    Else
                        LiDB_GetType42 = Nothing
                        Dim FuncName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' Raised only when Read found no row; the message carries the SQL text so
                        ' the failing query can be rerun as is.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX324, FuncName, strArtNo, vbNewLine, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Get part catalogue attributes of a part base on type 42-00 from data base
        ''' </summary>
        Public Function LiDB_GetType42_00(ByVal strArtNo As String) As TypeStructs.TYPE42_00
            ' Same query and reader sequence as LiDB_GetType42, keyed only by the article number.
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using myReader As DbDataReader = CreateDbDataReader(cmd)
                    If (myReader.Read()) Then
                        LiDB_GetType42_00.TypNr = myReader("TypNr")

                        ' service catalogue number in metric units
                        If (IsDBNull(myReader("CAT_METRIC"))) Then
                            LiDB_GetType42_00.CAT_METRIC = ""
                        Else
                            LiDB_GetType42_00.CAT_METRIC = CStr(myReader("CAT_METRIC"))
                        End If

                        ' service catalogue number in imperial units
                        If (IsDBNull(myReader("CAT_IMPERIAL"))) Then
                            LiDB_GetType42_00.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType42_00.CAT_IMPERIAL = CStr(myReader("CAT_IMPERIAL"))
                        End If

                        If (IsDBNull(myReader("IS_NUCLEAR"))) Then
                            LiDB_GetType42_00.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType42_00.IS_NUCLEAR = CStr(myReader("IS_NUCLEAR"))
                        End If

                        ' Only three dimension columns are read for this type: B, t and OD.
                        LiDB_GetType42_00.B = myReader("B")
                        LiDB_GetType42_00.t = myReader("t")
                        LiDB_GetType42_00.OD = myReader("OD")
                    Else
                        LiDB_GetType42_00 = Nothing
                        Dim FuncName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' Formats the same resource message as LiDB_GetType42; the method name,
                        ' taken at run time, is what tells the two lookups apart in the resulting
                        ' text.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX324, FuncName, strArtNo, vbNewLine, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Get part catalogue attributes of a part based on type 42-17 from data base
        ''' </summary>
        ''' <remarks>New attributes Jan 2017; Add further attributes instantly needed</remarks>
        Public Function LiDB_GetType42_17(ByVal strArtNo As String) As TypeStructs.TYPE42_17
            ' Same single-row lookup by article number as the methods above.
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using myReader As DbDataReader = CreateDbDataReader(cmd)
                    If (myReader.Read()) Then
                        LiDB_GetType42_17.TypNr = myReader("TypNr")

                        ' service catalogue number in metric units
                        If (IsDBNull(myReader("CAT_METRIC"))) Then
                            LiDB_GetType42_17.CAT_METRIC = ""
                        Else
                            LiDB_GetType42_17.CAT_METRIC = CStr(myReader("CAT_METRIC"))
                        End If

                        ' service catalogue number in imperial units
                        If (IsDBNull(myReader("CAT_IMPERIAL"))) Then
                            LiDB_GetType42_17.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType42_17.CAT_IMPERIAL = CStr(myReader("CAT_IMPERIAL"))
                        End If

                        If (IsDBNull(myReader("IS_NUCLEAR"))) Then
                            LiDB_GetType42_17.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType42_17.IS_NUCLEAR = CStr(myReader("IS_NUCLEAR"))
                        End If

                        ' Six dimension columns, e, B, g, F, s and a, are read without DBNull
                        ' checks, so each must carry a value in the matched row.
                        LiDB_GetType42_17.e = myReader("e")
                        LiDB_GetType42_17.B = myReader("B")
                        LiDB_GetType42_17.g = myReader("g")
                        LiDB_GetType42_17.F = myReader("F")
                        LiDB_GetType42_17.s = myReader("s")
                        LiDB_GetType42_17.a = myReader("a")
                    Else
                        LiDB_GetType42_17 = Nothing
                        Dim FuncName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' Thrown with the article number and SQL text when no row matched; the
                        ' reader and the command are still disposed by the enclosing Using blocks.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX325, FuncName, strArtNo, vbNewLine, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Get part catalogue attributes of a part based on type 43 from data base
        ''' </summary>
        ''' <remarks>New attributes Jan 2017; Add further attributes instantly needed</remarks>
        Public Function LiDB_GetType43(ByVal strArtNo As String) As TypeStructs.TYPE43
            ' Same single-row lookup by article number, with nine dimension columns for this type.
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using myReader As DbDataReader = CreateDbDataReader(cmd)
                    If (myReader.Read()) Then
                        LiDB_GetType43.TypNr = myReader("TypNr")

                        ' service catalogue number in metric units
                        If (IsDBNull(myReader("CAT_METRIC"))) Then
                            LiDB_GetType43.CAT_METRIC = ""
                        Else
                            LiDB_GetType43.CAT_METRIC = CStr(myReader("CAT_METRIC"))
                        End If

                        ' service catalogue number in imperial units
                        If (IsDBNull(myReader("CAT_IMPERIAL"))) Then
                            LiDB_GetType43.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType43.CAT_IMPERIAL = CStr(myReader("CAT_IMPERIAL"))
                        End If

                        If (IsDBNull(myReader("IS_NUCLEAR"))) Then
                            LiDB_GetType43.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType43.IS_NUCLEAR = CStr(myReader("IS_NUCLEAR"))
                        End If

                        ' Unlike TYPE42 this type also reads C1 and D1 as well as a; all of these
                        ' columns must exist in the table the SQL selects from.
                        LiDB_GetType43.a = myReader("a")
                        LiDB_GetType43.B = myReader("B")
                        LiDB_GetType43.s = myReader("s")
                        LiDB_GetType43.c = myReader("c")
                        LiDB_GetType43.C1 = myReader("C1")
                        LiDB_GetType43.D1 = myReader("D1")
                        LiDB_GetType43.D2 = myReader("D2")
                        LiDB_GetType43.e = myReader("e")
                        LiDB_GetType43.F = myReader("F")
                    Else
                        LiDB_GetType43 = Nothing
                        Dim FuncName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' Formats its own resource message with the same four arguments as the
                        ' other lookups.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX326, FuncName, strArtNo, vbNewLine, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Get part catalogue attributes of a part based on type 44 from data base
        ''' </summary>
        ''' <remarks>New attributes Jan 2017; Add further attributes instantly needed</remarks>
        Public Function LiDB_GetType44(ByVal strArtNo As String) As TypeStructs.TYPE44
            ' Same single-row lookup by article number; this type reads the largest column set of
            ' the resource-message lookups.
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using myReader As DbDataReader = CreateDbDataReader(cmd)
                    If (myReader.Read()) Then
                        LiDB_GetType44.TypNr = myReader("TypNr")

                        ' service catalogue number in metric units
                        If (IsDBNull(myReader("CAT_METRIC"))) Then
                            LiDB_GetType44.CAT_METRIC = ""
                        Else
                            LiDB_GetType44.CAT_METRIC = CStr(myReader("CAT_METRIC"))
                        End If

                        ' service catalogue number in imperial units
                        If (IsDBNull(myReader("CAT_IMPERIAL"))) Then
                            LiDB_GetType44.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType44.CAT_IMPERIAL = CStr(myReader("CAT_IMPERIAL"))
                        End If

                        If (IsDBNull(myReader("IS_NUCLEAR"))) Then
                            LiDB_GetType44.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType44.IS_NUCLEAR = CStr(myReader("IS_NUCLEAR"))
                        End If

                        ' Thirteen dimension columns are copied in this order; the order has no
                        ' effect on the result, because each value is fetched by column name, not
                        ' by position.
                        LiDB_GetType44.DA = myReader("DA")
                        LiDB_GetType44.e = myReader("e")
                        LiDB_GetType44.a = myReader("a")
                        LiDB_GetType44.BE = myReader("BE")
                        LiDB_GetType44.h = myReader("h")
                        LiDB_GetType44.d = myReader("d")
                        LiDB_GetType44.c = myReader("c")
                        LiDB_GetType44.B = myReader("B")
                        LiDB_GetType44.F = myReader("F")
                        LiDB_GetType44.s = myReader("s")
                        LiDB_GetType44.t = myReader("t")
                        LiDB_GetType44.D1 = myReader("D1")
                        LiDB_GetType44.GT = myReader("GT")
                    Else
                        LiDB_GetType44 = Nothing
                        Dim FuncName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' Thrown only when Read found no row; a missing column or a null dimension
                        ' value fails earlier, with the reader's or the conversion's own
                        ' exception, not with this one.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX327, FuncName, strArtNo, vbNewLine, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Get part catalogue attributes of a part based on type 44-5 from data base
        ''' </summary>
        ''' <remarks>New attributes Jan 2017; Add further attributes instantly needed</remarks>
        Public Function LiDB_GetType44_5(ByVal strArtNo As String) As TypeStructs.TYPE44_5
            ' Same single-row lookup by article number; the Else branch builds its message inline
            ' instead of from a resource.
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using myReader As DbDataReader = CreateDbDataReader(cmd)
                    If (myReader.Read()) Then
                        LiDB_GetType44_5.TypNr = myReader("TypNr")

                        ' service catalogue number in metric units
                        If (IsDBNull(myReader("CAT_METRIC"))) Then
                            LiDB_GetType44_5.CAT_METRIC = ""
                        Else
                            LiDB_GetType44_5.CAT_METRIC = CStr(myReader("CAT_METRIC"))
                        End If

                        ' service catalogue number in imperial units
                        If (IsDBNull(myReader("CAT_IMPERIAL"))) Then
                            LiDB_GetType44_5.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType44_5.CAT_IMPERIAL = CStr(myReader("CAT_IMPERIAL"))
                        End If

                        If (IsDBNull(myReader("IS_NUCLEAR"))) Then
                            LiDB_GetType44_5.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType44_5.IS_NUCLEAR = CStr(myReader("IS_NUCLEAR"))
                        End If
                        ' Thirty dimension columns follow, all fetched by name without DBNull
                        ' checks, so the row must supply every one of them. Adding a field to the
                        ' structure means adding the column to the table and a line here, or the
                        ' new field keeps its default value.
                        LiDB_GetType44_5.e = myReader("e")
                        LiDB_GetType44_5.a1 = myReader("a1")
                        LiDB_GetType44_5.b1 = myReader("b1")
                        LiDB_GetType44_5.C1 = myReader("C1")
                        LiDB_GetType44_5.f1 = myReader("f1")
                        LiDB_GetType44_5.G1 = myReader("G1")
                        LiDB_GetType44_5.k1 = myReader("k1")
                        LiDB_GetType44_5.Q1 = myReader("Q1")
                        LiDB_GetType44_5.U1 = myReader("U1")
                        LiDB_GetType44_5.s = myReader("s")
                        LiDB_GetType44_5.n2 = myReader("n2")
                        LiDB_GetType44_5.s1 = myReader("s1")
                        LiDB_GetType44_5.s2 = myReader("s2")
                        LiDB_GetType44_5.A4 = myReader("A4")
                        LiDB_GetType44_5.B4 = myReader("B4")
                        LiDB_GetType44_5.C4 = myReader("C4")
                        LiDB_GetType44_5.D4 = myReader("D4")
                        LiDB_GetType44_5.e4 = myReader("e4")
                        LiDB_GetType44_5.f4 = myReader("f4")
                        LiDB_GetType44_5.t = myReader("t")
                        LiDB_GetType44_5.A5 = myReader("A5")
                        LiDB_GetType44_5.C5 = myReader("C5")
                        LiDB_GetType44_5.D5 = myReader("D5")
                        LiDB_GetType44_5.E5 = myReader("E5")
                        LiDB_GetType44_5.f5 = myReader("f5")
                        LiDB_GetType44_5.s3 = myReader("s3")
                        LiDB_GetType44_5.DB4 = myReader("DB4")
                        LiDB_GetType44_5.D1 = myReader("D1")
                        LiDB_GetType44_5.B2 = myReader("B2")
                        LiDB_GetType44_5.b3 = myReader("b3")

                    Else
                        LiDB_GetType44_5 = Nothing
                        Dim FuncName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' The message is built from English literals instead of a resource string,
                        ' so it does not follow the resource text used by the other lookups; the
                        ' doubled quotes inside the literals put one double quote on each side of
                        ' the SQL text.
                        Throw New EPart3DdataDB("Function " & FuncName & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & cmd.CommandText & """")
                    End If
                End Using
            End Using

        End Function

        ''' <summary>
        ''' Get part catalogue attributes of a part based on type 45 from data base
        ''' </summary>
        ''' <remarks>New attributes Jan 2017; Add further attributes instantly needed</remarks>
        Public Function LiDB_GetType45(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE45
            ' Starts from the default return value. Unlike the other lookups, this one takes a
            ' length bound as well as the article number and picks one of several rows.
            LiDB_GetType45 = Nothing
            ' Appends a length condition to the base SELECT, so the text from strSqlSelect must
            ' end where an "and" clause can follow. CurrentLdim is written with the invariant
            ' culture so the decimal separator is always a point: under a culture that uses
            ' commas, 12.5 would otherwise become 12,5 and break the SQL. The comparison is made
            ' on the expression L*1.
            Dim strSQL As String = strSqlSelect(strArtNo) & " and ( (L*1) >= " & CurrentLdim.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") order by L"
            ' The command text carries the extended SQL, so cmd.CommandText in the message below
            ' shows the length bound that was applied.
            Using cmd As DbCommand = CreateDbCommandObject(strSQL)
                Using myReader As DbDataReader = CreateDbDataReader(cmd)
                    ' Rows come back in ascending order of L and only the first is read, so the
                    ' result is the first row at or above CurrentLdim. Example: with stored L
                    ' values 100, 150 and 200 and CurrentLdim 120, the filter leaves 150 and 200
                    ' and the row with 150 is returned; with CurrentLdim 250 no row is left and
                    ' the exception below is raised.
                    If (myReader.Read()) Then
                        LiDB_GetType45.TypNr = myReader("TypNr")

                        ' service catalogue number in metric units
                        If (IsDBNull(myReader("CAT_METRIC"))) Then
                            LiDB_GetType45.CAT_METRIC = ""
                        Else
                            LiDB_GetType45.CAT_METRIC = CStr(myReader("CAT_METRIC"))
                        End If

                        ' service catalogue number in imperial units
                        If (IsDBNull(myReader("CAT_IMPERIAL"))) Then
                            LiDB_GetType45.CAT_IMPERIAL = ""
                        Else
                            LiDB_GetType45.CAT_IMPERIAL = CStr(myReader("CAT_IMPERIAL"))
                        End If

                        If (IsDBNull(myReader("IS_NUCLEAR"))) Then
                            LiDB_GetType45.IS_NUCLEAR = ""
                        Else
                            LiDB_GetType45.IS_NUCLEAR = CStr(myReader("IS_NUCLEAR"))
                        End If
                        ' l comes from the selected row, so it satisfies the bound in the SQL and
                        ' may be larger than CurrentLdim, which callers must allow for.
                        LiDB_GetType45.l = myReader("l")
                        LiDB_GetType45.c = myReader("c")
                        LiDB_GetType45.a = myReader("a")
                        LiDB_GetType45.D2 = myReader("D2")
                        LiDB_GetType45.D1 = myReader("D1")
                        LiDB_GetType45.y = myReader("y")
                        LiDB_GetType45.x = myReader("x")
                        LiDB_GetType45.F = myReader("F")
                        LiDB_GetType45.s = myReader("s")
                        LiDB_GetType45.e = myReader("e")
                        LiDB_GetType45.B = myReader("B")
                    Else
                        LiDB_GetType45 = Nothing
                        Dim FuncName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' The message reports strArtNo but not CurrentLdim; the SQL text it
                        ' includes shows the bound, which tells apart an unknown article number
                        ' from a length beyond the longest stored row.
                        Throw New EPart3DdataDB("Function " & FuncName & ": Part " & strArtNo & " not found in data table ! " & vbNewLine & "SQL : """ & cmd.CommandText & """")
                    End If
                End Using
            End Using
        End Function

    End Class ' CustomPart3DdataDB
End Module
