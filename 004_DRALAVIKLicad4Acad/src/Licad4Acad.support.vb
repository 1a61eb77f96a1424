' GetInfo drives the interactive definition of a pipe support. It reads a hanger mark from the
' XData of a single pre-selected support, runs the pipe centre jig, then runs one or two
' connection-point jigs chosen by ConfigNo, converts the results to millimetres and logs them. The
' results go back through the ByRef parameters, and the return code reports the outcome: 0 for
' success, -3 if the pipe centre pick was aborted, -4 if a connection jig was aborted, -5 if a
' hanger mark is required but missing, and -100 on an exception. One transaction is shared by all
' jigs and is aborted on every early return. NewUCS creates or reuses a UCS named New_UCS at the
' pipe point and makes it current in the active viewport.
Imports System.Runtime.InteropServices
Imports System.Resources
Imports System.Windows.Forms
Imports Dralavik.Log
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Carries no data and only signals that typed text should end a selection prompt.
''' </summary>
Public Class MyKeywordBreakException
    Inherits System.Exception
End Class

Public Class SupportDef
    Private Shared m_mrkers As DBObjectCollection = New DBObjectCollection
    Private Shared intColl As New IntegerCollection

    ''' <summary>
    ''' Throws on any typed text. A caller that attaches this to a selection's text-input event can
    ''' catch MyKeywordBreakException to leave the selection.
    ''' </summary>
    Private Shared Sub MyKeywordInputEventHandler(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.EditorInput.SelectionTextInputEventArgs)
        Throw New MyKeywordBreakException()
    End Sub

    ''' <summary>
    ''' GetInfo abfragen und Ausgabe der IFC Daten des Support
    ''' </summary>
    ''' <param name="ConfigNo"></param>
    ''' <param name="PipeCenterPt"></param>
    ''' <param name="SupportOrientation"></param>
    ''' <param name="ConPt"></param>
    ''' <param name="ConPtNormal"></param>
    ''' <param name="ConPt2"></param>
    ''' <param name="ConPt2Normal"></param>
    ''' <param name="PipeDiameter"></param>
    ''' <param name="Trapeze2Zoffset"></param>
    ''' <param name="Width"></param>
    ''' <param name="PipeKind"></param>
    ''' <param name="sHangerMarkNo">IFC Hanger mark no, xdata</param>
    ''' <returns></returns>
    Public Shared Function GetInfo(ByRef ConfigNo As Integer, ByRef PipeCenterPt As Point3d, ByRef SupportOrientation As Vector3d, ByRef ConPt As Point3d, ByRef ConPtNormal As Vector3d,
                             ByRef ConPt2 As Point3d, ByRef ConPt2Normal As Vector3d, ByRef PipeDiameter As Double, ByRef Trapeze2Zoffset As Double, ByRef Width As Double,
                             ByRef PipeKind As String, ByRef sHangerMarkNo As String) As Integer
        Try
            If ConfigNo < 1 And ConfigNo > 5 Then
                ConfigNo = 1
                GlobalFunctions.LogAndPrint(String.Format("Function GetInfo: Config no out of range (1-5)! ConfigNo = {0}", ConfigNo.ToString))
            End If

            ' Get the current document and database, and start a transaction
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor
            ' This transaction is passed to every jig. Each abort path calls ts.Abort before
            ' returning, and only the full path reaches Commit.
            Using ts As Transaction = db.TransactionManager.StartTransaction

                ' Captured before the pipe centre jig can change ConfigNo, so the log shows the
                ' number that was requested.
                Dim stype As String = ConfigNo.ToString

                ' Overwrites any incoming value. The pipe centre jig below hands on the kind the user chose.
                PipeKind = "H"

                ' The support the user selected before the command (pick-first set), when exactly one object is selected.
                Dim pickFirst As PromptSelectionResult = ed.SelectImplied()
                ' Any selection other than exactly one object resets the id to Nothing, so a
                ' support from an earlier call is never reused.
                GlobObjects.SelectedSupportOid = If(pickFirst.Status = PromptStatus.OK AndAlso pickFirst.Value.Count = 1, pickFirst.Value.GetObjectIds()(0), Nothing)

                ' get IFC indata hangermark from default
                If GlobObjects.SelectedSupportOid <> Nothing Then
                    Dim adb As Database = ed.Document.Database

                    Dim support As Entity = Nothing
                    Dim rb As ResultBuffer = Nothing
                    Try
                        ' The XData is read in its own transaction under a document lock, separate
                        ' from ts.
                        Using acTrans As Transaction = adb.TransactionManager.StartTransaction()
                            Using Core.Application.DocumentManager.MdiActiveDocument.LockDocument
                                support = acTrans.GetObject(GlobObjects.SelectedSupportOid, OpenMode.ForRead)
                                If Not IsDBNull(CObj(support)) Then
                                    rb = support.XData
                                End If

                                ' The XData is read as label and value pairs. Once the first ASCII
                                ' string equal to "Hangermark" is found, its index is kept, and
                                ' the next entry becomes the mark if it is also an ASCII string.
                                ' If that next entry is not a string, no mark is taken.
                                If rb <> Nothing Then
                                    Dim hmIndex As Integer = -1
                                    Dim i As Integer = -1
                                    For Each tv In rb.AsArray
                                        i += 1

                                        If hmIndex = -1 And tv.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                            If tv.Value.ToString = "Hangermark" Then
                                                hmIndex = i
                                            End If
                                        End If
                                        If hmIndex + 1 = i And tv.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                            sHangerMarkNo = tv.Value.ToString
                                            Exit For
                                        End If
                                    Next
                                End If
                            End Using
                        End Using
                    Catch exx As System.Exception
                        ' A failure while reading the XData is only shown to the user. GetInfo
                        ' then carries on with whatever mark it already had.
                        GlobalFunctions.ShowExceptionMessage(exx)
                    End Try

                End If

                ' ConfigNo -1 requires a mark from XData. For any other number a missing mark is
                ' replaced by a generated name such as "Licad4Acad_4711", where the suffix is a
                ' random number from 0 to 99999.
                If ConfigNo = -1 And sHangerMarkNo.Equals(String.Empty) Then
                    ed.WriteMessage(vbCrLf & My.Resources.NoHangerMarkNFoundInXDataCommandAborted)
                    Return -5
                ElseIf sHangerMarkNo.Equals(String.Empty) Then
                    sHangerMarkNo = "Licad4Acad_"
                    sHangerMarkNo = sHangerMarkNo & New Random().Next(100000)
                End If

                Dim jigPC As New LiJig_PipeCenter(ConfigNo, doc, ed, db, ts, GlobObjects.SelectedPipeOid)
                ' A nonzero result from the pipe centre jig means the user aborted.
                If jigPC.StartJig <> 0 Then
                    ed.WriteMessage(String.Format(My.Resources.X0CommandSupAborted2X0, vbCrLf))
                    ts.Abort()
                    Return -3
                Else
                    PipeCenterPt = jigPC.PipeCenterPoint
                    SupportOrientation = jigPC.SupportOrientation
                    ' The pipe centre jig may change both the configuration and the pipe kind, so
                    ' the branch below uses the values it returns.
                    ConfigNo = jigPC.ConfigNo
                    PipeKind = jigPC.PipeKind
                    ' This rotation is handed to every connection jig below.
                    Dim tmpMat As Matrix3d = jigPC.RotationMatrix ' rotation vom pipeapoint

                    jigPC = Nothing

                    Dim dia As Double
                    ' The fallback diameter of 300 only feeds the jig limits. PipeDiameter itself
                    ' keeps its incoming value.
                    If PipeDiameter = 0 Then
                        dia = 300.0
                    Else
                        dia = PipeDiameter
                    End If

                    If ConfigNo = 1 Then
                        ' Top connection: the limits are the pipe radius plus 200, up to 10000.
                        ' For a 300 diameter that is 350 to 10000.
                        Dim jig2 As New LiJig_ConPointTopCenter(ConfigNo, PipeKind, doc, ed, db, ts, PipeCenterPt, SupportOrientation, dia, tmpMat,
                                                          (dia / 2.0) + 200, 10000)
                        If Not jig2.StartJig Then
                            ed.WriteMessage(String.Format(My.Resources.X0CommandSupAborted3X0, vbCrLf))
                            ts.Abort()
                            Return -4
                        Else
                            ConPt = jig2.TopCenterPoint
                        End If
                        jig2 = Nothing
                    ElseIf ConfigNo = 2 Then
                        ' Bottom connection: for a 300 diameter the allowed drop is 200 to 1150
                        ' millimetres.
                        Dim jig2 As New LiJig_ConPointBottomCenter(ConfigNo, PipeKind, doc, ed, db, ts, PipeCenterPt, SupportOrientation, dia, tmpMat,
                                                          (dia / 2.0) + 50, (dia / 2.0) + 1000)
                        If Not jig2.StartJig Then
                            ed.WriteMessage(vbCrLf & My.Resources.CommandSupAborted3 & vbCrLf)
                            ts.Abort()
                            Return -4
                        Else
                            ConPt = jig2.BottomCenterPoint
                        End If
                        jig2 = Nothing
                    ElseIf ConfigNo = 3 Then
                        ' The same jig with wider limits: for a 300 diameter, 400 to 2150.
                        Dim jig2 As New LiJig_ConPointBottomCenter(ConfigNo, PipeKind, doc, ed, db, ts, PipeCenterPt, SupportOrientation, dia, tmpMat,
                                                          (dia / 2.0) + 50 + 200, (dia / 2.0) + 2000)
                        If Not jig2.StartJig Then
                            ed.WriteMessage(vbCrLf & My.Resources.CommandSupAborted3 & vbCrLf)
                            ts.Abort()
                            Return -4
                        Else
                            ConPt = jig2.BottomCenterPoint
                        End If
                        jig2 = Nothing
                    ElseIf ConfigNo = 4 Then
                        Dim jig2 As New LiJig_ConPoint1_Conf4(ConfigNo, PipeKind, doc, ed, db, ts, PipeCenterPt, SupportOrientation, dia, tmpMat,
                                                          (1.1 * dia) / 2.0, 1400, dia / 2.0, 10000)
                        If Not jig2.StartJig Then
                            ed.WriteMessage(vbCrLf & My.Resources.CommandSupAborted3 & vbCrLf)
                            ts.Abort()
                            Return -4
                        Else
                            ConPt = jig2.ConPoint1
                            ' Width and SupportEdim from the first jig are passed on to the second
                            ' one.
                            Width = jig2.Width

                            Dim SupportEdim As Double = jig2.SupportEdim

                            jig2 = Nothing

                            Dim jig3 As New LiJig_ConPoint2_Conf4(ConfigNo, PipeKind, doc, ed, db, ts, PipeCenterPt, ConPt, SupportOrientation, PipeDiameter, tmpMat,
                                                              (Width * UnitConverter.AcadUnits2MM(db)), dia / 2.0, 10000, SupportEdim)
                            If Not jig3.StartJig Then
                                ed.WriteMessage(vbCrLf & My.Resources.CommandSupAborted3 & vbCrLf)
                                ts.Abort()
                                Return -4
                            Else
                                ConPt2 = jig3.ConPoint2
                            End If
                            jig3 = Nothing
                        End If
                        ' Only the magnitude of Width is kept.
                        Width = System.Math.Abs(Width)
                    ElseIf ConfigNo = 5 Then
                        ' For a 300 diameter these arguments are 165, 1400, 250 and 9000.
                        Dim jig2 As New LiJig_TrapezeEdgePoint_Conf5(ConfigNo, PipeKind, doc, ed, db, ts, PipeCenterPt, SupportOrientation, dia, tmpMat,
                                                          (1.1 * dia) / 2.0, 1400, dia / 2.0 + 100, 9000)
                        If Not jig2.StartJig Then
                            ed.WriteMessage(vbCrLf & My.Resources.CommandSupAborted3 & vbCrLf)
                            ts.Abort()
                            Return -4
                        Else
                            ConPt2 = jig2.TrapezeEdgePoint
                            Width = jig2.Width
                        End If
                        jig2 = Nothing

                        ' Still in drawing units at this point: the edge point's height relative
                        ' to the pipe centre. It is passed both as is and converted to
                        ' millimetres.
                        Trapeze2Zoffset = (ConPt2.Z - PipeCenterPt.Z)
                        Dim jig3 As New LiJig_ConPointTopCenter_Conf5(ConfigNo, PipeKind, doc, ed, db, ts, PipeCenterPt, SupportOrientation, dia, tmpMat,
                                                          Trapeze2Zoffset, Width, Trapeze2Zoffset * UnitConverter.AcadUnits2MM(db), 10000)
                        If Not jig3.StartJig Then
                            ed.WriteMessage(vbCrLf & My.Resources.CommandSupAborted3 & vbCrLf)
                            ts.Abort()
                            Return -4
                        Else
                            ConPt = jig3.TopCenterPoint
                        End If
                        jig3 = Nothing
                    End If

                    ' translate to IFC
                    Dim Factor As Double = UnitConverter.AcadUnits2MM(db)
                    PipeCenterPt *= Factor
                    ConPt *= Factor
                    ConPt2 *= Factor
                    PipeDiameter = PipeDiameter
                    Width = Width * Factor
                    ' Recomputed in millimetres for every configuration, replacing the
                    ' drawing-unit value set for config 5. Example: ConPt.Z 6000 and ConPt2.Z 5200
                    ' give 800.
                    Trapeze2Zoffset = ConPt.Z - ConPt2.Z

                    GlobalFunctions.LogAndPrint(String.Format("Selected type of support  : {0}", stype))
                    GlobalFunctions.LogAndPrint(String.Format("Pipe Center Point         : ({0}; {1}; {2})", System.Math.Round(PipeCenterPt.X, 3), System.Math.Round(PipeCenterPt.Y, 3), System.Math.Round(PipeCenterPt.Z, 3)))
                    GlobalFunctions.LogAndPrint(String.Format("Building Connection Point : ({0}; {1}; {2})", System.Math.Round(ConPt.X, 3), System.Math.Round(ConPt.Y, 3), System.Math.Round(ConPt.Z, 3)))
                    GlobalFunctions.LogAndPrint(String.Format("2. Point : ({0}; {1}; {2})", System.Math.Round(ConPt2.X, 3), System.Math.Round(ConPt2.Y, 3), System.Math.Round(ConPt2.Z, 3)))
                    GlobalFunctions.LogAndPrint(String.Format("Pipe kind                 : {0}", PipeKind))
                    GlobalFunctions.LogAndPrint(String.Format("Pipe diameter             : {0}", System.Math.Round(PipeDiameter, 3)))
                    GlobalFunctions.LogAndPrint(String.Format("Width                     : {0}", System.Math.Round(Width, 3)))
                    GlobalFunctions.LogAndPrint(String.Format("2. Trapeze Z offset       : {0}", System.Math.Round(Trapeze2Zoffset, 3)))
                End If
                ' The commit is reached for every ConfigNo that passed its jigs, including ones
                ' that matched no branch.
                ts.Commit()
            End Using
            Return 0
        Catch ex As System.Exception
            ' Any exception prints its full text on the command line and maps to -100.
            Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & ex.ToString & vbCrLf)
            Return -100
        End Try
    End Function

    Private Shared Sub doc_CommandWillStart(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)

    End Sub

    Private Shared Sub PrintInfos4Oid(ByVal oid As ObjectId)

    End Sub

    ''' <summary>
    ''' NEW PLANE - Creating a UCS that starts at the pipe point
    ''' </summary>
    Public Shared Sub NewUCS(ByVal PipeCenterPt As Point3d, ByVal PipeDirection As Vector3d, ByVal acDoc As Document, ByVal acCurDb As Database, ByVal acTrans As Transaction, ByVal ed As Editor)
        Try

            ' The table is opened for read and upgraded only when a record has to be added.
            Dim ucst As UcsTable = CType(acTrans.GetObject(acCurDb.UcsTableId, OpenMode.ForRead), UcsTable)

            Dim myUCSTableRecord As UcsTableRecord
            ' The name is reused: later calls rewrite the same UCS record rather than adding new
            ' ones.
            If Not ucst.Has("New_UCS") Then
                myUCSTableRecord = New UcsTableRecord()
                myUCSTableRecord.Name = "New_UCS"
                ' Appendix: Appending the symbol table record to the symbol table
                ucst.UpgradeOpen()
                ucst.Add(myUCSTableRecord)
                acTrans.AddNewlyCreatedDBObject(myUCSTableRecord, True)
            Else
                myUCSTableRecord = CType(acTrans.GetObject(ucst("New_UCS"), OpenMode.ForWrite), UcsTableRecord)
            End If

            ' Set origin and axes of the new UCS - Neu das UCS setzen

            myUCSTableRecord.Origin = PipeCenterPt
            ' X follows the pipe and Y is world Z, so for a horizontal pipe the UCS XY plane is
            ' the vertical plane through the pipe.
            myUCSTableRecord.XAxis = PipeDirection
            myUCSTableRecord.YAxis = Vector3d.ZAxis

            ' Damit UCS angezeigt wird (z.B. for FIT)
            Dim currVportId As ObjectId = acDoc.Editor.ActiveViewportId

            ' Set the UCS icon to be displayed at the UCS origin
            Dim currVportTblRcd As ViewportTableRecord
            ' All changes go through the caller's acTrans, so they last only if the caller commits
            ' it.
            currVportTblRcd = acTrans.GetObject(currVportId, OpenMode.ForWrite)
            currVportTblRcd.IconAtOrigin = True
            currVportTblRcd.IconEnabled = True

            ' Set the new UCS active in this viewport
            currVportTblRcd.SetUcs(myUCSTableRecord.ObjectId)

            ' Update the viewport
            ed.UpdateTiledViewportsFromDatabase()

        Catch ex As System.Exception
            ' Failures are only logged, and the caller is not told about them.
            GlobalFunctions.LogAndPrint(ex)
        End Try
    End Sub

End Class
