' Looks up one catalogue row by article number and copies its columns into a typed structure, with
' one method per part type. Each method builds a command from strSqlSelect(strArtNo), opens a
' reader with CreateDbDataReader, reads only the first row and maps columns to fields. If no row
' comes back, it throws EPart3DdataDB with the function name, article number and SQL text. The
' Using blocks dispose the reader and then the command, on both return and throw. The code is
' compiled only when the Licad3D symbol is defined.
#If Licad3D
Imports System.Data.Common

Partial Module GlobalDbVar

    Partial Public MustInherit Class CustomPart3DdataDB


#Region "Type Access"


        ''' <summary>
        ''' Fills the function's implicit return variable inside the With block and returns it. The
        ''' SQL text for the article comes from strSqlSelect, so this method never chooses the table
        ''' itself.
        ''' </summary>
        Public Function LiDB_GetType12_9(ByVal strArtNo As String) As TypeStructs.TYPE12_9
            ' The command and reader are both scoped by Using. Because the exception below is
            ' thrown inside these blocks, the reader and command are still disposed when the
            ' article is missing.
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using r As DbDataReader = CreateDbDataReader(cmd)


                    ' Only the first row is consumed. If the query matches several rows, the rest
                    ' are ignored, so the first row returned by the SQL wins.
                    If r.Read() Then
                        With LiDB_GetType12_9
                            .TypNr = r("TypNr")
                            ' CAT_METRIC, CAT_IMPERIAL and IS_NUCLEAR may be NULL in the table.
                            ' They are turned into empty strings so the structure's text fields
                            ' never receive DBNull.
                            If IsDBNull(r("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = r("CAT_METRIC")
                            End If
                            If IsDBNull(r("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = r("CAT_IMPERIAL")
                            End If
                            If IsDBNull(r("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = r("IS_NUCLEAR")
                            End If
                            ' The dimension columns are assigned without a DBNull check. Any null
                            ' handling for them is not done here.
                            .l = r("l")
                            .B = r("B")
                            .w = r("w")
                            .r = r("r")
                            .s = r("s")
                            .D2 = r("D2")
                            .y = r("y")
                            .n = r("n")
                            .x = r("x")
                        End With
                        Return LiDB_GetType12_9
                    Else
                        LiDB_GetType12_9 = Nothing
                        ' The running method's name is read by reflection so the error message
                        ' names the exact lookup that failed.
                        Dim strFnName As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
                        ' The message is built from the function name, the article number, a line
                        ' break and the command text, which shows the SQL that returned no rows.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX3, strFnName, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using 'dr





            End Using 'cmd

        End Function

        ''' <summary>
        ''' Serves more than one table. Fields that only exist in table TYP16_9 are given defaults
        ''' first and read from the row only when the article belongs to that table.
        ''' </summary>
        Public Function LiDB_GetType16_15(ByVal strArtNo As String) As TypeStructs.TYPE16_15
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using r As DbDataReader = CreateDbDataReader(cmd)


                    If r.Read() Then
                        With LiDB_GetType16_15
                            .TypNr = r("TypNr")
                            If IsDBNull(r("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = r("CAT_METRIC")
                            End If
                            If IsDBNull(r("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = r("CAT_IMPERIAL")
                            End If
                            If IsDBNull(r("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = r("IS_NUCLEAR")
                            End If
                            .e = r("e")
                            .a1 = r("a1")
                            .F = r("F")
                            .b1 = r("b1")
                            .t = r("t")
                            .k = r("k")
                            .l = r("l")
                            .s = r("s")

                            ' The defaults are count 1 and every optional measure 0. For tables
                            ' other than TYP16_9 the reader is never asked for columns A, N, Z, C,
                            ' H, O, P, t1, aa1 or bb1, which those tables may not have.
                            .count = 1
                            .A = 0
                            .N = 0
                            .Z = 0
                            .C = 0
                            .H = 0
                            .O = 0
                            .P = 0
                            .t1 = 0
                            .aa1 = 0
                            .bb1 = 0

                            ' TableName resolves the article number to its table name. The
                            ' comparison is an exact string match on "TYP16_9".
                            If TableName(strArtNo) = "TYP16_9" Then
                                .A = r("A")
                                .N = r("N")
                                .Z = r("Z")
                                ' count depends on N and Z, so both must be read before this line.
                                ' Example: Z = 100 and N = 25 give 100 / 25 + 1 = 5. VB's "/"
                                ' divides as floating point, and the expression needs N to be
                                ' non-zero.
                                .count = .Z / .N + 1
                                .C = r("C")
                                .H = r("H")
                                .O = r("O")
                                .P = r("P")
                                .t1 = r("t1")
                                .aa1 = r("aa1")
                                .bb1 = r("bb1")
                            End If


                        End With
                        Return LiDB_GetType16_15
                    Else
                        LiDB_GetType16_15 = Nothing
                        Dim strFnName As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
                        ' Same not-found path as the other lookups, but it uses its own resource
                        ' string.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX31, strFnName, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using

        End Function

        ''' <summary>
        ''' The widest mapping in the file. Every column is copied straight to the field of the same
        ''' letter, with null handling only for the three text columns.
        ''' </summary>
        Public Function LiDB_GetType16_25(ByVal strArtNo As String) As TypeStructs.TYPE16_25
            ' Me.CreateDbCommandObject is the same instance call as the unqualified form used in
            ' the other lookups.
            Using cmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))
                Using r As DbDataReader = CreateDbDataReader(cmd)


                    If r.Read() Then
                        With LiDB_GetType16_25
                            .TypNr = r("TypNr")
                            If IsDBNull(r("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = r("CAT_METRIC")
                            End If
                            If IsDBNull(r("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = r("CAT_IMPERIAL")
                            End If
                            If IsDBNull(r("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = r("IS_NUCLEAR")
                            End If

                            ' VB member names are case-insensitive, so fields such as d, D1, D2,
                            ' d3 and D4 stay distinct only through their digits. A new field that
                            ' differs from an existing one only by case would clash.
                            .a = r("a")
                            .B = r("B")
                            .b1 = r("b1")
                            .c = r("c")
                            .d = r("d")
                            .D1 = r("D1")
                            .D2 = r("D2")
                            .d3 = r("d3")
                            .D4 = r("D4")
                            .e = r("e")
                            .F = r("F")
                            .g = r("g")
                            .h = r("h")
                            .i = r("i")
                            .j = r("j")
                            .k = r("k")
                            .k1 = r("k1")
                            .l = r("l")
                            .m = r("m")
                            .n = r("n")
                            .O = r("O")
                            .P = r("P")
                            .p1 = r("p1")
                            .Q = r("Q")
                            .r = r("r")
                            .R1 = r("R1")
                            .R2 = r("R2")
                            .R3 = r("R3")
                            .R4 = r("R4")
                            .RD = r("RD")
                            .s = r("s")
                            .SG = r("SG")
                            .t = r("t")
                            .U = r("U")
                            .v = r("v")
                            .w = r("w")
                            .x = r("x")
                            .X1 = r("X1")
                            .y = r("y")
                            .z = r("z")

                        End With

                        ' The structure was filled through the function-name variable, so
                        ' returning it hands back the populated value.
                        Return LiDB_GetType16_25

                    Else
                        LiDB_GetType16_25 = Nothing
                        Dim strFnName As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX32, strFnName, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using 'dr
            End Using
        End Function


        ''' <summary>
        ''' Unlike the lookups above, this one fills a local structure p and returns it, not the
        ''' function-name variable.
        ''' </summary>
        Public Function LiDB_GetType18(ByVal strArtNo As String) As TypeStructs.TYPE18
            Using cmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))
                Using r As DbDataReader = CreateDbDataReader(cmd)


                    If r.Read() Then
                        Dim p As TypeStructs.TYPE18
                        With p
                            .TypNr = r("TypNr")
                            If IsDBNull(r("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = r("CAT_METRIC")
                            End If
                            If IsDBNull(r("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = r("CAT_IMPERIAL")
                            End If
                            If IsDBNull(r("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = r("IS_NUCLEAR")
                            End If


                            .E = r("E")
                            .X1 = r("X1")
                            .B_G = r("B_G")
                            .W1 = r("W1")
                            ' Field L is read from column "l". The reader's column lookup by name
                            ' is what links the two spellings.
                            .L = r("l")
                            .A = r("A")
                            .k1 = r("k1")
                            .k2 = r("k2")
                            ' O is derived, not read. It is the span k2 − k1, so both must be
                            ' assigned first. Example: k1 = 10 and k2 = 35 give O = 25.
                            .O = .k2 - .k1

                            .h = r("h")
                            .x = r("x")
                            .sm_SW = r("sm_SW")
                            .d2 = r("d2")
                            .smp_B2 = r("smp_B2")
                            .la_B = r("la_B")
                            .d3 = r("d3")
                            .R = r("R")
                            .s = r("s")
                            ' The "Sonderform-GRADE" column may be NULL. Unlike the text columns,
                            ' a null here becomes the number 0, so callers see grade 0 when none
                            ' is stored.
                            If IsDBNull(r("Sonderform-GRADE")) Then
                                .GRADE = 0
                            Else
                                .GRADE = r("Sonderform-GRADE")
                            End If

                        End With
                        Return p
                    Else
                        LiDB_GetType18 = Nothing
                        Dim strFnName As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
                        ' The not-found message uses the same resource string as the TYPE19 and
                        ' TYPE19_G lookups.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX38, strFnName, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function


        ''' <summary>
        ''' Fills a local structure like the TYPE18 lookup and shares its E, A, k1, k2, O, h, x, B_G
        ''' and GRADE handling.
        ''' </summary>
        Public Function LiDB_GetType19(ByVal strArtNo As String) As TypeStructs.TYPE19
            Using cmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))
                Using r As DbDataReader = CreateDbDataReader(cmd)


                    If r.Read() Then
                        Dim p As TypeStructs.TYPE19
                        With p
                            .TypNr = r("TypNr")
                            If IsDBNull(r("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = r("CAT_METRIC")
                            End If
                            If IsDBNull(r("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = r("CAT_IMPERIAL")
                            End If
                            If IsDBNull(r("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = r("IS_NUCLEAR")
                            End If

                            .E = r("E")
                            .l = r("l")
                            .A = r("A")
                            .k1 = r("k1")
                            .k2 = r("k2")
                            ' Same derivation as in TYPE18: O = k2 − k1, computed after both
                            ' values are read.
                            .O = .k2 - .k1
                            .h = r("h")
                            .x = r("x")
                            .B_G = r("B_G")
                            .U = r("U")
                            .U1 = r("U1")
                            .U2 = r("U2")
                            .t3 = r("t3")
                            .X_KS = r("X_KS")
                            .Z3 = r("Z3")
                            .D1 = r("D1")
                            ' Fields D2 and D3 come from columns D2_KS and D3_KS, while D1 comes
                            ' from plain D1. The field names do not match the column names here.
                            .D2 = r("D2_KS")
                            .D3 = r("D3_KS")
                            .Pt = r("Pt")
                            .Pt1 = r("Pt1")
                            ' A null grade maps to 0, the same rule as in TYPE18.
                            If IsDBNull(r("Sonderform-GRADE")) Then
                                .GRADE = 0
                            Else
                                .GRADE = r("Sonderform-GRADE")
                            End If

                        End With
                        Return p
                    Else
                        LiDB_GetType19 = Nothing
                        Dim strFnName As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX38, strFnName, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Maps the TYPE19_G row through the function-name variable. Several fields take their
        ''' values from columns with different names.
        ''' </summary>
        Public Function LiDB_GetType19_G(ByVal strArtNo As String) As TypeStructs.TYPE19_G
            Using cmd As DbCommand = Me.CreateDbCommandObject(strSqlSelect(strArtNo))
                Using r As DbDataReader = CreateDbDataReader(cmd)


                    If r.Read() Then
                        With LiDB_GetType19_G
                            .TypNr = r("TypNr")
                            If IsDBNull(r("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = r("CAT_METRIC")
                            End If
                            If IsDBNull(r("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = r("CAT_IMPERIAL")
                            End If
                            If IsDBNull(r("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = r("IS_NUCLEAR")
                            End If

                            .Referenz = r("Referenz")
                            .A = r("A")
                            .B = r("B")
                            .t = r("t")
                            .U = r("U")
                            .C = r("C")
                            .R = r("R")
                            .s = r("s")
                            .d1 = r("d1")
                            .d3 = r("d3")
                            .J = r("J")
                            ' "As" is a reserved word in VB, and the field dAS receives column AS.
                            .dAS = r("AS")
                            .EF = r("EF")
                            ' GewG is filled from column Gew_gelenk. Renaming either side requires
                            ' changing this line.
                            .GewG = r("Gew_gelenk")
                            .V = r("V")
                            .SG = r("SG")
                            .SW = r("SW")


                        End With
                        Return LiDB_GetType19_G
                    Else
                        LiDB_GetType19_G = Nothing
                        Dim strFnName As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX38, strFnName, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using

            End Using
        End Function

        ''' <summary>
        ''' The smallest mapping: the three text columns plus e, r, F, h, SG, k and a, with the same
        ''' first-row-only and throw-on-missing behaviour as the other lookups.
        ''' </summary>
        Public Function LiDB_GetType202(ByVal strArtNo As String) As TypeStructs.TYPE202
            Using cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using r As DbDataReader = CreateDbDataReader(cmd)


                    If r.Read() Then
                        With LiDB_GetType202
                            .TypNr = r("TypNr")
                            If IsDBNull(r("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = r("CAT_METRIC")
                            End If
                            If IsDBNull(r("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = r("CAT_IMPERIAL")
                            End If
                            If IsDBNull(r("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = r("IS_NUCLEAR")
                            End If

                            .e = r("e")
                            .r = r("r")
                            .F = r("F")
                            .h = r("h")
                            .SG = r("SG")
                            .k = r("k")
                            .a = r("a")

                        End With
                        Return LiDB_GetType202
                    Else
                        LiDB_GetType202 = Nothing
                        Dim strFnName As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
                        ' A missing article leaves nothing to return. The throw carries the
                        ' function name and SQL so the caller can report which TYPE202 lookup
                        ' failed.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX33, strFnName, strArtNo, vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using
        End Function

#End Region

    End Class


End Module
#End If
