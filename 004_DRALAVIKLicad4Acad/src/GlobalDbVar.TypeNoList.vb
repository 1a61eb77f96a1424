' Lists type numbers, reads single parts and derives travel lengths from type numbers.
' LiDB_GetTypeNoList builds one SELECT per table name, joins them with UNION, runs the query and
' packs each row into a seven-field object array. Each row gets a travel length from GetMaxTravel,
' and the E values and L limits depend on the type family given in strLiType. The LiDB_GetType*
' overloads each read the first row returned by strSqlSelect for an article number into a
' TypeStructs structure, and throw EPart3DdataDB when no row comes back. GetMaxTravel selects the
' KH or FH travel table from the first characters of the type number.
Imports DRALAVIK.Licad4Acad.BlockNS
Imports DRALAVIK.Licad4Acad.TypeStructs

Partial Module GlobalDbVar

    Partial Public MustInherit Class CustomPart3DdataDB

        ''' <summary>
        ''' Returns an Object holding a two-dimensional array sized (6, rows - 1). Field 0 is TypNr.
        ''' Fields 1 and 2 are 0 and the max travel when HasBlockPos is set. Fields 3 and 4 hold the
        ''' E values. Fields 5 and 6 hold the L limits. Any field whose flag is off is Nothing. The
        ''' call throws EPart3DdataDB when the query yields no usable row.
        ''' </summary>
        Public Overloads Function LiDB_GetTypeNoList(strLiType As String, strTabName As String, HasBlockPos As Boolean, HasEdim As Boolean, HasLdim As Boolean, Optional Ldim As Double = -1.0) As Object

            ' Slots 0 to 5 are filled in order by the split loop below. The query loop later stops
            ' at the first slot still empty, so unused trailing slots mark the end of the table
            ' list.
            Dim strTabNames(5) As String
            ' The field index comes first and the row index last, because ReDim Preserve can only
            ' grow the last dimension.
            Dim ArrayResult(6, 0) As Object
            Dim intCounter As Integer
            Dim LeftPart As String = ""
            Dim RightPart As String = ""
            ' Keeps the default ordering only while a single table is queried. It is replaced by a
            ' positional ORDER BY further down once a UNION is built.
            Dim Reihenfolge As String = order_by_TypNr

            ' Splits only on the exact separator comma plus space. Trace for "T_A, T_B": i = 4,
            ' slot 0 gets "T_A", the rest becomes "T_B", j = 1, InStr finds nothing and the loop
            ' ends.
            Dim i As Long = InStr(1, strTabName, ", ", CompareMethod.Text)
            Dim j As Integer = 0
            Do While i > 0
                strTabNames(j) = Left(strTabName, CInt(i - 1))
                strTabName = Mid(strTabName, CInt(i + 2))
                j = j + 1
                i = InStr(1, strTabName, ", ", CompareMethod.Text)
            Loop
            ' Whatever follows the last separator goes into slot j. A name without any separator
            ' therefore lands in slot 0 alone.
            strTabNames(j) = strTabName

            ' TypNr is always the first column, which the reader stores in field 0 and the union
            ' ORDER BY 1 sorts on.
            Dim SelStr As String = "TypNr"
            If HasEdim = True Then
                ' For these two types, column X is aliased as E so the E column read further down
                ' finds it under the same name as for the other types.
                If strLiType = "TYPE25" Or strLiType = "TYPE26" Then
                    SelStr += ", X as E"

                ElseIf strLiType = "TYPE30" Or strLiType = "TYPE39" _
                 Or strLiType = "TYPE58...[12]" Or strLiType = "TYPE58...[3456]" _
                 Or strLiType = "TYPE29..2." Then
                    ' These five types carry an E range instead of a single E. The same five-name
                    ' list is repeated for the GROUP BY and for the reader, so all three lists
                    ' must stay in step.
                    SelStr += ", Emin, Emax"
                Else
                    SelStr += ", E"
                End If
            End If

            ' Falls L - Dimension vorhanden 
            If HasLdim = True Then
                ' TYPE34 selects its L limits as plain columns without aggregates. That is why the
                ' GROUP BY below is skipped for it, and why no Lmax filter is added.
                If strLiType = "TYPE34" Then
                    SelStr += ", L_MIN as L_min,  L_MAX as L_max"
                ElseIf strLiType = "TYPE79..15" Then
                    ' The lower limit is a third of the smallest Lmax. Ldim is formatted with the
                    ' invariant culture so the SQL always gets a dot as decimal separator. With
                    ' the default Ldim of -1 the filter becomes "where Lmax >= -1".
                    SelStr += ", " + SqlRound("(min(Lmax) / 3)") + " as L_min,  " + SqlRound("max(Lmax)") + " as L_max"
                    LeftPart = "where Lmax >= " & Ldim.ToString(System.Globalization.CultureInfo.InvariantCulture)
                ElseIf strLiType = "TYPE79..11" Then
                    SelStr += ", " + SqlRound("(min(Lmax) / 3)") + " as L_min,  " + SqlRound("max(Lmax)") + " as L_max"
                    LeftPart = "where Lmax >= " & Ldim.ToString(System.Globalization.CultureInfo.InvariantCulture)
                ElseIf strLiType = "TYPE79..[12]7" Then
                    SelStr += ", " + SqlRound("(min(Lmax) / 3)") + " as L_min,  " + SqlRound("max(Lmax)") + " as L_max"
                    LeftPart = "where Lmax >= " & Ldim.ToString(System.Globalization.CultureInfo.InvariantCulture)
                ElseIf strLiType = "TYPE79..19" Then
                    SelStr += ", " + SqlRound("(min(Lmax) / 3)") + " as L_min,  " + SqlRound("max(Lmax)") + " as L_max"
                    LeftPart = "where Lmax >= " & Ldim.ToString(System.Globalization.CultureInfo.InvariantCulture)
                ElseIf strLiType = "TYPE79..37" Then
                    SelStr += ", " + SqlRound(" (min(Lmax) / 3)") + " as L_min, " + SqlRound("max(Lmax)") + " as L_max"
                    LeftPart = "where Lmax >= " & Ldim.ToString(System.Globalization.CultureInfo.InvariantCulture)
                ElseIf strLiType = "TYPE79..3[49]" Then
                    ' Same third-of-maximum rule as the TYPE79 branches above, but on column L
                    ' rather than Lmax, and the filter uses L as well.
                    SelStr += ", " + SqlRound(" (min(L) / 3)") + " as L_min,  " + SqlRound("max(L)") + " as L_max"
                    LeftPart = "where L >= " & Ldim.ToString(System.Globalization.CultureInfo.InvariantCulture)
                ElseIf strLiType = "TYPE20.9.." Then
                    ' This family has its own L_min and L_max columns, so it aggregates those and
                    ' filters on L_max.
                    SelStr += ",  " + SqlRound("min(L_min)") + "as L_min,  " + SqlRound(" max(L_max)") + " as L_max"
                    LeftPart = "where L_max >= " & Ldim.ToString(System.Globalization.CultureInfo.InvariantCulture)
                ElseIf strLiType = "TYPE27.9.." Then
                    SelStr += ",  " + SqlRound("min(Lmin)") + " as L_min,  " + SqlRound("max(Lmax)") + " as L_max"
                    LeftPart = "where Lmax >= " & Ldim.ToString(System.Globalization.CultureInfo.InvariantCulture)
                ElseIf strLiType = "TYPE33" Then
                    SelStr += ",  " + SqlRound("min(Lmin)") + " as L_min, " + SqlRound(" max(Lmax)") + " as L_max"
                    LeftPart = "where Lmax >= " & Ldim.ToString(System.Globalization.CultureInfo.InvariantCulture)
                ElseIf strLiType = "TYPE65, 66 & 67" Then
                    ' The lower limit depends on the type number: prefix 65 uses min(L). Otherwise
                    ' the fourth character decides: 1 gives min(L), 2 gives min(L / 3), 0 gives a
                    ' fixed 500, and anything else gives min(L - 499). Example: for a type number
                    ' beginning "66" with fourth character "2" and L values 900 and 1200, L_min =
                    ' 300 and L_max = 1200.
                    SelStr += ", " + SqlRound("(CASE  substring(typnr from 1 for 2)
   WHEN '65' THEN min(L)
   Else
        CASE  substring(typnr from 4 for 1)
           WHEN '1' THEN
             min(L)
           WHEN '2' THEN
             min(L / 3)
           WHEN '0' THEN
             min(500)
           ELSE
             min(L - 499)
        End
End)") + " as L_min,  " + SqlRound("max(L)") + " as L_max"
                    LeftPart = "where L >= " & Ldim.ToString(System.Globalization.CultureInfo.InvariantCulture)
                Else
                    ' Any type not listed above uses the plain minimum and maximum of L, filtered
                    ' on L >= Ldim.
                    SelStr += ",  " + SqlRound("min(L)") + " as L_min,  " + SqlRound("max(L)") + " as L_max"
                    LeftPart = "where L >= " & Ldim.ToString(System.Globalization.CultureInfo.InvariantCulture)
                End If

                ' The aggregate L columns require grouping by TypNr. TYPE34 has no aggregates, so
                ' no GROUP BY is appended for it.
                If strLiType <> "TYPE34" Then
                    RightPart = "GROUP BY TypNr"
                    If HasEdim = True Then
                        ' The E columns are selected without an aggregate, so they must be in the
                        ' GROUP BY as well.
                        If strLiType = "TYPE30" Or strLiType = "TYPE39" _
                         Or strLiType = "TYPE58...[12]" Or strLiType = "TYPE58...[3456]" _
                         Or strLiType = "TYPE29..2." Then
                            RightPart += ", Emin, Emax"
                        Else
                            RightPart += ", E"
                        End If
                    End If
                End If
            End If

            ' SQL kommando
            Dim Command As String = "SELECT distinct " & SelStr
            j = 0
            Dim strSELECT As String = ""
            ' An unset String slot is Nothing, which compares equal to "" in Visual Basic, so the
            ' loop ends at the first unused slot.
            Do While strTabNames(j) <> ""
                If strSELECT = "" Then
                    ' Every branch gets the same WHERE and GROUP BY text, so each table is
                    ' filtered and grouped alike before the union.
                    strSELECT = strSELECT & Command & " from " & strTabNames(j) & " " & LeftPart & " " & RightPart
                Else
                    strSELECT = strSELECT & " union " & Command & " from " & strTabNames(j) & " " & LeftPart & " " & RightPart
                End If
                j = j + 1
            Loop

            ' j now counts the table names used. With two or more, the statement is a UNION, and
            ' ORDER BY 1 sorts the whole result by its first output column, TypNr.
            If 1 < j Then
                Reihenfolge = "order by 1"
            End If

            ' Order of SQL statement
            strSELECT = strSELECT & " " & Reihenfolge

            ' Ensures the corrupt-database message appears at most once per call, even when
            ' several keys are null.
            Dim NullValuesInKeysFound As Boolean = False

            ' Go, Dataset ausfüllen
            Using cmd As System.Data.Common.DbCommand = CreateDbCommandObject(strSELECT)
                Using dr As System.Data.Common.DbDataReader = CreateDbDataReader(cmd)
                    ' An empty result throws at once. The later throw covers the case where rows
                    ' arrived but every key was null.
                    If dr.HasRows = True Then
                        intCounter = 0
                        Do While dr.Read()
                            ' Grows the row dimension to intCounter + 1 on every read. A skipped
                            ' null-key row leaves an extra slot that the next row overwrites or
                            ' the final ReDim trims.
                            ReDim Preserve ArrayResult(6, intCounter)
                            ArrayResult(0, intCounter) = dr.Item("TypNr")

                            ' Existance of NULL values in primary keys is not allowed
                            If IsDBNull(ArrayResult(0, intCounter)) Then
                                ' Rows with a null TypNr are reported once and then skipped.
                                ' intCounter is not advanced for them, so they never appear in the
                                ' result.
                                If NullValuesInKeysFound = False Then
                                    NullValuesInKeysFound = True
                                    MsgBox("The database contains null values as keys!" & ControlChars.Lf &
                                           "The following SQL string produce this message:" & ControlChars.Lf & ControlChars.Lf & strSELECT, vbCritical, "Corrupt database file")
                                End If

                            Else

                                If HasBlockPos = True Then
                                    ' index position in arrayResult is 1 !!!"
                                    ArrayResult(1, intCounter) = 0
                                    ' Example: for "7902150", the fourth character is "2" and
                                    ' characters 5–6 are "15", so GetMaxTravel returns the KH
                                    ' value 150.
                                    ArrayResult(2, intCounter) = GetMaxTravel(CStr(dr.Item("TypNr")))
                                Else
                                    ArrayResult(1, intCounter) = Nothing
                                    ArrayResult(2, intCounter) = Nothing
                                End If

                                If HasEdim = True Then
                                    If strLiType = "TYPE30" Or strLiType = "TYPE39" _
                                      Or strLiType = "TYPE58...[12]" Or strLiType = "TYPE58...[3456]" _
                                      Or strLiType = "TYPE29..2." Then
                                        ArrayResult(3, intCounter) = dr.Item("Emin")
                                        ArrayResult(4, intCounter) = dr.Item("Emax")

                                    ElseIf strLiType = "TYPE16..15" Or strLiType = "TYPE16..25" Or Left(strLiType, 6) = "TYPE19" Then
                                        ' An E der Pos. 0 - 2 x B ausrichten 
                                        ArrayResult(3, intCounter) = dr.Item("e")
                                        ' For these families field 4 is E minus the travel, and
                                        ' for all others it is E plus the travel. Example with
                                        ' travel 150 and E = 120: here 120 - 150 = -30, in the
                                        ' other branch 270.
                                        ArrayResult(4, intCounter) = ArrayResult(3, intCounter) - ArrayResult(2, intCounter)
                                    Else
                                        ' An e der Pos. 0 - 2 x B ausrichten
                                        ArrayResult(3, intCounter) = dr.Item("e")
                                        ArrayResult(4, intCounter) = ArrayResult(3, intCounter) + ArrayResult(2, intCounter)
                                    End If

                                Else
                                    ArrayResult(3, intCounter) = Nothing
                                    ArrayResult(4, intCounter) = Nothing
                                End If

                                If HasLdim = True Then
                                    Dim strTypNr As String = CStr(ArrayResult(0, intCounter))
                                    ' Type numbers starting "67" with fourth character "1" use
                                    ' L_max for both limits. For example, L values 800 to 1000
                                    ' give 1000 and 1000 instead of 800 and 1000.
                                    If Left(strTypNr, 2) = "67" And Mid(strTypNr, 4, 1) = "1" Then
                                        ArrayResult(5, intCounter) = dr.Item("L_max")
                                    Else
                                        ArrayResult(5, intCounter) = dr.Item("L_min")
                                    End If
                                    ' Field 6 always holds the aggregated maximum, regardless of
                                    ' type.
                                    ArrayResult(6, intCounter) = dr.Item("L_max")
                                Else
                                    ArrayResult(5, intCounter) = Nothing
                                    ArrayResult(6, intCounter) = Nothing
                                End If
                                ' Advanced only for rows with a usable key, so it equals the
                                ' number of stored rows.
                                intCounter = intCounter + 1
                            End If
                        Loop

                        ' Trims the slot possibly left by a trailing null-key row. If every row
                        ' had a null key, intCounter is 0 and the call falls through to the throw.
                        If intCounter > 0 Then
                            ReDim Preserve ArrayResult(6, intCounter - 1)
                            Return ArrayResult
                        End If
                        ' The message includes only the SELECT list in Command, not the full union
                        ' statement.
                        Throw New EPart3DdataDB(String.Format(My.Resources.Resources.FunctionX0SelStrX1ReturnedNoRows, System.Reflection.MethodBase.GetCurrentMethod().Name, Command))
                    Else
                        Dim MethodName As String
                        MethodName = System.Reflection.MethodBase.GetCurrentMethod().Name
                        Throw New EPart3DdataDB(String.Format(My.Resources.Resources.FunctionX0SelStrX1ReturnedNoRows, MethodName, Command))
                    End If
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Reads only the first row returned for strArtNo; any further rows are ignored. Null
        ''' catalogue and nuclear texts become "", but the numeric fields are converted with CDbl,
        ''' which throws on a database null. A missing part raises EPart3DdataDB with the full
        ''' command text.
        ''' </summary>
        Public Overloads Function LiDB_GetType3L(strArtNo As String) As TypeStructs.TYPE3L
            Dim result As TypeStructs.TYPE3L

            Using cmd As System.Data.Common.DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dr As System.Data.Common.DbDataReader = CreateDbDataReader(cmd)
                    If dr.Read() = True Then
                        result.TypNr = CStr(dr.Item("TypNr"))
                        If IsDBNull(dr.Item("CAT_METRIC")) Then
                            result.CAT_METRIC = ""
                        Else
                            result.CAT_METRIC = CStr(dr.Item("CAT_METRIC"))
                        End If
                        If IsDBNull(dr.Item("CAT_IMPERIAL")) Then
                            result.CAT_IMPERIAL = ""
                        Else
                            result.CAT_IMPERIAL = CStr(dr.Item("CAT_IMPERIAL"))
                        End If
                        If IsDBNull(dr.Item("IS_NUCLEAR")) Then
                            result.IS_NUCLEAR = ""
                        Else
                            result.IS_NUCLEAR = CStr(dr.Item("IS_NUCLEAR"))
                        End If
                        result.DA = CDbl(dr.Item("DA"))
                        result.B1 = CDbl(dr.Item("B1"))
                        result.F = CDbl(dr.Item("F"))
                        result.N = CDbl(dr.Item("N"))
                    Else
                        Dim MethodName As String
                        MethodName = System.Reflection.MethodBase.GetCurrentMethod().Name

                        Throw New EPart3DdataDB(String.Format(My.Resources.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX38, MethodName, strArtNo,
                                                              vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using

            Return result
        End Function

        ''' <summary>
        ''' Same read pattern as LiDB_GetType3L, filling TYPE__IP with DA, b, B42 and T as numbers.
        ''' </summary>
        Public Overloads Function LiDB_GetType__IP(strArtNo As String) As TypeStructs.TYPE__IP
            Dim result As TypeStructs.TYPE__IP

            Using cmd As System.Data.Common.DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dr As System.Data.Common.DbDataReader = CreateDbDataReader(cmd)
                    If dr.Read() = True Then
                        result.TypNr = CStr(dr.Item("TypNr"))
                        If IsDBNull(dr.Item("CAT_METRIC")) Then
                            result.CAT_METRIC = ""
                        Else
                            result.CAT_METRIC = CStr(dr.Item("CAT_METRIC"))
                        End If
                        If IsDBNull(dr.Item("CAT_IMPERIAL")) Then
                            result.CAT_IMPERIAL = ""
                        Else
                            result.CAT_IMPERIAL = CStr(dr.Item("CAT_IMPERIAL"))
                        End If
                        If IsDBNull(dr.Item("IS_NUCLEAR")) Then
                            result.IS_NUCLEAR = ""
                        Else
                            result.IS_NUCLEAR = CStr(dr.Item("IS_NUCLEAR"))
                        End If
                        result.DA = CDbl(dr.Item("DA"))
                        result.b = CDbl(dr.Item("b"))
                        result.B42 = CDbl(dr.Item("B42"))
                        result.T = CDbl(dr.Item("T"))
                    Else
                        Dim MethodName As String
                        MethodName = System.Reflection.MethodBase.GetCurrentMethod().Name

                        Throw New EPart3DdataDB(String.Format(My.Resources.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX38, MethodName, strArtNo,
                                                              vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using

            Return result
        End Function

        ''' <summary>
        ''' Same read pattern as LiDB_GetType3L, but only B and T are read as numbers.
        ''' </summary>
        Public Overloads Function LiDB_GetType4200(strArtNo As String) As TypeStructs.TYPE4200
            Dim result As TypeStructs.TYPE4200

            Using cmd As System.Data.Common.DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dr As System.Data.Common.DbDataReader = CreateDbDataReader(cmd)
                    If dr.Read() = True Then
                        result.TypNr = CStr(dr.Item("TypNr"))
                        If IsDBNull(dr.Item("CAT_METRIC")) Then
                            result.CAT_METRIC = ""
                        Else
                            result.CAT_METRIC = CStr(dr.Item("CAT_METRIC"))
                        End If
                        If IsDBNull(dr.Item("CAT_IMPERIAL")) Then
                            result.CAT_IMPERIAL = ""
                        Else
                            result.CAT_IMPERIAL = CStr(dr.Item("CAT_IMPERIAL"))
                        End If
                        If IsDBNull(dr.Item("IS_NUCLEAR")) Then
                            result.IS_NUCLEAR = ""
                        Else
                            result.IS_NUCLEAR = CStr(dr.Item("IS_NUCLEAR"))
                        End If
                        result.B = CDbl(dr.Item("B"))
                        result.T = CDbl(dr.Item("T"))
                    Else
                        Dim MethodName As String
                        MethodName = System.Reflection.MethodBase.GetCurrentMethod().Name

                        Throw New EPart3DdataDB(String.Format(My.Resources.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX38, MethodName, strArtNo,
                                                              vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using

            Return result
        End Function

        ''' <summary>
        ''' Same read pattern as LiDB_GetType3L, with sixteen numeric columns. Each one must be
        ''' non-null or CDbl throws.
        ''' </summary>
        Public Overloads Function LiDB_GetType11(strArtNo As String) As TypeStructs.TYPE11
            Dim result As TypeStructs.TYPE11

            Using cmd As System.Data.Common.DbCommand = CreateDbCommandObject(strSqlSelect(strArtNo))
                Using dr As System.Data.Common.DbDataReader = CreateDbDataReader(cmd)
                    If dr.Read() = True Then
                        result.TypNr = CStr(dr.Item("TypNr"))
                        If IsDBNull(dr.Item("CAT_METRIC")) Then
                            result.CAT_METRIC = ""
                        Else
                            result.CAT_METRIC = CStr(dr.Item("CAT_METRIC"))
                        End If
                        If IsDBNull(dr.Item("CAT_IMPERIAL")) Then
                            result.CAT_IMPERIAL = ""
                        Else
                            result.CAT_IMPERIAL = CStr(dr.Item("CAT_IMPERIAL"))
                        End If
                        If IsDBNull(dr.Item("IS_NUCLEAR")) Then
                            result.IS_NUCLEAR = ""
                        Else
                            result.IS_NUCLEAR = CStr(dr.Item("IS_NUCLEAR"))
                        End If
                        result.a = CDbl(dr.Item("a"))
                        result.l = CDbl(dr.Item("l"))
                        result.DL = CDbl(dr.Item("DL"))
                        result.DL1 = CDbl(dr.Item("DL1"))
                        result.c = CDbl(dr.Item("c"))
                        result.x = CDbl(dr.Item("x"))
                        result.h = CDbl(dr.Item("h"))
                        result.P = CDbl(dr.Item("P"))
                        result.O = CDbl(dr.Item("O"))
                        result.F = CDbl(dr.Item("F"))
                        result.t1 = CDbl(dr.Item("t1"))
                        result.e = CDbl(dr.Item("e"))
                        result.d = CDbl(dr.Item("d"))
                        result.g = CDbl(dr.Item("g"))
                        result.m = CDbl(dr.Item("m"))
                        result.z = CDbl(dr.Item("z"))
                    Else
                        Dim MethodName As String
                        MethodName = System.Reflection.MethodBase.GetCurrentMethod().Name

                        Throw New EPart3DdataDB(String.Format(My.Resources.Resources.FunctionX0PartX1NotFoundInDataTableX2SQLX38, MethodName, strArtNo,
                                                              vbCrLf, cmd.CommandText))
                    End If
                End Using
            End Using

            Return result
        End Function

        ' Get the travel position
        Public Function GetMaxTravel(TypNr As String) As Double

            Dim Length As Double
            ' The fourth character selects the step in the KH or FH table.
            Dim TravelRange As String = Mid(TypNr, 4, 1)

            If Left(TypNr, 1) = "1" Or Left(TypNr, 2) = "79" And
               (Mid(TypNr, 5, 2) = "15" Or Mid(TypNr, 5, 2) = "25" Or
                Mid(TypNr, 5, 2) = "55" Or Mid(TypNr, 5, 2) = "75" Or
                Mid(TypNr, 5, 2) = "17" Or Mid(TypNr, 5, 2) = "27" Or
                Mid(TypNr, 5, 2) = "57" Or Mid(TypNr, 5, 2) = "67") Then
                ' The KH table is tested first. A "79" number whose characters 5–6 appear in
                ' neither list falls through to 0.
                Length = GetMaxTravelKH(TravelRange)
            ElseIf Left(TypNr, 1) = "2" Or Left(TypNr, 2) = "79" And
               (Mid(TypNr, 5, 2) = "11" Or Mid(TypNr, 5, 2) = "21" Or
                Mid(TypNr, 5, 2) = "51" Or Mid(TypNr, 5, 2) = "61" Or
                Mid(TypNr, 5, 2) = "19" Or Mid(TypNr, 5, 2) = "29" Or
                Mid(TypNr, 5, 2) = "59" Or Mid(TypNr, 5, 2) = "69" Or
                Mid(TypNr, 5, 2) = "26" Or Mid(TypNr, 5, 2) = "76") Then
                Length = GetMaxTravelFH(TravelRange)
            Else
                ' Type numbers with any other leading characters have no travel, which makes the
                ' E-plus-travel field in LiDB_GetTypeNoList equal to E.
                Length = 0
            End If

            Return Length

        End Function

        ' Get the travel position KH
        Public Function GetMaxTravelKH(TravelRange As String) As Double

            Dim Length As Double

            If TravelRange = "1" Then
                Length = 75
            ElseIf TravelRange = "2" Then
                Length = 150
            ElseIf TravelRange = "3" Then
                Length = 300
            ElseIf TravelRange = "4" Then
                Length = 450
            ElseIf TravelRange = "5" Then
                Length = 600
            ElseIf TravelRange = "6" Then
                Length = 750
            ElseIf TravelRange = "7" Then
                Length = 900
            Else
                Length = 0
            End If

            Return Length

        End Function

        ' Get the travel position FH
        Public Function GetMaxTravelFH(TravelRange As String) As Double

            Dim Length As Double

            If TravelRange = "1" Then
                Length = 50
            ElseIf TravelRange = "2" Then
                Length = 100
            ElseIf TravelRange = "3" Then
                Length = 200
            ElseIf TravelRange = "4" Then
                Length = 300
            ElseIf TravelRange = "5" Then
                Length = 400
            Else
                Length = 0
            End If

            Return Length

        End Function

    End Class

End Module
