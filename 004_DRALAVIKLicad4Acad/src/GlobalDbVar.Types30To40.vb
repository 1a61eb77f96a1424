' Reads one catalog row per article number and copies its columns into a structure specific to
' each part type, with one function per type number. Each function builds its SELECT text with
' strSqlSelect and opens a command and data reader through CreateDbCommandObject and
' CreateDbDataReader. It then fills its own return variable through a With block. NULL in the text
' columns CAT_METRIC, CAT_IMPERIAL and IS_NUCLEAR becomes an empty string, while the dimension
' columns are copied as read. When the query yields no row, the function throws EPart3DdataDB
' carrying its own name, the article number and the SQL text, so callers must be ready to catch
' that exception.
Imports System.Data.Common
Imports FirebirdSql.Data.FirebirdClient
Imports System.Math

Imports DRALAVIK.UtilityLicad
Imports Dralavik.Log.LogMessage

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Module GlobalDbVar

    Partial Public MustInherit Class CustomPart3DdataDB
        'type specific active records (structures)

        Public Function LiDB_GetType30(ByVal strArtNo As String) As TYPE30
            'Type 30: S-Leg
            Dim SPart3DdataDB As Resources.ResourceManager = My.Resources.ResourceManager

            ' The With target is the function's return variable, so every member assignment below
            ' writes into the value that End Function hands back and no explicit Return is needed.
            With LiDB_GetType30
                ' Declaring both resources in one Using works like nested blocks: at End Using, or
                ' when the Throw below leaves early, the reader is disposed first and then the
                ' command.
                Using Cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo)), Reader As DbDataReader = CreateDbDataReader(Cmd)
                    ' Only the first row is used; if several rows match the article number, the
                    ' rest are ignored and no error is raised.
                    If Reader.Read() Then
                        .TypNr = Reader.Item("TypNr")
                        ' A NULL catalog number becomes "", so callers test for an empty string
                        ' rather than DBNull. The next two columns follow the same rule.
                        If IsDBNull(Reader.Item("CAT_METRIC")) Then
                            .CAT_METRIC = ""
                        Else
                            .CAT_METRIC = Reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(Reader.Item("CAT_IMPERIAL")) Then
                            .CAT_IMPERIAL = ""
                        Else
                            .CAT_IMPERIAL = Reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(Reader.Item("IS_NUCLEAR")) Then
                            .IS_NUCLEAR = ""
                        Else
                            .IS_NUCLEAR = Reader.Item("IS_NUCLEAR")
                        End If
                        ' From here on the dimension columns have no DBNull check; each value goes
                        ' into its field as the reader returns it.
                        .d = Reader.Item("d")
                        .c = Reader.Item("c")
                        .B = Reader.Item("B")
                        .r = Reader.Item("r")
                        .F = Reader.Item("F")
                        .a = Reader.Item("a")
                        .SG = Reader.Item("SG")
                    Else
                        ' GetCurrentMethod runs inside this method, so the message names this
                        ' function, for example LiDB_GetType30, and not its caller.
                        Dim strFctnName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' The format arguments are {0} function name, {1} article number, {2} line
                        ' break and {3} SQL text. CommandText is read here, while Cmd is still
                        ' alive inside the Using. The string comes from the plug-in's own resources.
                        Throw New EPart3DdataDB(String.Format(SPart3DdataDB.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX3"), strFctnName, strArtNo, vbCrLf, Cmd.CommandText))
                    End If
                End Using
            End With
        End Function

        ''' <summary>
        ''' Loads the catalog row of a type 32 article into a TYPE32 in the same read, null-handling
        ''' and throw sequence as LiDB_GetType30, with a different set of dimension columns.
        ''' </summary>
        Public Function LiDB_GetType32(ByVal strArtNo As String) As TYPE32
            'Type 32: U-bend
            With LiDB_GetType32
                Using Cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo)), Reader As DbDataReader = CreateDbDataReader(Cmd)
                    ' A matching row is required; there is no fallback or default record for an
                    ' unknown article number.
                    If Reader.Read() Then
                        .TypNr = Reader.Item("TypNr")
                        If IsDBNull(Reader.Item("CAT_METRIC")) Then
                            .CAT_METRIC = ""
                        Else
                            .CAT_METRIC = Reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(Reader.Item("CAT_IMPERIAL")) Then
                            .CAT_IMPERIAL = ""
                        Else
                            .CAT_IMPERIAL = Reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(Reader.Item("IS_NUCLEAR")) Then
                            .IS_NUCLEAR = ""
                        Else
                            .IS_NUCLEAR = Reader.Item("IS_NUCLEAR")
                        End If
                        ' The column names in quotes must match the result set produced by
                        ' strSqlSelect; a missing column makes Reader.Item fail before the
                        ' structure is returned.
                        .e = Reader.Item("e")
                        .H1 = Reader.Item("H1")
                        .D1 = Reader.Item("D1")
                        .d3 = Reader.Item("d3")
                        .r = Reader.Item("r")
                        .k = Reader.Item("k")
                        .R1 = Reader.Item("R1")
                        .k1 = Reader.Item("k1")
                        .SG = Reader.Item("SG")
                    Else
                        Dim strFctnName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' The message pattern comes from the typed My.Resources property instead
                        ' of a key lookup through the ResourceManager. It is given the same four
                        ' arguments: function name, article number, line break and SQL text.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX315, strFctnName, strArtNo, vbCrLf, Cmd.CommandText))
                    End If
                End Using
            End With
        End Function

        ''' <summary>
        ''' Loads the catalog row of a type 33 article into a TYPE33. Of the shown functions, this
        ''' one maps the fewest dimension columns besides type 40: d, r, F, c and SG.
        ''' </summary>
        Public Function LiDB_GetType33(ByVal strArtNo As String) As TYPE33
            'Type 33: Compact expansion loop
            With LiDB_GetType33
                Using Cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo)), Reader As DbDataReader = CreateDbDataReader(Cmd)
                    ' Read returns False on an empty result, which sends control to the Throw
                    ' branch; the structure is then never returned.
                    If Reader.Read() Then
                        .TypNr = Reader.Item("TypNr")
                        If IsDBNull(Reader.Item("CAT_METRIC")) Then
                            .CAT_METRIC = ""
                        Else
                            .CAT_METRIC = Reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(Reader.Item("CAT_IMPERIAL")) Then
                            .CAT_IMPERIAL = ""
                        Else
                            .CAT_IMPERIAL = Reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(Reader.Item("IS_NUCLEAR")) Then
                            .IS_NUCLEAR = ""
                        Else
                            .IS_NUCLEAR = Reader.Item("IS_NUCLEAR")
                        End If
                        ' These five dimension columns are copied without a null check, like those
                        ' of the other types.
                        .d = Reader.Item("d")
                        .r = Reader.Item("r")
                        .F = Reader.Item("F")
                        .c = Reader.Item("c")
                        .SG = Reader.Item("SG")
                    Else
                        Dim strFctnName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' Each function reads its own resource entry, distinguished by a numeric
                        ' suffix, so changing the wording of one message does not change the
                        ' others.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX316, strFctnName, strArtNo, vbCrLf, Cmd.CommandText))

                    End If
                End Using
            End With
        End Function

        ''' <summary>
        ''' Loads the catalog row of a type 34 article into a TYPE34. This type has the largest
        ''' mapping in the file, with length steps, load values and several column names that differ
        ''' from the field names.
        ''' </summary>
        Public Function LiDB_GetType34(ByVal strArtNo As String) As TYPE34
            'Type 34: Slide transom, Anchor
            With LiDB_GetType34
                ' The SQL text is stored in a local before the command is created. The command and
                ' reader use separate nested Using blocks, which give the same disposal order as
                ' the combined form in the other functions.
                Dim strSqlCmd As String = strSqlSelect(strArtNo)
                Using Cmd As DbCommand = CreateDbCommandObject(strSqlCmd)
                    Using Reader As DbDataReader = CreateDbDataReader(Cmd)
                        If Reader.Read() Then
                            .TypNr = Reader.Item("TypNr")
                            If IsDBNull(Reader.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""
                            Else
                                .CAT_METRIC = Reader.Item("CAT_METRIC")
                            End If
                            If IsDBNull(Reader.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""
                            Else
                                .CAT_IMPERIAL = Reader.Item("CAT_IMPERIAL")
                            End If
                            If IsDBNull(Reader.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""
                            Else
                                .IS_NUCLEAR = Reader.Item("IS_NUCLEAR")
                            End If
                            ' Column and field names differ for this type: L_MIN goes to
                            ' t34_L_min, L_2 to t34_L_2, T2 to t34_t2 and so on. Renaming a
                            ' database column means changing the quoted string here, not the
                            ' field.
                            .t34_L_min = Reader.Item("L_MIN")
                            .t34_L_2 = Reader.Item("L_2")
                            .t34_L_3 = Reader.Item("L_3")
                            ' L_MAX goes to the plain field L_max, while the other length columns
                            ' use t34_ fields, so both naming styles have to be kept when editing
                            ' TYPE34.
                            .L_max = Reader.Item("L_MAX")
                            .DA = Reader.Item("DA")
                            .F = Reader.Item("F")
                            .B = Reader.Item("B")
                            .D = Reader.Item("D")
                            .E = Reader.Item("E")
                            .dN = Reader.Item("DN")
                            .d2 = Reader.Item("D2")
                            .d4 = Reader.Item("D4")
                            .t1 = Reader.Item("T1")
                            .t34_t2 = Reader.Item("T2")
                            .s = Reader.Item("s")
                            .H = Reader.Item("H")
                            .t34_O = Reader.Item("O")
                            .t34_M = Reader.Item("M")
                            .N = Reader.Item("N")
                            ' LOAD_GROUP and BRACKET are copied without a null check like the
                            ' numeric columns, although the catalog text columns above do get one.
                            .t34_load_group = Reader.Item("LOAD_GROUP")
                            .Bracket = Reader.Item("BRACKET")
                            ' The four KG columns appear to pair with the four length columns
                            ' L_MIN, L_2, L_3 and L_MAX, so they are kept in the same order.
                            .t34_kg_min = Reader.Item("KG_MIN")
                            .t34_kg2 = Reader.Item("KG2")
                            .t34_kg3 = Reader.Item("KG3")
                            .t34_kg_max = Reader.Item("KG_MAX")
                            ' C_LMAX and A_L_MAX go to the short fields C and A; any change to
                            ' these column names must be made here.
                            .C = Reader.Item("C_LMAX")
                            .A = Reader.Item("A_L_MAX")
                        Else
                            Dim strFctnName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                            ' Here the message is fixed English text joined in code, not a
                            ' resource string. The SQL text is placed in double quotes, so leading
                            ' or trailing spaces in the command stay visible.
                            Throw New EPart3DdataDB("Function " & strFctnName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & Cmd.CommandText & """")
                        End If
                    End Using
                End Using
            End With
        End Function

        ''' <summary>
        ''' Loads the catalog row of a type 35 article into a TYPE35, using the same read,
        ''' null-handling and throw sequence as the other functions.
        ''' </summary>
        Public Function LiDB_GetType35(ByVal strArtNo As String) As TYPE35
            'Type 35: Keystone + Location plate
            With LiDB_GetType35
                Using Cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo)), Reader As DbDataReader = CreateDbDataReader(Cmd)
                    ' Only the first returned row counts, as in every function here.
                    If Reader.Read() Then
                        .TypNr = Reader.Item("TypNr")
                        If IsDBNull(Reader.Item("CAT_METRIC")) Then
                            .CAT_METRIC = ""
                        Else
                            .CAT_METRIC = Reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(Reader.Item("CAT_IMPERIAL")) Then
                            .CAT_IMPERIAL = ""
                        Else
                            .CAT_IMPERIAL = Reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(Reader.Item("IS_NUCLEAR")) Then
                            .IS_NUCLEAR = ""
                        Else
                            .IS_NUCLEAR = Reader.Item("IS_NUCLEAR")
                        End If
                        ' TYPE35 has no SG field mapped, unlike types 30, 32 and 33; the structure
                        ' is filled only with the columns listed here.
                        .l = Reader.Item("l")
                        .B = Reader.Item("B")
                        .i = Reader.Item("i")
                        .PL = Reader.Item("PL")
                        .Q = Reader.Item("Q")
                        .F = Reader.Item("F")
                        .e = Reader.Item("e")
                    Else
                        Dim strFctnName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' The resource pattern for this function is used with the same four format
                        ' arguments as the other resource-based messages.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX317, strFctnName, strArtNo, vbCrLf, Cmd.CommandText))
                    End If
                End Using
            End With
        End Function

        ''' <summary>
        ''' Loads the catalog row of a type 36 article into a TYPE36 by the same pattern, mapping
        ''' fifteen dimension columns after the three catalog text columns.
        ''' </summary>
        Public Function LiDB_GetType36(ByVal strArtNo As String) As TYPE36
            'Type 36: Connection plate, Connection plate for adjustable
            With LiDB_GetType36
                Using Cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo)), Reader As DbDataReader = CreateDbDataReader(Cmd)
                    ' When no row matches, the With block leaves the return variable unfilled and
                    ' the Throw ends the call, so no partial structure reaches the caller.
                    If Reader.Read() Then
                        .TypNr = Reader.Item("TypNr")
                        If IsDBNull(Reader.Item("CAT_METRIC")) Then
                            .CAT_METRIC = ""
                        Else
                            .CAT_METRIC = Reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(Reader.Item("CAT_IMPERIAL")) Then
                            .CAT_IMPERIAL = ""
                        Else
                            .CAT_IMPERIAL = Reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(Reader.Item("IS_NUCLEAR")) Then
                            .IS_NUCLEAR = ""
                        Else
                            .IS_NUCLEAR = Reader.Item("IS_NUCLEAR")
                        End If
                        ' DA comes first here and in TYPE37 and TYPE40, but each type reads its
                        ' own set of columns and none is shared by position.
                        .DA = Reader.Item("DA")
                        .a = Reader.Item("a")
                        .d = Reader.Item("d")
                        .D1 = Reader.Item("D1")
                        .e = Reader.Item("e")
                        .s = Reader.Item("s")
                        .B5 = Reader.Item("B5")
                        .B7 = Reader.Item("B7")
                        .H8 = Reader.Item("H8")
                        .L12 = Reader.Item("L12")
                        .g = Reader.Item("g")
                        .h = Reader.Item("h")
                        .HS = Reader.Item("HS")
                        .HR = Reader.Item("HR")
                        .b3 = Reader.Item("b3")
                    Else
                        Dim strFctnName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' CommandText is read while Cmd is still inside the Using block, so the
                        ' message shows the exact SQL that returned no row.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX318, strFctnName, strArtNo, vbCrLf, Cmd.CommandText))
                    End If
                End Using
            End With
        End Function

        ''' <summary>
        ''' Loads the catalog row of a type 37 article into a TYPE37 by the same pattern. The
        ''' dimension columns differ from TYPE36, although the descriptive comment below is the
        ''' same.
        ''' </summary>
        Public Function LiDB_GetType37(ByVal strArtNo As String) As TYPE37
            'Type 37: Connection plate, Connection plate for adjustable
            With LiDB_GetType37
                Using Cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo)), Reader As DbDataReader = CreateDbDataReader(Cmd)
                    ' Like the other functions, it reads just one row and expects strSqlSelect to
                    ' select by article number.
                    If Reader.Read() Then
                        .TypNr = Reader.Item("TypNr")
                        If IsDBNull(Reader.Item("CAT_METRIC")) Then
                            .CAT_METRIC = ""
                        Else
                            .CAT_METRIC = Reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(Reader.Item("CAT_IMPERIAL")) Then
                            .CAT_IMPERIAL = ""
                        Else
                            .CAT_IMPERIAL = Reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(Reader.Item("IS_NUCLEAR")) Then
                            .IS_NUCLEAR = ""
                        Else
                            .IS_NUCLEAR = Reader.Item("IS_NUCLEAR")
                        End If
                        ' Fourteen dimension columns follow, each copied without a null check;
                        ' mixed case such as EB, b1 and B4 is kept exactly as in the column names.
                        .DA = Reader.Item("DA")
                        .a = Reader.Item("a")
                        .c = Reader.Item("c")
                        .m = Reader.Item("m")
                        .e = Reader.Item("e")
                        .B = Reader.Item("B")
                        .EB = Reader.Item("EB")
                        .h = Reader.Item("h")
                        .k = Reader.Item("k")
                        .P = Reader.Item("P")
                        .b1 = Reader.Item("b1")
                        .v = Reader.Item("v")
                        .w = Reader.Item("w")
                        .B4 = Reader.Item("B4")
                    Else
                        Dim strFctnName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' A missing row throws EPart3DdataDB with this function's own resource
                        ' pattern rather than returning an empty TYPE37.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX319, strFctnName, strArtNo, vbCrLf, Cmd.CommandText))
                    End If
                End Using
            End With
        End Function

        ''' <summary>
        ''' Loads the catalog row of a type 39 article into a TYPE39, which holds four dimension
        ''' columns after the three catalog text columns.
        ''' </summary>
        Public Function LiDB_GetType39(ByVal strArtNo As String) As TYPE39
            'Type 39: Separator plate for clamps, cross plate, head piece, ...
            With LiDB_GetType39
                Using Cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo)), Reader As DbDataReader = CreateDbDataReader(Cmd)
                    ' A missing row throws rather than returning an empty TYPE39.
                    If Reader.Read() Then
                        .TypNr = Reader.Item("TypNr")
                        If IsDBNull(Reader.Item("CAT_METRIC")) Then
                            .CAT_METRIC = ""
                        Else
                            .CAT_METRIC = Reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(Reader.Item("CAT_IMPERIAL")) Then
                            .CAT_IMPERIAL = ""
                        Else
                            .CAT_IMPERIAL = Reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(Reader.Item("IS_NUCLEAR")) Then
                            .IS_NUCLEAR = ""
                        Else
                            .IS_NUCLEAR = Reader.Item("IS_NUCLEAR")
                        End If
                        ' Only a, B, d and m are mapped; other columns in the row, if any, are
                        ' ignored.
                        .a = Reader.Item("a")
                        .B = Reader.Item("B")
                        .d = Reader.Item("d")
                        .m = Reader.Item("m")
                    Else
                        Dim strFctnName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' The thrown message pairs the article number with the SQL text, so the
                        ' failing lookup can be rerun against the database as shown.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX320, strFctnName, strArtNo, vbCrLf, Cmd.CommandText))
                    End If
                End Using
            End With
        End Function

        ''' <summary>
        ''' Loads the catalog row of a type 40 article into a TYPE40, which holds the fewest
        ''' dimension fields in this file: B, D2 and DA.
        ''' </summary>
        Public Function LiDB_GetType40(ByVal strArtNo As String) As TYPE40
            'Type 40: Spacer bar
            With LiDB_GetType40
                Using Cmd As DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo)), Reader As DbDataReader = CreateDbDataReader(Cmd)
                    ' As elsewhere, a second matching row would be ignored without any message.
                    If Reader.Read() Then
                        .TypNr = Reader.Item("TypNr")
                        If IsDBNull(Reader.Item("CAT_METRIC")) Then
                            .CAT_METRIC = ""
                        Else
                            .CAT_METRIC = Reader.Item("CAT_METRIC")
                        End If
                        If IsDBNull(Reader.Item("CAT_IMPERIAL")) Then
                            .CAT_IMPERIAL = ""
                        Else
                            .CAT_IMPERIAL = Reader.Item("CAT_IMPERIAL")
                        End If
                        If IsDBNull(Reader.Item("IS_NUCLEAR")) Then
                            .IS_NUCLEAR = ""
                        Else
                            .IS_NUCLEAR = Reader.Item("IS_NUCLEAR")
                        End If
                        ' These three columns are copied without a null check; a NULL reaches the
                        ' field as the reader returns it.
                        .B = Reader.Item("B")
                        .D2 = Reader.Item("D2")
                        .DA = Reader.Item("DA")
                    Else
                        Dim strFctnName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
                        ' This is the last resource-based message in the file and uses the same
                        ' four format arguments as the others.
                        Throw New EPart3DdataDB(String.Format(My.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX321, strFctnName, strArtNo, vbCrLf, Cmd.CommandText))
                    End If
                End Using
            End With
        End Function

    End Class

End Module
