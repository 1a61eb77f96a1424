' Reads one catalogue row per part type from the part database and copies its columns into the
' matching typed record from TypeStructs. Every function passes strArtNo to strSqlSelect for the
' base query, opens a command and a reader through CreateDbCommandObject and CreateDbDataReader,
' and uses only the first row returned. The three catalogue text columns are mapped from NULL to
' empty strings, while the remaining columns are converted directly. The Type78 and Type79
' variants append a size condition and an ascending sort, so the first row is the smallest entry
' that still reaches the requested dimension. When no row comes back, each function throws
' EPart3DdataDB with its own name, the article number and the SQL text.
Imports System.Data.Common

Partial Module GlobalDbVar

    Partial Public MustInherit Class CustomPart3DdataDB

        ' Returns the struct associated to the selected TypNr if the Beam database
        ' If the selected TypNr is not found raises an exception
        Public Function LiDB_GetType75(ByVal strArtNo As String) As TypeStructs.TYPE75
            ' The command is built from strSqlSelect(strArtNo) alone, so whether a row matches
            ' depends only on that query. The nested Using blocks dispose the reader and then the
            ' command, even when the not-found exception leaves the function.
            Using objCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using objReader As DbDataReader = CreateDbDataReader(objCommand)
                    ' Only the first row is read. If the query returns several rows for the same
                    ' article number, the rest are ignored.
                    If objReader.Read Then
                        ' The fields are written straight into the function's return variable,
                        ' which becomes the result when the function ends without an exception.
                        With LiDB_GetType75
                            ' TypNr has no DBNull check, so a NULL here makes CStr throw an
                            ' InvalidCastException instead of returning a record.
                            .TypNr = CStr(objReader("TypNr"))
                            ' The three catalogue columns may be NULL. They are mapped to an empty
                            ' string, so callers can compare or display them without their own
                            ' DBNull check.
                            If IsDBNull(objReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(objReader("CAT_METRIC"))
                            End If
                            If IsDBNull(objReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(objReader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(objReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(objReader("IS_NUCLEAR"))
                            End If
                            ' The dimensions go through CDbl without a null check, so a NULL in
                            ' any of these four columns raises an InvalidCastException before the
                            ' record is returned.
                            .a = CDbl(objReader("a"))     ' depth
                            .e = CDbl(objReader("e"))     ' flight
                            .c = CDbl(objReader("c"))     ' profile-width
                            .s = CDbl(objReader("s"))     ' thickness of material
                        End With
                    Else
                        LiDB_GetType75 = Nothing
                        ' GetCurrentMethod returns the running function, so the message begins
                        ' "Function LiDB_GetType75: Part " followed by strArtNo and " not found in
                        ' data table !", then the SQL on a new line.
                        Dim strFunctionName As String = Reflection.MethodBase.GetCurrentMethod.Name
                        ' The message is built while objCommand is still inside its Using block,
                        ' so CommandText shows the exact query that found nothing. This lets the
                        ' text produced by strSqlSelect be checked from the exception alone.
                        Throw New EPart3DdataDB("Function " & strFunctionName & ": " & "Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                          "SQL : """ & objCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ' Returns the struct associated to the selected TypNr if the Beam database
        ' If the selected TypNr is not found raises an exception
        Public Function LiDB_GetType760(ByVal strArtNo As String) As TypeStructs.TYPE760
            ' This is the same lookup as LiDB_GetType75 and differs only in the columns copied
            ' into TYPE760.
            Using objCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using objReader As DbDataReader = CreateDbDataReader(objCommand)
                    If objReader.Read Then
                        With LiDB_GetType760
                            .TypNr = CStr(objReader("TypNr"))
                            If IsDBNull(objReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(objReader("CAT_METRIC"))
                            End If
                            If IsDBNull(objReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(objReader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(objReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(objReader("IS_NUCLEAR"))
                            End If
                            ' All eleven dimension columns from c through k5 are required. A NULL
                            ' among them makes CDbl throw, and a column name missing from the
                            ' result set makes the reader's indexer throw, in both cases before
                            ' any record is returned.
                            .c = CDbl(objReader("c"))           ' UNWIDTH
                            .bmin = CDbl(objReader("bmin"))     ' BEARING-WIDTH
                            .tmax = CDbl(objReader("tmax"))     ' BEARING DEPTH
                            .s = CDbl(objReader("s"))           ' MATERIAL THICKNESS
                            .a1 = CDbl(objReader("a1"))         ' VAULT DEPTH 1
                            .a2 = CDbl(objReader("a2"))         ' VAULT DEPTH 2
                            .k1 = CDbl(objReader("k1"))
                            .k2 = CDbl(objReader("k2"))         ' HEIGHT BARREL
                            .k3 = CDbl(objReader("k3"))
                            .k4 = CDbl(objReader("k4"))         ' THICKNESS COVER
                            .k5 = CDbl(objReader("k5"))
                        End With
                    Else
                        LiDB_GetType760 = Nothing
                        ' The failure path matches LiDB_GetType75, so the message names
                        ' LiDB_GetType760 and carries the unchanged base query.
                        Dim strFunctionName As String = Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & strFunctionName & ": " & "Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                          "SQL : """ & objCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ' Returns the struct associated to the selected TypNr if the Beam database
        ' If the selected TypNr is not found raises an exception
        Public Function LiDB_GetType761(ByVal strArtNo As String) As TypeStructs.TYPE761
            ' This uses the same base-query pattern, and TYPE761 receives sixteen dimension
            ' columns on top of the shared text columns.
            Using objCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using objReader As DbDataReader = CreateDbDataReader(objCommand)
                    If objReader.Read Then
                        With LiDB_GetType761
                            .TypNr = CStr(objReader("TypNr"))
                            If IsDBNull(objReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(objReader("CAT_METRIC"))
                            End If
                            If IsDBNull(objReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(objReader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(objReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(objReader("IS_NUCLEAR"))
                            End If
                            .c = CDbl(objReader("c"))           ' UNWIDTH
                            .bmin = CDbl(objReader("bmin"))     ' BEARING-WIDTH
                            .bmax = CDbl(objReader("bmax"))     ' BEARING max
                            .x = CDbl(objReader("x"))           ' BEARING tan
                            .tmax = CDbl(objReader("tmax"))     ' BEARING DEPTH
                            ' Lmin and Lmax are only copied here. Unlike the Type79 functions,
                            ' this query neither filters nor sorts on them, so strArtNo alone
                            ' selects the row.
                            .Lmin = CDbl(objReader("Lmin"))     ' minimum length
                            .Lmax = CDbl(objReader("Lmax"))     ' maximum length
                            .e = CDbl(objReader("e"))           ' flight
                            ' The field E_x is filled from the column named E1. A rename on either
                            ' side has to keep this pairing.
                            .E_x = CDbl(objReader("E1"))        ' pipe axis
                            .s = CDbl(objReader("s"))           ' MATERIAL THICKNESS
                            .a = CDbl(objReader("a"))           ' STIFFENER
                            .k1 = CDbl(objReader("k1"))
                            .k2 = CDbl(objReader("k2"))         ' HEIGHT BARREL
                            .k3 = CDbl(objReader("k3"))
                            .k4 = CDbl(objReader("k4"))         ' THICKNESS COVER
                            .k5 = CDbl(objReader("k5"))
                        End With
                    Else
                        LiDB_GetType761 = Nothing
                        Dim strFunctionName As String = Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & strFunctionName & ": " & "Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                          "SQL : """ & objCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ' Returns the struct associated to the selected TypNr if the Beam database
        ' If the selected TypNr is not found raises an exception
        Public Function LiDB_GetType77(ByVal strArtNo As String) As TypeStructs.TYPE77
            ' This follows the same pattern, but the record holds one integer value besides six
            ' doubles.
            Using objCommand As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using objReader As DbDataReader = CreateDbDataReader(objCommand)
                    If objReader.Read Then
                        With LiDB_GetType77
                            .TypNr = CStr(objReader("TypNr"))
                            If IsDBNull(objReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(objReader("CAT_METRIC"))
                            End If
                            If IsDBNull(objReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(objReader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(objReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(objReader("IS_NUCLEAR"))
                            End If
                            ' LG_INTERN goes through CInt, so a fractional stored value is rounded
                            ' to the nearest integer with halves going to the even one. For
                            ' example, 2.5 becomes 2 and 3.5 becomes 4. A NULL throws.
                            .LG_INTERN = CInt(objReader("LG_INTERN"))
                            ' These six dimensions are read one to one from columns of the same
                            ' upper-case names, with no null check.
                            .E = CDbl(objReader("E"))
                            .B = CDbl(objReader("B"))
                            .H = CDbl(objReader("H"))
                            .R = CDbl(objReader("R"))
                            .R2 = CDbl(objReader("R2"))
                            .T = CDbl(objReader("T"))
                        End With
                    Else
                        LiDB_GetType77 = Nothing
                        Dim strFunctionName As String = Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & strFunctionName & ": " & "Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                          "SQL : """ & objCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ' Returns the struct associated to the selected TypNr if the Beam database
        ' If the selected TypNr is not found raises an exception
        Public Function LiDB_GetType78(ByVal strArtNo As String, ByVal CurrentFlangeWidth As Double) As TypeStructs.TYPE78
            ' The return variable starts from its default value before the extended query string
            ' is built.
            LiDB_GetType78 = Nothing
            ' The extra condition is appended with " and ", so the text from strSqlSelect must end
            ' in a condition that can be extended. Sorting by b_Beam makes the first row the
            ' narrowest b_Beam not below CurrentFlangeWidth. For example, with widths 100, 120 and
            ' 140 and a flange of 110, the rows 120 and 140 pass and 120 is returned, while a
            ' flange of 150 passes none and throws. InvariantCulture writes 110.5 with a period
            ' rather than a locale comma.
            Dim strSqlCommand As String = strSqlSelect(strArtNo) & " and ((b_Beam*1) >= " & CurrentFlangeWidth.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") order by b_Beam"
            ' The command uses the extended string, so CommandText in any error message includes
            ' the width condition and the sort.
            Using objCommand As DbCommand = CreateDbCommandObject(strSqlCommand)
                Using objReader As DbDataReader = CreateDbDataReader(objCommand)
                    If objReader.Read Then
                        With LiDB_GetType78
                            .TypNr = CStr(objReader("TypNr"))
                            If IsDBNull(objReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(objReader("CAT_METRIC"))
                            End If
                            If IsDBNull(objReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(objReader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(objReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(objReader("IS_NUCLEAR"))
                            End If
                            ' B takes the b_Beam column that drove the selection, so it is always
                            ' at least CurrentFlangeWidth. B_x below comes from the separate
                            ' column B, and the two must not be swapped when the mapping changes.
                            .B = CDbl(objReader("b_Beam"))
                            .e = CDbl(objReader("e"))
                            .v = CDbl(objReader("v"))
                            .m = CDbl(objReader("m"))
                            .c = CDbl(objReader("c"))
                            .Ri = CDbl(objReader("Ri"))
                            .d = CDbl(objReader("d"))
                            .h = CDbl(objReader("h"))
                            .s = CDbl(objReader("s"))
                            .O = CDbl(objReader("O"))
                            .U = CDbl(objReader("U"))
                            .j = CDbl(objReader("j"))
                            .g = CDbl(objReader("g"))
                            .F = CDbl(objReader("F"))
                            .w = CDbl(objReader("w"))
                            .x = CDbl(objReader("x"))
                            ' B_x reads column B, which is distinct from the b_Beam value stored
                            ' in field B.
                            .B_x = CDbl(objReader("B"))
                        End With
                    Else
                        LiDB_GetType78 = Nothing
                        Dim strFunctionName As String = Reflection.MethodBase.GetCurrentMethod.Name
                        ' When no width passes, the message reports only strArtNo. The flange
                        ' width that was asked for is visible only inside the quoted SQL.
                        Throw New EPart3DdataDB("Function " & strFunctionName & ": " & "Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                          "SQL : """ & objCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ' Returns the struct associated to the selected TypNr if the Beam database
        ' If the selected TypNr is not found raises an exception
        Public Function LiDB_GetType79_11(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE79_11
            LiDB_GetType79_11 = Nothing
            ' The selection works like LiDB_GetType78 but on Lmax: the row with the smallest Lmax
            ' that is at least CurrentLdim wins. For example, with Lmax values 500, 1000 and 1500,
            ' a CurrentLdim of 800 gives the 1000 row, and exactly 1000 also gives it because the
            ' test is >=.
            Dim strSqlCommand As String = strSqlSelect(strArtNo) & " and ((Lmax*1) >= " & CurrentLdim.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") order by Lmax"
            Using objCommand As DbCommand = CreateDbCommandObject(strSqlCommand)
                Using objReader As DbDataReader = CreateDbDataReader(objCommand)
                    If objReader.Read Then
                        With LiDB_GetType79_11
                            .TypNr = CStr(objReader("TypNr"))
                            If IsDBNull(objReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(objReader("CAT_METRIC"))
                            End If
                            If IsDBNull(objReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(objReader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(objReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(objReader("IS_NUCLEAR"))
                            End If
                            ' Lmax holds the length limit of the selected row, which is at least
                            ' CurrentLdim and not necessarily equal to it.
                            .Lmax = CDbl(objReader("Lmax"))
                            .x = CDbl(objReader("x"))
                            .a = CDbl(objReader("a"))
                            .h = CDbl(objReader("h"))
                            .H1 = CDbl(objReader("H1"))
                            .U = CDbl(objReader("U"))
                            .e = CDbl(objReader("e"))
                        End With
                    Else
                        LiDB_GetType79_11 = Nothing
                        Dim strFunctionName As String = Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & strFunctionName & ": " & "Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                          "SQL : """ & objCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ' Returns the struct associated to the selected TypNr if the Beam database
        ' If the selected TypNr is not found raises an exception
        Public Function LiDB_GetType79_15(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE79_15
            LiDB_GetType79_15 = Nothing
            ' This uses the same Lmax filter and ascending order as LiDB_GetType79_11, so the same
            ' worked selection applies.
            Dim strSqlCommand As String = strSqlSelect(strArtNo) & " and ((Lmax*1) >= " & CurrentLdim.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") order by Lmax"
            Using objCommand As DbCommand = CreateDbCommandObject(strSqlCommand)
                Using objReader As DbDataReader = CreateDbDataReader(objCommand)
                    If objReader.Read Then
                        With LiDB_GetType79_15
                            .TypNr = CStr(objReader("TypNr"))
                            If IsDBNull(objReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(objReader("CAT_METRIC"))
                            End If
                            If IsDBNull(objReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(objReader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(objReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(objReader("IS_NUCLEAR"))
                            End If
                            .Lmax = CDbl(objReader("Lmax"))
                            .e = CDbl(objReader("e"))
                            .B = CDbl(objReader("B"))
                            ' Pt is read as text, but it has no DBNull check like the catalogue
                            ' columns. A NULL Pt therefore throws instead of becoming an empty
                            ' string.
                            .Pt = CStr(objReader("Pt"))
                            ' PH, PB and PD and the three T3-prefixed values are plain doubles
                            ' copied as stored, and a NULL in any of them throws.
                            .PH = CDbl(objReader("PH"))
                            .PB = CDbl(objReader("PB"))
                            .PD = CDbl(objReader("PD"))
                            .T3PH = CDbl(objReader("T3PH"))
                            .T3PB = CDbl(objReader("T3PB"))
                            .T3PD = CDbl(objReader("T3PD"))
                        End With
                    Else
                        LiDB_GetType79_15 = Nothing
                        Dim strFunctionName As String = Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & strFunctionName & ": " & "Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                          "SQL : """ & objCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ' Returns the struct associated to the selected TypNr if the Beam database
        ' If the selected TypNr is not found raises an exception
        Public Function LiDB_GetType79_19(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE79_19
            LiDB_GetType79_19 = Nothing
            ' Here Lmax is compared as it stands, without the *1 used in the other length filters.
            ' The row taken is still the smallest Lmax not below CurrentLdim, because of the
            ' ascending sort.
            Dim strSqlCommand As String = strSqlSelect(strArtNo) & " and ( Lmax >= " & CurrentLdim.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") order by Lmax"
            Using objCommand As DbCommand = CreateDbCommandObject(strSqlCommand)
                Using objReader As DbDataReader = CreateDbDataReader(objCommand)
                    If objReader.Read Then
                        With LiDB_GetType79_19
                            .TypNr = CStr(objReader("TypNr"))
                            If IsDBNull(objReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(objReader("CAT_METRIC"))
                            End If
                            If IsDBNull(objReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(objReader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(objReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(objReader("IS_NUCLEAR"))
                            End If
                            ' Beyond TypNr and the shared text columns, this record needs only e
                            ' and Lmax.
                            .e = CDbl(objReader("e"))
                            .Lmax = CDbl(objReader("Lmax"))
                        End With
                    Else
                        LiDB_GetType79_19 = Nothing
                        Dim strFunctionName As String = Reflection.MethodBase.GetCurrentMethod.Name
                        Throw New EPart3DdataDB("Function " & strFunctionName & ": " & "Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                          "SQL : """ & objCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

        ' Returns the struct associated to the selected TypNr if the Beam database
        ' If the selected TypNr is not found raises an exception
        Public Function LiDB_GetType79_37(ByVal strArtNo As String, ByVal CurrentLdim As Double) As TypeStructs.TYPE79_37
            LiDB_GetType79_37 = Nothing
            ' This uses the same length filter and ordering as LiDB_GetType79_11, so the first row
            ' is the shortest class that still covers CurrentLdim.
            Dim strSqlCommand As String = strSqlSelect(strArtNo) & " and ((Lmax*1) >= " & CurrentLdim.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") order by Lmax"
            Using objCommand As DbCommand = CreateDbCommandObject(strSqlCommand)
                Using objReader As DbDataReader = CreateDbDataReader(objCommand)
                    If objReader.Read Then
                        With LiDB_GetType79_37
                            .Lmax = CDbl(objReader("Lmax"))
                            .TypNr = CStr(objReader("TypNr"))
                            If IsDBNull(objReader("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = CStr(objReader("CAT_METRIC"))
                            End If
                            If IsDBNull(objReader("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = CStr(objReader("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(objReader("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = CStr(objReader("IS_NUCLEAR"))
                            End If
                            .Lmax = CDbl(objReader("Lmax"))
                            ' e, a, B and s are converted directly with CDbl, and a NULL in any of
                            ' them throws an InvalidCastException.
                            .e = CDbl(objReader("e"))
                            .a = CDbl(objReader("a"))
                            .B = CDbl(objReader("B"))
                            .s = CDbl(objReader("s"))
                        End With
                    Else
                        LiDB_GetType79_37 = Nothing
                        Dim strFunctionName As String = Reflection.MethodBase.GetCurrentMethod.Name
                        ' The not-found path throws like the other functions, naming
                        ' LiDB_GetType79_37 and including the SQL with the length condition.
                        Throw New EPart3DdataDB("Function " & strFunctionName & ": " & "Part " & strArtNo & " not found in data table ! " & vbCrLf & _
                                          "SQL : """ & objCommand.CommandText & """")
                    End If
                End Using
            End Using
        End Function

    End Class

End Module
