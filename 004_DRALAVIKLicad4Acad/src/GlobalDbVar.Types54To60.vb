Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Data.Common
Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports LicadV102AcadR21.AcadConnect.Globals

Partial Module GlobalDbVar

    ''' <summary>
    ''' Untereinander alle Parts ohne Geometrie und mit Geometrie,
    ''' Namen und Syntax in geichen Reihenfolge wie in der Access-DB
    ''' <para>
    ''' Global auf Datenbankebene tätig werdende Functions für ADO-Data und Access
    ''' </para>
    ''' </summary>
    Partial Public MustInherit Class CustomPart3DdataDB

#Region "Parts ungleich 40 und 71-75 **********************************************************"
        ' die Parts 40 und 71-75 werden aufgrund vieler unterschiedlicher Normen individuell, also
        ' ohne SQLStatements, geschrieben

        ''' <summary>
        ''' Geometry of HTC Component part according to DIN 4809/4810 Type 54.19.M
        ''' </summary>
        ''' <param name="strArtNo">the article number in ACCESS field 'ArtNr'</param>
        ''' <remarks>
        ''' Function return TYPE54_19 RecordSet:
        ''' <para>
        ''' .TypNr            INTEGER (empty or 0 = DIN 4809, > 0 = DIN 4810)
        ''' .CAT_METRIC       STRING
        ''' .CAT_IMPERIAL     STRING
        ''' .IS_NUCLEAR       STRING
        ''' .l                SINGLE
        ''' .s                SINGLE
        ''' .Rmin             SINGLE
        ''' .Rmax             SINGLE
        ''' </para>
        ''' </remarks>
        Public Function LiDB_GetType54_19(ByVal strArtNo As String) As TypeStructs.TYPE54_19
            ' The record is returned only after every field has been read from one row. If any
            ' conversion fails, the exception leaves before the Return, so no partly filled record
            ' reaches the caller from this path.
            Dim tmpTYPE54_19 As TypeStructs.TYPE54_19
            ' ADO
            Using ADOCommand As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                ' The reader is nested inside the command's Using, so it is closed before the
                ' command is disposed.
                Using ADORecordset As DbDataReader = Me.CreateDbDataReader(ADOCommand)
                    ' Only the first returned row is used. If several rows carry the same article
                    ' number, the rest are ignored, and with no order by, the database decides
                    ' which one comes first.
                    If ADORecordset.Read Then
                        ' read the values from database commit them to structure
                        With tmpTYPE54_19
                            ' TypNr and the dimension columns below have no IsDBNull check, unlike
                            ' the three catalogue text columns. A null in any of them makes CStr
                            ' or CDbl raise an InvalidCastException instead of the not-found
                            ' EPart3DdataDB. An incomplete row therefore shows up as a different
                            ' error than a missing row.
                            .TypNr = CStr(ADORecordset.Item("TypNr"))                                                  ' Type 54/55...
                            ' A null catalogue entry becomes "" so callers can test for empty text
                            ' without handling DBNull. The same rule holds for CAT_IMPERIAL and
                            ' IS_NUCLEAR in every function of this region.
                            If IsDBNull(ADORecordset.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""                                                                ' no Data for this criteria in DB
                            Else
                                .CAT_METRIC = CStr(ADORecordset.Item("CAT_METRIC"))
                            End If
                            If IsDBNull(ADORecordset.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""                                                              ' no Data for this criteria in DB
                            Else
                                .CAT_IMPERIAL = CStr(ADORecordset.Item("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(ADORecordset.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""                                                              ' no Data for this criteria in DB
                            Else
                                .IS_NUCLEAR = CStr(ADORecordset.Item("IS_NUCLEAR"))
                            End If
                            ' Columns are fetched by name. Each one must be in the select list
                            ' built by strSqlSelect, or Item raises an exception instead of
                            ' returning a value.
                            .s = CDbl(ADORecordset.Item("s"))                                                          ' wall thickness
                            .l = CDbl(ADORecordset.Item("l"))                                                          ' total length of joint dependend from dimension c
                            .Rmin = CDbl(ADORecordset.Item("Rmin"))                                                    ' radius of the mitre bend
                            .Rmax = CDbl(ADORecordset.Item("Rmax"))                                                    ' radius of the mitre bend
                        End With
                        Return tmpTYPE54_19

                    Else
                        LiDB_GetType54_19 = Nothing                               '"data set is missing in the Access Database Table
                        Dim tmpProcedureName As String = System.Reflection.MethodBase.GetCurrentMethod().Name ' Function or procedure name
                        ' Missing data is always reported by this exception, never by an empty
                        ' record. The throw leaves both Using blocks, so reader and command are
                        ' disposed before the caller catches it. The message carries the method
                        ' name, article number and full SQL text, so the failing query can be
                        ' rerun as it stands.
                        Throw New GlobalDbVar.EPart3DdataDB("Function " & tmpProcedureName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & ADOCommand.CommandText & """")
                    End If
                End Using
            End Using
            ' kann hier nicht mehr erreicht werden
        End Function

        ''' <summary>
        ''' Geometry of HTC Component part according to DIN 4809/4810 Type 54.29.M
        ''' </summary>
        ''' <param name="strArtNo">the article number in ACCESS field 'ArtNr'</param>
        ''' <remarks>
        ''' Function return TYPE54_29 RecordSet:
        ''' <para>
        ''' .TypNr          INTEGER (empty or 0 = DIN 4809, > 0 = DIN 4810)
        ''' .CAT_METRIC     STRING
        ''' .CAT_IMPERIAL   STRING
        ''' .IS_NUCLEAR     STRING
        ''' .l              SINGLE
        ''' .Sx             SINGLE
        ''' .Rmin           SINGLE
        ''' .Rmax           SINGLE
        ''' </para>
        ''' </remarks>
        Public Function LiDB_GetType54_29(ByVal strArtNo As String) As TypeStructs.TYPE54_29
            ' Same read pattern as LiDB_GetType54_19: one row per article number, null text
            ' becomes "", and a missing row raises EPart3DdataDB. A change to null handling or
            ' error text has to be repeated in each function of this region.
            Dim tmpTYPE54_29 As TypeStructs.TYPE54_29
            ' ADO
            Using ADOCommand As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                Using ADORecordset As DbDataReader = Me.CreateDbDataReader(ADOCommand)
                    ' Only the first matching row is read. Further rows for the same article
                    ' number are not checked.
                    If ADORecordset.Read Then
                        ' read the values from database commit them to structure
                        With tmpTYPE54_29
                            .TypNr = CStr(ADORecordset.Item("TypNr"))                                                  ' Type 54/55...
                            If IsDBNull(ADORecordset.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""                                                                ' no Data for this criteria in DB
                            Else
                                .CAT_METRIC = CStr(ADORecordset.Item("CAT_METRIC"))
                            End If
                            If IsDBNull(ADORecordset.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""                                                              ' no Data for this criteria in DB
                            Else
                                .CAT_IMPERIAL = CStr(ADORecordset.Item("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(ADORecordset.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""                                                              ' no Data for this criteria in DB
                            Else
                                .IS_NUCLEAR = CStr(ADORecordset.Item("IS_NUCLEAR"))
                            End If
                            ' The database column "s" is stored in the field Sx here, while the
                            ' other types keep the name s. A rename on either side must keep this
                            ' pairing, or the lookup by name fails.
                            .Sx = CDbl(ADORecordset.Item("s"))                                                          ' wall thickness
                            .l = CDbl(ADORecordset.Item("l"))                                                          ' total length of joint dependend from dimension c
                            .Rmin = CDbl(ADORecordset.Item("Rmin"))                                                    ' radius of the mitre bend
                            .Rmax = CDbl(ADORecordset.Item("Rmax"))                                                    ' radius of the mitre bend
                        End With
                        Return tmpTYPE54_29

                    Else
                        LiDB_GetType54_29 = Nothing                               '"data set is missing in the Access Database Table
                        Dim tmpProcedureName As String = System.Reflection.MethodBase.GetCurrentMethod().Name ' Function or procedure name
                        ' Raised from inside both Using blocks, so the reader and command are
                        ' released before the caller sees the error. The SQL text in the message
                        ' is the exact statement that returned no row.
                        Throw New GlobalDbVar.EPart3DdataDB("Function " & tmpProcedureName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & ADOCommand.CommandText & """")
                    End If
                End Using
            End Using
            ' kann hier nicht mehr erreicht werden
        End Function


        ''' <summary>
        ''' Geometry of HTC Component part according to DIN 4809/4810 Type 54.39.M
        ''' </summary>
        ''' <param name="strArtNo">the article number in ACCESS field 'ArtNr'</param>
        ''' <remarks>
        ''' Function return TYPE54_39 RecordSet:
        ''' <para>
        ''' .TypNr        INTEGER (empty or 0 = DIN 4809, > 0 = DIN 4810)
        ''' .CAT_METRIC   STRING
        ''' .CAT_IMPERIAL STRING
        ''' .IS_NUCLEAR   STRING
        ''' .l            SINGLE
        ''' .s            SINGLE
        ''' </para>
        ''' </remarks>
        Public Function LiDB_GetType54_39(ByVal strArtNo As String) As TypeStructs.TYPE54_39
            ' As in the other 54 types, the record is only returned after all six fields are read.
            ' This type has no Rmin or Rmax.
            Dim tmpTYPE54_39 As TypeStructs.TYPE54_39
            ' ADO
            Using ADOCommand As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                Using ADORecordset As DbDataReader = Me.CreateDbDataReader(ADOCommand)
                    If ADORecordset.Read Then
                        ' read the values from database commit them to structure
                        With tmpTYPE54_39
                            .TypNr = CStr(ADORecordset.Item("TypNr"))                                                  ' Type 54/55...
                            If IsDBNull(ADORecordset.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""                                                                ' no Data for this criteria in DB
                            Else
                                .CAT_METRIC = CStr(ADORecordset.Item("CAT_METRIC"))
                            End If
                            If IsDBNull(ADORecordset.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""                                                              ' no Data for this criteria in DB
                            Else
                                .CAT_IMPERIAL = CStr(ADORecordset.Item("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(ADORecordset.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""                                                              ' no Data for this criteria in DB
                            Else
                                .IS_NUCLEAR = CStr(ADORecordset.Item("IS_NUCLEAR"))
                            End If
                            ' s and l have no null check here either. A null makes CDbl fail with
                            ' an InvalidCastException rather than the not-found error.
                            .s = CDbl(ADORecordset.Item("s"))                                                          ' wall thickness
                            .l = CDbl(ADORecordset.Item("l"))                                                          ' total length of joint dependend from dimension c
                        End With
                        Return tmpTYPE54_39

                    Else
                        LiDB_GetType54_39 = Nothing                               '"data set is missing in the Access Database Table
                        Dim tmpProcedureName As String = System.Reflection.MethodBase.GetCurrentMethod().Name ' Function or procedure name
                        Throw New GlobalDbVar.EPart3DdataDB("Function " & tmpProcedureName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & ADOCommand.CommandText & """")
                    End If
                End Using
            End Using
            ' kann hier nicht mehr erreicht werden
        End Function


        ''' <summary>
        ''' Geometry of HTC Component part according to DIN 4809/4810 Type 55.16.M
        ''' </summary>
        ''' <param name="strArtNo">the article number in ACCESS field 'ArtNr'</param>
        ''' <remarks>
        ''' Function return TYPE55 RecordSet:
        ''' <para>
        ''' .TypNr        INTEGER (empty or 0 = DIN 4809, > 0 = DIN 4810)
        ''' .CAT_METRIC   STRING
        ''' .CAT_IMPERIAL STRING
        ''' .IS_NUCLEAR   STRING
        ''' </para>
        ''' </remarks>
        Public Function LiDB_GetType55(ByVal strArtNo As String) As TypeStructs.TYPE55
            ' This type carries only TypNr and the three catalogue text fields. A row is still
            ' required, and a missing one raises EPart3DdataDB like the others.
            Dim tmpTYPE55 As TypeStructs.TYPE55
            ' ADO
            Using ADOCommand As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                Using ADORecordset As DbDataReader = Me.CreateDbDataReader(ADOCommand)
                    If ADORecordset.Read Then
                        ' read the values from database commit them to structure
                        With tmpTYPE55
                            .TypNr = CStr(ADORecordset.Item("TypNr"))                                                  ' Type 54/55...
                            If IsDBNull(ADORecordset.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""                                                                ' no Data for this criteria in DB
                            Else
                                .CAT_METRIC = CStr(ADORecordset.Item("CAT_METRIC"))
                            End If
                            If IsDBNull(ADORecordset.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""                                                              ' no Data for this criteria in DB
                            Else
                                .CAT_IMPERIAL = CStr(ADORecordset.Item("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(ADORecordset.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""                                                              ' no Data for this criteria in DB
                            Else
                                .IS_NUCLEAR = CStr(ADORecordset.Item("IS_NUCLEAR"))
                            End If
                        End With
                        Return tmpTYPE55

                    Else
                        LiDB_GetType55 = Nothing                               '"data set is missing in the Access Database Table
                        Dim tmpProcedureName As String = System.Reflection.MethodBase.GetCurrentMethod().Name ' Function or procedure name
                        Throw New GlobalDbVar.EPart3DdataDB("Function " & tmpProcedureName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & ADOCommand.CommandText & """")
                    End If
                End Using
            End Using
            ' kann hier nicht mehr erreicht werden
        End Function


        ''' <summary>
        ''' Geometry of special pipe elbow according to DIN 4809/4810 Type 56.M
        ''' </summary>
        ''' <param name="strArtNo">the article number in ACCESS field 'ArtNr'</param>
        ''' <remarks>
        ''' Function return TYPE56 RecordSet:
        ''' <para>
        ''' .TypNr        INTEGER (empty or 0 = DIN 4809, > 0 = DIN 4810)
        ''' .CAT_METRIC   STRING
        ''' .CAT_IMPERIAL STRING
        ''' .IS_NUCLEAR   STRING
        ''' .d            Single        
        ''' .c            SINGLE
        ''' .B            SINGLE
        ''' .s            SINGLE
        ''' </para>
        ''' </remarks>
        Public Function LiDB_GetType56(ByVal strArtNo As String) As TypeStructs.TYPE56
            ' Same read pattern as the other types. Four dimension columns follow the catalogue
            ' text fields.
            Dim tmpTYPE56 As TypeStructs.TYPE56
            ' ADO
            Using ADOCommand As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                Using ADORecordset As DbDataReader = Me.CreateDbDataReader(ADOCommand)
                    If ADORecordset.Read Then
                        ' read the values from database commit them to structure
                        With tmpTYPE56
                            .TypNr = CStr(ADORecordset.Item("TypNr"))                                                  ' Type 54/55...
                            If IsDBNull(ADORecordset.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""                                                                ' no Data for this criteria in DB
                            Else
                                .CAT_METRIC = CStr(ADORecordset.Item("CAT_METRIC"))
                            End If
                            If IsDBNull(ADORecordset.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""                                                              ' no Data for this criteria in DB
                            Else
                                .CAT_IMPERIAL = CStr(ADORecordset.Item("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(ADORecordset.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""                                                              ' no Data for this criteria in DB
                            Else
                                .IS_NUCLEAR = CStr(ADORecordset.Item("IS_NUCLEAR"))
                            End If
                            ' d, c, B and s have no IsDBNull check. A null dimension raises an
                            ' InvalidCastException instead of the not-found error.
                            .d = CDbl(ADORecordset.Item("d"))
                            .c = CDbl(ADORecordset.Item("c"))
                            .B = CDbl(ADORecordset.Item("B"))
                            .s = CDbl(ADORecordset.Item("s"))
                        End With
                        Return tmpTYPE56

                    Else
                        LiDB_GetType56 = Nothing                               '"data set is missing in the Access Database Table
                        Dim tmpProcedureName As String = System.Reflection.MethodBase.GetCurrentMethod().Name ' Function or procedure name
                        Throw New GlobalDbVar.EPart3DdataDB("Function " & tmpProcedureName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & ADOCommand.CommandText & """")
                    End If
                End Using
            End Using
            ' kann hier nicht mehr erreicht werden
        End Function

        ''' <summary>
        ''' Geometry of special pipe elbow according to DIN 4809/4810 Type 56.91.M
        ''' </summary>
        ''' <param name="strArtNo">the article number in ACCESS field 'ArtNr'</param>
        ''' <remarks>
        ''' Function return TYPE56_91 RecordSet:
        ''' <para>
        ''' .TypNr        INTEGER (empty or 0 = DIN 4809, > 0 = DIN 4810)
        ''' .CAT_METRIC   STRING
        ''' .CAT_IMPERIAL STRING
        ''' .IS_NUCLEAR   STRING
        ''' </para>
        ''' </remarks>
        Public Function LiDB_GetType56_91(ByVal strArtNo As String) As TypeStructs.TYPE56_91
            ' Like TYPE55, this record holds only TypNr and catalogue text. Its lookup still fails
            ' with EPart3DdataDB when no row matches.
            Dim tmpTYPE56_91 As TypeStructs.TYPE56_91
            ' ADO
            Using ADOCommand As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                Using ADORecordset As DbDataReader = Me.CreateDbDataReader(ADOCommand)
                    If ADORecordset.Read Then
                        ' read the values from database commit them to structure
                        With tmpTYPE56_91
                            .TypNr = CStr(ADORecordset.Item("TypNr"))                                                  ' Type 54/55...
                            If IsDBNull(ADORecordset.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""                                                                ' no Data for this criteria in DB
                            Else
                                .CAT_METRIC = CStr(ADORecordset.Item("CAT_METRIC"))
                            End If
                            If IsDBNull(ADORecordset.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""                                                              ' no Data for this criteria in DB
                            Else
                                .CAT_IMPERIAL = CStr(ADORecordset.Item("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(ADORecordset.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""                                                              ' no Data for this criteria in DB
                            Else
                                .IS_NUCLEAR = CStr(ADORecordset.Item("IS_NUCLEAR"))
                            End If
                        End With
                        Return tmpTYPE56_91

                    Else
                        LiDB_GetType56_91 = Nothing                               '"data set is missing in the Access Database Table
                        Dim tmpProcedureName As String = System.Reflection.MethodBase.GetCurrentMethod().Name ' Function or procedure name
                        Throw New GlobalDbVar.EPart3DdataDB("Function " & tmpProcedureName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & ADOCommand.CommandText & """")
                    End If
                End Using
            End Using
            ' kann hier nicht mehr erreicht werden
        End Function

        ''' <summary>
        ''' Geometry of threaded end oblique tee according to DIN 4809/4810 Type 57.11.M
        ''' </summary>
        ''' <param name="strArtNo">  the article number in ACCESS field 'ArtNr'
        ''' </param>
        ''' <param name="currentOD">a double value of OD</param>
        ''' <remarks>
        ''' Function return TYPE57_11 RecordSet:
        ''' <para>
        ''' .TypNr        INTEGER (empty or 0 = DIN 4809, > 0 = DIN 4810)
        ''' .CAT_METRIC   STRING
        ''' .CAT_IMPERIAL STRING
        ''' .IS_NUCLEAR   STRING
        ''' .OD           DOUBLE
        ''' .e            DOUBLE
        ''' .B            DOUBLE
        ''' .t            DOUBLE
        ''' .a            DOUBLE
        ''' </para>
        ''' </remarks>
        Public Function LiDB_GetType57_11(ByVal strArtNo As String,
        ByVal currentOD As Double) As TypeStructs.TYPE57_11
            Dim tmpTYPE57_11 As TypeStructs.TYPE57_11
            ' Picks the smallest catalogue OD at or above currentOD. The filter keeps rows with OD
            ' >= currentOD, "order by OD" sorts them ascending, and only the first row is read.
            ' With rows for 48.3, 60.3 and 76.1, a currentOD of 60.3 returns the 60.3 row and 61
            ' returns the 76.1 row. Anything above 76.1 returns no row and ends in the not-found
            ' error. The appended text starts with " and", so strSqlSelect must return a statement
            ' that already ends in a where condition.
            Dim sqlString As String = Me.strSqlSelect(strArtNo) & " and OD >= " & Replace(currentOD, ",", ".") & " order by OD"
            ' ADO
            Using ADOCommand As DbCommand = Me.CreateDbCommandObject(sqlString),
                ADORecordset As DbDataReader = Me.CreateDbDataReader(ADOCommand)
                ' Both resources sit in one Using and are disposed in reverse order, the reader
                ' first, then the command, as with the nested form used elsewhere. Only the first
                ' row, the smallest qualifying OD, is read.
                If ADORecordset.Read Then
                    With tmpTYPE57_11                                   ' part 57.11.M
                        .TypNr = CStr(ADORecordset.Item("TypNr"))                                                  ' Type 54/55...
                        If IsDBNull(ADORecordset.Item("CAT_METRIC")) Then
                            .CAT_METRIC = ""                                                                ' no Data for this criteria in DB
                        Else
                            .CAT_METRIC = CStr(ADORecordset.Item("CAT_METRIC"))
                        End If
                        If IsDBNull(ADORecordset.Item("CAT_IMPERIAL")) Then
                            .CAT_IMPERIAL = ""                                                              ' no Data for this criteria in DB
                        Else
                            .CAT_IMPERIAL = CStr(ADORecordset.Item("CAT_IMPERIAL"))
                        End If
                        If IsDBNull(ADORecordset.Item("IS_NUCLEAR")) Then
                            .IS_NUCLEAR = ""                                                              ' no Data for this criteria in DB
                        Else
                            .IS_NUCLEAR = CStr(ADORecordset.Item("IS_NUCLEAR"))
                        End If
                        ' The OD matched in the catalogue, which may be larger than the currentOD
                        ' passed in. A caller that needs the real size of the part must read it
                        ' from here, not from its own input.
                        .OD = CDbl(ADORecordset.Item("OD"))
                        .e = CDbl(ADORecordset.Item("e"))
                        .B = CDbl(ADORecordset.Item("B"))
                        .t = CDbl(ADORecordset.Item("t"))
                        .a = CDbl(ADORecordset.Item("a"))
                    End With
                    Return tmpTYPE57_11

                Else
                    LiDB_GetType57_11 = Nothing                               '"data set is missing in the Access Database Table
                    Dim tmpProcedureName As String = System.Reflection.MethodBase.GetCurrentMethod().Name ' Function or procedure name
                    ' No row means either the article number is unknown or every OD stored for it
                    ' is smaller than currentOD. The SQL text in the message shows which currentOD
                    ' was used.
                    Throw New GlobalDbVar.EPart3DdataDB("Function " & tmpProcedureName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & ADOCommand.CommandText & """")
                End If
            End Using
            ' kann hier nicht mehr erreicht werden
        End Function

        ''' <summary>
        ''' Geometry of socket-welded end oblique tee according to DIN 4809/4810 Type 57.12.M
        ''' </summary>
        ''' <param name="strArtNo"> the article number in ACCESS field 'ArtNr'</param>
        ''' <param name="currentOD">a double value of OD</param>
        ''' <remarks>
        ''' Function return TYPE57_12 RecordSet:
        ''' <para>
        ''' .TypNr        INTEGER (empty or 0 = DIN 4809, > 0 = DIN 4810)
        ''' .CAT_METRIC   STRING
        ''' .CAT_IMPERIAL STRING
        ''' .IS_NUCLEAR   STRING
        ''' .OD           DOUBLE
        ''' .e            DOUBLE
        ''' .B            DOUBLE
        ''' .t            DOUBLE
        ''' .a            DOUBLE
        ''' </para>
        ''' </remarks>
        Public Function LiDB_GetType57_12(ByVal strArtNo As String,
        ByVal currentOD As Double) As TypeStructs.TYPE57_12
            Dim tmpTYPE57_12 As TypeStructs.TYPE57_12
            ' Same selection as in LiDB_GetType57_11: the first row of the ascending OD list at or
            ' above currentOD, so the nearest larger or equal size is used. A currentOD beyond the
            ' largest OD for this article number gives no row and raises EPart3DdataDB. Keep both
            ' functions in step if the filter or the sort changes.
            Dim sqlString As String = Me.strSqlSelect(strArtNo) & " and OD >= " & Replace(currentOD, ",", ".") & " order by OD"
            ' ADO
            Using ADOCommand As DbCommand = Me.CreateDbCommandObject(sqlString),
                ADORecordset As DbDataReader = Me.CreateDbDataReader(ADOCommand)
                ' The first row is the smallest OD at or above currentOD, because the query sorts
                ' ascending.
                If ADORecordset.Read Then
                    With tmpTYPE57_12                  ' part 57.12.M
                        .TypNr = CStr(ADORecordset.Item("TypNr"))                                                  ' Type 54/55...
                        If IsDBNull(ADORecordset.Item("CAT_METRIC")) Then
                            .CAT_METRIC = ""                                                                ' no Data for this criteria in DB
                        Else
                            .CAT_METRIC = CStr(ADORecordset.Item("CAT_METRIC"))
                        End If
                        If IsDBNull(ADORecordset.Item("CAT_IMPERIAL")) Then
                            .CAT_IMPERIAL = ""                                                              ' no Data for this criteria in DB
                        Else
                            .CAT_IMPERIAL = CStr(ADORecordset.Item("CAT_IMPERIAL"))
                        End If
                        If IsDBNull(ADORecordset.Item("IS_NUCLEAR")) Then
                            .IS_NUCLEAR = ""                                                              ' no Data for this criteria in DB
                        Else
                            .IS_NUCLEAR = CStr(ADORecordset.Item("IS_NUCLEAR"))
                        End If
                        ' As in 57.11, this OD is the catalogue size actually matched, which can
                        ' be greater than currentOD.
                        .OD = CDbl(ADORecordset.Item("OD"))
                        .e = CDbl(ADORecordset.Item("e"))
                        .B = CDbl(ADORecordset.Item("B"))
                        .t = CDbl(ADORecordset.Item("t"))
                        .a = CDbl(ADORecordset.Item("a"))

                    End With
                    Return tmpTYPE57_12

                Else
                    LiDB_GetType57_12 = Nothing                               '"data set is missing in the Access Database Table
                    Dim tmpProcedureName As String = System.Reflection.MethodBase.GetCurrentMethod().Name ' Function or procedure name
                    ' Raised when the article number is unknown or currentOD exceeds every stored
                    ' OD for it.
                    Throw New GlobalDbVar.EPart3DdataDB("Function " & tmpProcedureName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & ADOCommand.CommandText & """")
                End If
            End Using
            ' kann hier nicht mehr erreicht werden
        End Function

        ''' <summary>
        ''' Geometry of nipolet dimensions according to DIN 4809/4810 Type 58.12.M
        ''' </summary>
        ''' <param name="strArtNo">the article number in ACCESS field 'ArtNr'</param>
        ''' <remarks>
        ''' Function return TYPE58_12 RecordSet:
        ''' <para>
        ''' .TypNr        INTEGER (empty or 0 = DIN 4809, > 0 = DIN 4810)
        ''' .CAT_METRIC   STRING
        ''' .CAT_IMPERIAL STRING
        ''' .IS_NUCLEAR   STRING
        ''' .Emin         DOUBLE
        ''' .Emax         DOUBLE
        ''' .Dxs          DOUBLE
        ''' .a            SINGLE
        ''' .t            DOUBLE
        ''' </para>
        ''' </remarks>
        Public Function LiDB_GetType58_12(ByVal strArtNo As String) As TypeStructs.TYPE58_12
            ' Reads the same columns as LiDB_GetType58_3456. Keep the two functions in step if a
            ' column is added or renamed.
            Dim tmpTYPE58_12 As TypeStructs.TYPE58_12
            ' ADO
            Using ADOCommand As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                Using ADORecordset As DbDataReader = Me.CreateDbDataReader(ADOCommand)
                    If ADORecordset.Read Then
                        ' read the values from database commit them to structure
                        With tmpTYPE58_12
                            .TypNr = CStr(ADORecordset.Item("TypNr"))                                                  ' Type 54/55...
                            If IsDBNull(ADORecordset.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""                                                                ' no Data for this criteria in DB
                            Else
                                .CAT_METRIC = CStr(ADORecordset.Item("CAT_METRIC"))
                            End If
                            If IsDBNull(ADORecordset.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""                                                              ' no Data for this criteria in DB
                            Else
                                .CAT_IMPERIAL = CStr(ADORecordset.Item("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(ADORecordset.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""                                                              ' no Data for this criteria in DB
                            Else
                                .IS_NUCLEAR = CStr(ADORecordset.Item("IS_NUCLEAR"))
                            End If
                            ' Emin, Emax, Dxs, a and t have no null check. A null in any of them
                            ' raises an InvalidCastException instead of the not-found error.
                            .Emin = CDbl(ADORecordset.Item("Emin"))
                            .Emax = CDbl(ADORecordset.Item("Emax"))
                            .Dxs = CDbl(ADORecordset.Item("Dxs"))
                            .a = CDbl(ADORecordset.Item("a"))
                            .t = CDbl(ADORecordset.Item("t"))

                        End With
                        Return tmpTYPE58_12

                    Else
                        LiDB_GetType58_12 = Nothing                               '"data set is missing in the Access Database Table
                        Dim tmpProcedureName As String = System.Reflection.MethodBase.GetCurrentMethod().Name ' Function or procedure name
                        Throw New GlobalDbVar.EPart3DdataDB("Function " & tmpProcedureName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & ADOCommand.CommandText & """")
                    End If
                End Using
            End Using
            ' kann hier nicht mehr erreicht werden
        End Function

        ''' <summary>
        ''' Geometry of flare-welded inserted tees according to DIN 4809/4810 Type 58.3456.M
        ''' </summary>
        ''' <param name="strArtNo">the article number in ACCESS field 'ArtNr'</param>
        ''' <remarks>
        ''' Function return TYPE58_3456 RecordSet:
        ''' <para>
        ''' .TypNr        INTEGER (empty or 0 = DIN 4809, > 0 = DIN 4810)
        ''' .CAT_METRIC   STRING
        ''' .CAT_IMPERIAL STRING
        ''' .IS_NUCLEAR   STRING
        ''' .Emin         DOUBLE
        ''' .Emax         DOUBLE
        ''' .Dxs          DOUBLE
        ''' .a            SINGLE
        ''' .t            DOUBLE
        ''' </para>
        ''' </remarks>
        Public Function LiDB_GetType58_3456(ByVal strArtNo As String) As TypeStructs.TYPE58_3456
            ' Same columns and read order as LiDB_GetType58_12. Only the returned record type
            ' differs.
            Dim tmpTYPE58_3456 As TypeStructs.TYPE58_3456
            ' ADO
            Using ADOCommand As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                Using ADORecordset As DbDataReader = Me.CreateDbDataReader(ADOCommand)
                    If ADORecordset.Read Then
                        ' read the values from database commit them to structure
                        With tmpTYPE58_3456
                            .TypNr = CStr(ADORecordset.Item("TypNr"))                                                  ' Type 54/55...
                            If IsDBNull(ADORecordset.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""                                                                ' no Data for this criteria in DB
                            Else
                                .CAT_METRIC = CStr(ADORecordset.Item("CAT_METRIC"))
                            End If
                            If IsDBNull(ADORecordset.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""                                                              ' no Data for this criteria in DB
                            Else
                                .CAT_IMPERIAL = CStr(ADORecordset.Item("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(ADORecordset.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""                                                              ' no Data for this criteria in DB
                            Else
                                .IS_NUCLEAR = CStr(ADORecordset.Item("IS_NUCLEAR"))
                            End If
                            ' As in 58.12, these dimension columns must not be null, or CDbl fails
                            ' before the record is returned.
                            .Emin = CDbl(ADORecordset.Item("Emin"))
                            .Emax = CDbl(ADORecordset.Item("Emax"))
                            .Dxs = CDbl(ADORecordset.Item("Dxs"))
                            .a = CDbl(ADORecordset.Item("a"))
                            .t = CDbl(ADORecordset.Item("t"))
                        End With
                        Return tmpTYPE58_3456

                    Else
                        LiDB_GetType58_3456 = Nothing                               '"data set is missing in the Access Database Table
                        Dim tmpProcedureName As String = System.Reflection.MethodBase.GetCurrentMethod().Name ' Function or procedure name
                        Throw New GlobalDbVar.EPart3DdataDB("Function " & tmpProcedureName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & ADOCommand.CommandText & """")
                    End If
                End Using
            End Using
            ' kann hier nicht mehr erreicht werden
        End Function

        ''' <summary>
        ''' Geometry of weld neck flange/welding neck collar according to DIN 4809/4810 Type 60.
        ''' </summary>
        ''' <param name="strArtNo">the article number in ACCESS field 'ArtNr'</param>
        ''' <remarks>
        ''' Function return TYPE60 RecordSet:
        ''' <para>
        ''' .TypNr        INTEGER (empty or 0 = DIN 4809, > 0 = DIN 4810)
        ''' .CAT_METRIC   STRING
        ''' .CAT_IMPERIAL STRING
        ''' .IS_NUCLEAR   STRING
        ''' .g            SINGLE
        ''' .e            SINGLE
        ''' .x            SINGLE
        ''' .c            SINGLE
        ''' .d            SINGLE
        ''' .F            SINGLE
        ''' </para>
        ''' </remarks>
        Public Function LiDB_GetType60(ByVal strArtNo As String) As TypeStructs.TYPE60
            ' Same read pattern as the other types. Six dimension columns follow the catalogue
            ' text fields.
            Dim tmpTYPE60 As TypeStructs.TYPE60
            ' ADO
            Using ADOCommand As DbCommand = Me.CreateDbCommandObject(Me.strSqlSelect(strArtNo))
                Using ADORecordset As DbDataReader = Me.CreateDbDataReader(ADOCommand)
                    If ADORecordset.Read Then
                        ' read the values from database commit them to structure
                        With tmpTYPE60
                            .TypNr = CStr(ADORecordset.Item("TypNr"))                                                  ' Type 54/55...
                            If IsDBNull(ADORecordset.Item("CAT_METRIC")) Then
                                .CAT_METRIC = ""                                                                ' no Data for this criteria in DB
                            Else
                                .CAT_METRIC = CStr(ADORecordset.Item("CAT_METRIC"))
                            End If
                            If IsDBNull(ADORecordset.Item("CAT_IMPERIAL")) Then
                                .CAT_IMPERIAL = ""                                                              ' no Data for this criteria in DB
                            Else
                                .CAT_IMPERIAL = CStr(ADORecordset.Item("CAT_IMPERIAL"))
                            End If
                            If IsDBNull(ADORecordset.Item("IS_NUCLEAR")) Then
                                .IS_NUCLEAR = ""                                                              ' no Data for this criteria in DB
                            Else
                                .IS_NUCLEAR = CStr(ADORecordset.Item("IS_NUCLEAR"))
                            End If
                            ' g, e, x, c, d and F are converted without an IsDBNull check. A null
                            ' value raises an InvalidCastException rather than the not-found
                            ' error.
                            .g = CDbl(ADORecordset.Item("g"))
                            .e = CDbl(ADORecordset.Item("e"))
                            .x = CDbl(ADORecordset.Item("x"))
                            .c = CDbl(ADORecordset.Item("c"))
                            .d = CDbl(ADORecordset.Item("d"))
                            .F = CDbl(ADORecordset.Item("F"))

                        End With
                        Return tmpTYPE60

                    Else
                        LiDB_GetType60 = Nothing                               '"data set is missing in the Access Database Table
                        Dim tmpProcedureName As String = System.Reflection.MethodBase.GetCurrentMethod().Name ' Function or procedure name
                        ' The message carries the method name, article number and SQL text. Both
                        ' Using blocks are left, so the reader and command are released before the
                        ' caller handles it.
                        Throw New GlobalDbVar.EPart3DdataDB("Function " & tmpProcedureName & ": Part " & strArtNo & " not found in data table ! " & vbCrLf & "SQL : """ & ADOCommand.CommandText & """")
                    End If
                End Using
            End Using
            ' kann hier nicht mehr erreicht werden
        End Function
#End Region

    End Class

End Module
