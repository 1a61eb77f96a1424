' Reads dimension records for catalogue part types 46 to 53 from a database and returns each
' record as a structure from TypeStructs. Each method gets its SQL from strSqlSelect for the
' article number, opens a command and a reader through CreateDbCommandObject and
' CreateDbDataReader, and copies only the first returned row into the structure. The three
' catalogue text columns become empty strings when they are null. TypNr and every dimension column
' are converted directly, so a null in any of them raises an InvalidCastException. Types 46 and 48
' also narrow the query to the row with the lowest L at or above a requested length, and type 49-2
' searches by a six-character prefix of the article number. When no row comes back, each method
' throws EPart3DdataDB with the method name, the part number and the executed SQL text.
Option Explicit On
Imports System.Data.Common

Partial Friend Module GlobalDbVar


    Partial Public MustInherit Class CustomPart3DdataDB
        '-------------------------------------------------------------------------------
        Public Function LiDB_GetType46(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE46
            ' Empty UDT for return value
            LiDB_GetType46 = New TypeStructs.TYPE46
            ' The extra condition is appended as plain text, so strSqlSelect must return a
            ' statement whose WHERE clause can be continued with " and ...". The limit is
            ' formatted with the invariant culture, so the decimal separator is always a point: a
            ' CurrentLdim of 12.5 goes in as "12.5", even on a machine set to a comma locale.
            ' Together with "order by L" and reading a single row, this picks the smallest L that
            ' fits. For example, rows with L 200, 250 and 300 and a CurrentLdim of 220 give the
            ' 250 row.
            Dim strSQL As String = Me.strSqlSelect(strArtNo) + " and ((L*1) >= " & CurrentLdim.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") order by L"

            ' The nested Using blocks dispose the reader and then the command when the method
            ' leaves, including when the not-found exception is thrown from inside them.
            Using sqlClcmd As DbCommand = Me.CreateDbCommandObject(strSQL)
                Using sqlDRead As DbDataReader = Me.CreateDbDataReader(sqlClcmd)
                    ' Only the first row is consumed. Because of the ordering above, that row is
                    ' the closest length at or above the request, and any longer matching rows are
                    ' ignored.
                    If sqlDRead.Read Then
                        ' TypNr has no DBNull check, so a null TypNr makes CStr throw instead of
                        ' giving an empty string.
                        LiDB_GetType46.TypNr = CStr(sqlDRead("TypNr"))
                        With LiDB_GetType46
                            ' The catalogue text columns may be null in the table. They are mapped
                            ' to "" so callers can compare or concatenate them without testing for
                            ' null first.
                            If IsDBNull(sqlDRead("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(sqlDRead("CAT_METRIC"))
                            End If
                            If IsDBNull(sqlDRead("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(sqlDRead("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(sqlDRead("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(sqlDRead("IS_NUCLEAR"))
                            End If
                            ' Every dimension goes through CDbl. A null value throws
                            ' InvalidCastException, and a column stored as text is parsed with the
                            ' current culture rather than the invariant one used when building the
                            ' query.
                            .L = CDbl(sqlDRead("l"))
                            .A = CDbl(sqlDRead("a"))
                            .C = CDbl(sqlDRead("c"))
                            .B = CDbl(sqlDRead("B"))
                            .S1 = CDbl(sqlDRead("s1"))
                            .S = CDbl(sqlDRead("s"))
                            .N = CDbl(sqlDRead("n"))
                            .F = CDbl(sqlDRead("F"))
                            .D = CDbl(sqlDRead("d"))
                            .R = CDbl(sqlDRead("r"))
                            .PL = CDbl(sqlDRead("PL"))
                            .SP = CDbl(sqlDRead("SP"))
                        End With
                    Else
                        LiDB_GetType46 = New TypeStructs.TYPE46
                        ' For this type, a miss does not only mean an unknown article number: it
                        ' also happens when the part exists but none of its rows has an L as large
                        ' as CurrentLdim. The message quotes the command text, including the
                        ' appended limit, so the failing query can be rerun as it was.
                        Throw New EPart3DdataDB("Function " & Reflection.MethodBase.GetCurrentMethod.Name _
                                                 & ": Part " & strArtNo & " not found in data table ! " & vbNewLine _
                                                 & "SQL : """ & sqlClcmd.CommandText & """")
                    End If
                End Using
            End Using
        End Function
        '-------------------------------------------------------------------------------
        Public Function LiDB_GetType48(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE48
            ' Empty UDT for return value
            LiDB_GetType48 = New TypeStructs.TYPE48
            ' The length selection is the same as in LiDB_GetType46, apart from whitespace in the
            ' condition. For example, a CurrentLdim of 400 against rows with L 350 and 500 returns
            ' the 500 row, and a CurrentLdim of 600 returns no row at all.
            Dim strSQL As String = Me.strSqlSelect(strArtNo) + " and ( (L*1) >= " & CurrentLdim.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") order by L"

            ' Disposal order and exception behaviour are the same as for type 46; the reader is
            ' closed before its command.
            Using sqlClcmd As DbCommand = Me.CreateDbCommandObject(strSQL)
                Using sqlDRead As DbDataReader = Me.CreateDbDataReader(sqlClcmd)
                    If sqlDRead.Read Then
                        ' A null TypNr fails here in the same way as for type 46, before any
                        ' catalogue field is filled.
                        LiDB_GetType48.TypNr = CStr(sqlDRead("TypNr"))
                        With LiDB_GetType48
                            If IsDBNull(sqlDRead("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(sqlDRead("CAT_METRIC"))
                            End If
                            If IsDBNull(sqlDRead("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(sqlDRead("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(sqlDRead("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(sqlDRead("IS_NUCLEAR"))
                            End If
                            ' The dimension set differs from TYPE46: D4 is read here, and PL and
                            ' SP are not.
                            .L = CDbl(sqlDRead("l"))
                            .A = CDbl(sqlDRead("a"))
                            .C = CDbl(sqlDRead("c"))
                            .B = CDbl(sqlDRead("B"))
                            .S1 = CDbl(sqlDRead("s1"))
                            .D4 = CDbl(sqlDRead("D4"))
                            .S = CDbl(sqlDRead("s"))
                            .N = CDbl(sqlDRead("n"))
                            .F = CDbl(sqlDRead("F"))
                            .D = CDbl(sqlDRead("d"))
                            .R = CDbl(sqlDRead("r"))
                        End With
                    Else
                        LiDB_GetType48 = New TypeStructs.TYPE48
                        ' The quoted SQL includes the L limit, so a part that is only too short
                        ' can be told apart from an article number that is absent from the table.
                        Throw New EPart3DdataDB("Function " & Reflection.MethodBase.GetCurrentMethod.Name _
                                                 & ": Part " & strArtNo & " not found in data table ! " & vbNewLine _
                                                 & "SQL : """ & sqlClcmd.CommandText & """")
                    End If
                End Using
            End Using
        End Function
        '-------------------------------------------------------------------------------
        Public Function LiDB_GetType49_0(ByVal strArtNo As String) As TypeStructs.TYPE49_0

            ' There is no length filter for this type; the query is exactly what strSqlSelect
            ' builds. When several rows match, which one is read depends on that statement's
            ' ordering.
            Using sqlClcmd As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                Using sqlDRead As DbDataReader = Me.CreateDbDataReader(sqlClcmd)
                    ' Only one row is read. Any further rows for the same article number are left
                    ' unread when the reader is disposed.
                    If sqlDRead.Read Then
                        LiDB_GetType49_0.TypNr = CStr(sqlDRead("TypNr"))
                        With LiDB_GetType49_0
                            If IsDBNull(sqlDRead("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(sqlDRead("CAT_METRIC"))
                            End If
                            If IsDBNull(sqlDRead("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(sqlDRead("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(sqlDRead("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(sqlDRead("IS_NUCLEAR"))
                            End If
                            ' Five dimension columns are read, and each must be non-null for CDbl
                            ' to succeed.
                            .A = CDbl(sqlDRead("A"))
                            .B = CDbl(sqlDRead("B"))
                            .C = CDbl(sqlDRead("C"))
                            .T = CDbl(sqlDRead("t"))
                            .A1 = CDbl(sqlDRead("a1"))
                        End With
                    Else
                        LiDB_GetType49_0 = New TypeStructs.TYPE49_0
                        ' The error text has the same layout as for the other types, with the
                        ' method name taken from reflection at run time. Renaming the method
                        ' changes the message.
                        Throw New EPart3DdataDB("Function " & Reflection.MethodBase.GetCurrentMethod.Name _
                                                 & ": Part " & strArtNo & " not found in data table ! " & vbNewLine _
                                                 & "SQL : """ & sqlClcmd.CommandText & """")
                    End If
                End Using
            End Using
        End Function
        '-------------------------------------------------------------------------------
        Public Function LiDB_GetType49_1(ByVal strArtNo As String) As TypeStructs.TYPE49_1

            ' The full article number is passed unchanged, unlike LiDB_GetType49_2, which searches
            ' by a shortened form.
            Using sqlClcmd As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                Using sqlDRead As DbDataReader = Me.CreateDbDataReader(sqlClcmd)
                    If sqlDRead.Read Then
                        ' TypNr is assigned before the With block, but it writes to the same
                        ' return value the block then fills.
                        LiDB_GetType49_1.TypNr = CStr(sqlDRead("TypNr"))
                        With LiDB_GetType49_1
                            If IsDBNull(sqlDRead("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(sqlDRead("CAT_METRIC"))
                            End If
                            If IsDBNull(sqlDRead("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(sqlDRead("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(sqlDRead("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(sqlDRead("IS_NUCLEAR"))
                            End If
                            ' Eleven dimension columns are read. A row missing any of these column
                            ' names makes the reader's name lookup throw before the structure is
                            ' complete.
                            .A = CDbl(sqlDRead("a"))
                            .B = CDbl(sqlDRead("B"))
                            .S = CDbl(sqlDRead("s"))
                            .C = CDbl(sqlDRead("c"))
                            .D2 = CDbl(sqlDRead("D2"))
                            .E = CDbl(sqlDRead("e"))
                            .F = CDbl(sqlDRead("F"))
                            .L = CDbl(sqlDRead("l"))
                            .N = CDbl(sqlDRead("n"))
                            .O = CDbl(sqlDRead("O"))
                            .H = CDbl(sqlDRead("h"))
                        End With
                    Else
                        LiDB_GetType49_1 = New TypeStructs.TYPE49_1
                        ' Nothing is returned on a miss, because the exception leaves the method.
                        ' Callers must catch EPart3DdataDB rather than test for an empty
                        ' structure.
                        Throw New EPart3DdataDB("Function " & Reflection.MethodBase.GetCurrentMethod.Name _
                                                 & ": Part " & strArtNo & " not found in data table ! " & vbNewLine _
                                                 & "SQL : """ & sqlClcmd.CommandText & """")
                    End If
                End Using
            End Using
        End Function
        '-------------------------------------------------------------------------------
        Public Function LiDB_GetType49_2(ByVal strArtNo As String) As TypeStructs.TYPE49_2
            ' Description of TYPE 49-2
            '           This type includes 4 standard sequences. Structural data are:
            '
            '           Sequence 1: E1, A, BB, T, VFF
            '           Operating limits:   E1, T
            '                               A, BB, VFF as auxiliary dimensions
            '           Clearance limits:   A, BB varying between limit A min F BB min and limit A max + F BB max
            '           E1 varying between limit E1 ~ VFF tan (alpha o) and limit"[: + VFF tan (alpha o) F
            '           T varying between limit T -,, /2 and limit T + l / 2
            '
            '           Sequence 2: B, s, c, D2, e, F
            '           Operating limits:   e
            '                               F as auxiliary dimension 
            '           Clearance limits:   F varying between limit F min and limit F max
            '
            '           Sequence 3: E1, A, BB, T, VFF, B, s, c, D2, e, F
            '           Sequence 4: E1, SS
            '           Operating limits:   E1
            '           Clearance limits:   SS varying between LZm8Sand limit s8~*~
            Dim strshort As String = strArtNo.Substring(0, 6)

            ' The lookup uses only the first six characters of the article number, held in
            ' strshort, so every article sharing that prefix resolves to the same row. For
            ' example, "123456-A" and "123456-B" both query "123456". An article number shorter
            ' than six characters makes Substring throw ArgumentOutOfRangeException before any
            ' query runs.
            Using sqlClcmd As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strshort))
                Using sqlDRead As DbDataReader = Me.CreateDbDataReader(sqlClcmd)
                    ' If the shortened query returns several rows, only the first is used,
                    ' whatever the remaining characters of strArtNo were.
                    If sqlDRead.Read Then
                        LiDB_GetType49_2.TypNr = CStr(sqlDRead("TypNr"))
                        With LiDB_GetType49_2
                            If IsDBNull(sqlDRead("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(sqlDRead("CAT_METRIC"))
                            End If
                            If IsDBNull(sqlDRead("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(sqlDRead("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(sqlDRead("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(sqlDRead("IS_NUCLEAR"))
                            End If
                            ' All twelve dimensions are read, whichever sequence the part uses.
                            ' The row must therefore hold a non-null value in every one of these
                            ' columns, including those that its sequence does not describe.
                            .E1 = CDbl(sqlDRead("E1"))
                            .A = CDbl(sqlDRead("A"))
                            .BB = CDbl(sqlDRead("BB"))
                            .T = CDbl(sqlDRead("T"))
                            .VFF = CDbl(sqlDRead("VFF"))
                            .B = CDbl(sqlDRead("B"))
                            .S = CDbl(sqlDRead("S"))
                            .C = CDbl(sqlDRead("C"))
                            .D2 = CDbl(sqlDRead("D2"))
                            .E = CDbl(sqlDRead("E"))
                            .F = CDbl(sqlDRead("F"))
                            .SS = CDbl(sqlDRead("SS"))
                        End With
                    Else
                        LiDB_GetType49_2 = New TypeStructs.TYPE49_2
                        ' The message reports the full strArtNo, while the quoted SQL shows the
                        ' six-character prefix that was actually searched for. Both are needed to
                        ' see why a lookup failed.
                        Throw New EPart3DdataDB("Function " & Reflection.MethodBase.GetCurrentMethod.Name _
                                                 & ": Part " & strArtNo & " not found in data table ! " & vbNewLine _
                                                 & "SQL : """ & sqlClcmd.CommandText & """")
                    End If
                End Using
            End Using
        End Function
        '-------------------------------------------------------------------------------
        Public Function LiDB_GetType51(ByVal strArtNo As String) As TypeStructs.TYPE51
            ' Description of TYPE 51
            Using sqlClcmd As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                ' The query is the unfiltered strSqlSelect statement for the full article number,
                ' as for types 49-0 and 49-1.
                Using sqlDRead As DbDataReader = Me.CreateDbDataReader(sqlClcmd)
                    If sqlDRead.Read Then
                        ' TypNr is required. A null in that column ends the method with an
                        ' InvalidCastException, not with EPart3DdataDB.
                        LiDB_GetType51.TypNr = CStr(sqlDRead("TypNr"))
                        With LiDB_GetType51
                            If IsDBNull(sqlDRead("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(sqlDRead("CAT_METRIC"))
                            End If
                            If IsDBNull(sqlDRead("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(sqlDRead("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(sqlDRead("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(sqlDRead("IS_NUCLEAR"))
                            End If
                            ' Eight dimension columns are read. TYPE52 shares E, A1, C, B, S, D
                            ' and D1 with this type; A2 appears only here.
                            .E = CDbl(sqlDRead("e"))
                            .A1 = CDbl(sqlDRead("a1"))
                            .C = CDbl(sqlDRead("c"))
                            .B = CDbl(sqlDRead("B"))
                            .S = CDbl(sqlDRead("s"))
                            .A2 = CDbl(sqlDRead("a2"))
                            .D = CDbl(sqlDRead("d"))
                            .D1 = CDbl(sqlDRead("D1"))
                        End With
                    Else
                        LiDB_GetType51 = New TypeStructs.TYPE51
                        ' The same not-found handling applies: the exception carries the SQL so
                        ' the empty result can be reproduced.
                        Throw New EPart3DdataDB("Function " & Reflection.MethodBase.GetCurrentMethod.Name _
                                                 & ": Part " & strArtNo & " not found in data table ! " & vbNewLine _
                                                 & "SQL : """ & sqlClcmd.CommandText & """")
                    End If
                End Using
            End Using
        End Function
        '-------------------------------------------------------------------------------
        Public Function LiDB_GetType52(ByVal strArtNo As String) As TypeStructs.TYPE52
            ' TYPE52 has no length filter, even though it carries an L dimension. L is read as
            ' stored, not chosen against a requested length.
            Using sqlClcmd As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                Using sqlDRead As DbDataReader = Me.CreateDbDataReader(sqlClcmd)
                    If sqlDRead.Read Then
                        LiDB_GetType52.TypNr = CStr(sqlDRead("TypNr"))
                        With LiDB_GetType52
                            If IsDBNull(sqlDRead("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(sqlDRead("CAT_METRIC"))
                            End If
                            If IsDBNull(sqlDRead("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(sqlDRead("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(sqlDRead("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(sqlDRead("IS_NUCLEAR"))
                            End If
                            .E = CDbl(sqlDRead("e"))
                            .A1 = CDbl(sqlDRead("a1"))
                            .C = CDbl(sqlDRead("c"))
                            .B = CDbl(sqlDRead("B"))
                            .S = CDbl(sqlDRead("s"))
                            ' L and D2 take the place of the A2 column that LiDB_GetType51 reads.
                            .L = CDbl(sqlDRead("l"))
                            .D = CDbl(sqlDRead("d"))
                            .D1 = CDbl(sqlDRead("D1"))
                            .D2 = CDbl(sqlDRead("D2"))
                        End With
                    Else
                        LiDB_GetType52 = New TypeStructs.TYPE52
                        ' A miss throws EPart3DdataDB, in the same form as for the other types.
                        Throw New EPart3DdataDB("Function " & Reflection.MethodBase.GetCurrentMethod.Name _
                                                 & ": Part " & strArtNo & " not found in data table ! " & vbNewLine _
                                                 & "SQL : """ & sqlClcmd.CommandText & """")
                    End If
                End Using
            End Using
        End Function
        '-------------------------------------------------------------------------------
        Public Function LiDB_GetType53_19(ByVal strArtNo As String) As TypeStructs.TYPE53_19
            ' The article number is used in full, and only the first returned row is mapped.
            Using sqlClcmd As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                Using sqlDRead As DbDataReader = Me.CreateDbDataReader(sqlClcmd)
                    If sqlDRead.Read Then
                        LiDB_GetType53_19.TypNr = CStr(sqlDRead("TypNr"))
                        With LiDB_GetType53_19
                            If IsDBNull(sqlDRead("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(sqlDRead("CAT_METRIC"))
                            End If
                            If IsDBNull(sqlDRead("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(sqlDRead("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(sqlDRead("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(sqlDRead("IS_NUCLEAR"))
                            End If
                            .C = CDbl(sqlDRead("c"))
                            .F = CDbl(sqlDRead("F"))
                            .S = CDbl(sqlDRead("s"))
                            .L = CDbl(sqlDRead("l"))
                            .H = CDbl(sqlDRead("h"))
                            .E1 = CDbl(sqlDRead("E1"))
                            .A1 = CDbl(sqlDRead("a1"))
                            ' Here the database column f1 is stored in a field also named f1.
                            ' LiDB_GetType53_29 stores a column of the same name in f_s instead.
                            .f1 = CDbl(sqlDRead("f1"))
                            .H1 = CDbl(sqlDRead("H1"))
                            .L2 = CDbl(sqlDRead("L2"))
                            .D2 = CDbl(sqlDRead("D2"))
                            .d21 = CDbl(sqlDRead("d21"))
                            ' Thirteen dimension columns are read in total. Each must be present
                            ' and non-null for the structure to be returned.
                            .n1 = CDbl(sqlDRead("n1"))
                        End With
                    Else
                        LiDB_GetType53_19 = New TypeStructs.TYPE53_19
                        ' If no row matches, the partially built return value is never seen by the
                        ' caller, because the exception replaces the return.
                        Throw New EPart3DdataDB("Function " & Reflection.MethodBase.GetCurrentMethod.Name _
                                                 & ": Part " & strArtNo & " not found in data table ! " & vbNewLine _
                                                 & "SQL : """ & sqlClcmd.CommandText & """")
                    End If
                End Using
            End Using
        End Function
        '-------------------------------------------------------------------------------
        Public Function LiDB_GetType53_29(ByVal strArtNo As String) As TypeStructs.TYPE53_29
            ' Built like LiDB_GetType53_19, but this type maps a different and larger column set.
            Using sqlClcmd As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                Using sqlDRead As DbDataReader = Me.CreateDbDataReader(sqlClcmd)
                    If sqlDRead.Read Then
                        LiDB_GetType53_29.TypNr = CStr(sqlDRead("TypNr"))
                        With LiDB_GetType53_29
                            If IsDBNull(sqlDRead("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(sqlDRead("CAT_METRIC"))
                            End If
                            If IsDBNull(sqlDRead("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(sqlDRead("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(sqlDRead("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(sqlDRead("IS_NUCLEAR"))
                            End If
                            ' Fourteen dimension columns are read. Ages is converted with CDbl
                            ' like the measured dimensions, so it must be numeric in the table.
                            .C = CDbl(sqlDRead("c"))
                            .F = CDbl(sqlDRead("F"))
                            .D = CDbl(sqlDRead("d"))
                            .D2 = CDbl(sqlDRead("D2"))
                            .D1 = CDbl(sqlDRead("D1"))
                            .f_s = CDbl(sqlDRead("f1")) ' #### Naming error in DB => "f1" must read as "f.s."
                            .S = CDbl(sqlDRead("s"))
                            .H = CDbl(sqlDRead("h"))
                            .A = CDbl(sqlDRead("a"))
                            .Z = CDbl(sqlDRead("z"))
                            .B = CDbl(sqlDRead("B"))
                            .G = CDbl(sqlDRead("g"))
                            .N = CDbl(sqlDRead("n"))
                            .Ages = CDbl(sqlDRead("Ages"))
                        End With
                    Else
                        LiDB_GetType53_29 = New TypeStructs.TYPE53_29
                        ' This uses the same not-found exception as every other method here, so a
                        ' single catch of EPart3DdataDB covers all these lookups.
                        Throw New EPart3DdataDB("Function " & Reflection.MethodBase.GetCurrentMethod.Name _
                                                 & ": Part " & strArtNo & " not found in data table ! " & vbNewLine _
                                                 & "SQL : """ & sqlClcmd.CommandText & """")
                    End If
                End Using
            End Using
        End Function
        '-------------------------------------------------------------------------------
    End Class
End Module
