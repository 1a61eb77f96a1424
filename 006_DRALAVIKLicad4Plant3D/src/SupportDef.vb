' Drives interactive placement of a pipe support. GetInfo gathers a pipe, an optional existing
' support and a chain of jig picks, and returns through its ByRef parameters a pipe center,
' connection points, normals, width, trapeze offset, pipe kind and hanger mark. Control runs from
' the pickfirst selection, through an optional support prompt and a hanger mark read from XData,
' to a pipe prompt, transient markers on the pipe, the pipe-center jig, and then one or two jigs
' chosen by the ConfigNo that jig hands back. Selected ids live in GlobObjects and are reset at
' the start of each call. Transient markers live in shared fields and are cleared in GetInfo's
' Finally block. SetPipeSupportUCS and NewUCS build named UCS records aligned with a pipe and make
' them current.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface


''' <summary>
''' All members are Shared, so the marker fields below are shared by every call in the session.
''' Markers added by one GetInfo call are removed by ClearMarkers when that call exits.
''' </summary>
Public Class SupportDef
    ''' <summary>
    ''' Entities drawn as transient graphics during GetInfo. They are kept here so that ClearMarkers
    ''' can erase and dispose them on every exit path.
    ''' </summary>
    Private Shared m_mrkers As New DBObjectCollection
    ''' <summary>
    ''' The same collection is passed to both AddTransient and EraseTransient, so erasing matches
    ''' the way each marker was added.
    ''' </summary>
    Private Shared intColl As New IntegerCollection

    ' Event handler used when keyword entered
    Private Shared Sub MyKeywordInputEventHandler(ByVal sender As Object, ByVal e As SelectionTextInputEventArgs)
        ' Throw exception, so command exits here.
        Throw New MyKeywordBreakException
    End Sub


    ''' <summary>
    ''' Return codes beyond those listed below: -4 when a second or third config jig is not
    ''' completed, -98 when the "change installation situation" prompt is not answered OK, and -100
    ''' for any unexpected exception. ConfigNo, PipeCenterPt, ConPt, ConPt2, Width and
    ''' Trapeze2Zoffset are both read and overwritten. The caller should read them back only when 0
    ''' is returned.
    ''' </summary>
    Public Shared Function GetInfo(ByRef ConfigNo As Integer, ByRef PipeCenterPt As Point3d, ByRef SupportOrientation As Vector3d, ByRef ConPt As Point3d, ByRef ConPtNormal As Vector3d, ByRef ConPt2 As Point3d, ByRef ConPt2Normal As Vector3d, ByRef PipeDiameter As Double, ByRef Trapeze2Zoffset As Double, ByRef Width As Double, ByRef PipeKind As String, ByRef sHangerMarkNo As String) As Integer
        ' Return codes (Integer)
        '
        ' 0        ok
        ' -3       JIG aborted
        ' -5       Pickfirst selection wrong


        Try
            If ((ConfigNo < 1) And (ConfigNo > 5)) Then
                ConfigNo = 1
                LogAndPrint($"Function GetInfo: Config no out of range (1-5)! ConfigNo = {ConfigNo.ToString()}")
            End If

            Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            Dim ed As Editor = acDoc.Editor

            'Start the transaction
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                ' Captured before ConfigNo can be replaced by the jig's choice, so the final log
                ' shows the requested config rather than the one the jig chose.
                Dim SuppType As String = ConfigNo.ToString()

                PipeKind = "H"
                ' Both ids are cleared so that nothing from a previous command leaks into this
                ' one. Every later step decides what to prompt for by testing these ids against
                ' Nothing.
                GlobObjects.SelectedSupportOid = Nothing
                GlobObjects.SelectedPipeOid = Nothing
                ' Declare SelectionSet objects to hold the results.
                Dim oPStatus As PromptSelectionResult = Nothing

                '==========================================
                ' Look for currently selected (pre-selected) pipes or pipe supports and check, whether the number of selected pipe supports / pipes equals 1.
                ' If yes hide this pipe support or pipe from the dialog for CreateSupportAutoJig Proceeding
                ' We would have to implant SELECTION PREVIEW to avoid that errors would occur by CreateSupportAutoJig !

                Dim oSsPickFirst As SelectionSet = Nothing
                Dim psoPickFirst As PromptSelectionOptions = Nothing
                Dim sfPickFirst As SelectionFilter = Nothing
                Dim aTvsPickFirst(1) As TypedValue
                Dim pProperty As ObjectId
                Dim ssPrFirstObjs() As ObjectId

                ' Build pick first selection
                oPStatus = ed.SelectImplied()
                ' A pickfirst set is used only when it has exactly one object. With more than one,
                ' the objects are just listed and both ids stay Nothing, so the user is prompted
                ' later.
                If oPStatus.Status = PromptStatus.OK Then
                    oSsPickFirst = oPStatus.Value
                    'aTvsPickFirst need not to be filled
                    ed.WriteMessage($"{vbLf}Number of objects in Pickfirst selection: {oSsPickFirst.Count.ToString()}")
                    ssPrFirstObjs = oSsPickFirst.GetObjectIds
                    'Only one entity allowed to be pre-selected 2018-24-04

                    If ssPrFirstObjs.Count > 1 Then
                        ed.WriteMessage($"{vbLf}More than 1 object pre selected, but only one expected!")
                        For Each oid As ObjectId In ssPrFirstObjs
                            PrintInfos4Oid(oid)
                        Next
                    Else
                        'Exactly 1
                        ed.WriteMessage($"{vbLf}Excactly only 1 object selected!!!!")
                        ' The single object is first stored as the pipe, then reclassified below.
                        ' A support moves to SelectedSupportOid, a pipe stays, and anything else
                        ' is cleared.
                        GlobObjects.SelectedPipeOid = ssPrFirstObjs(0)

                        PrintInfos4Oid(GlobObjects.SelectedPipeOid)

                        Try
                            ' Any exception while classifying or reading connections only drops
                            ' the pipe id. A support id already set is kept.
                            If GlobObjects.SelectedPipeOid.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(Autodesk.ProcessPower.PnP3dObjects.Support))) Then  ' its a support
                                GlobObjects.SelectedSupportOid = GlobObjects.SelectedPipeOid
                                GlobObjects.SelectedPipeOid = Nothing
                                If GlobObjects.SelectedSupportOid.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(SupportClasses.DRALAVIK_Support))) Then     'Check whether its a DRALAVIK Support

                                    ' Only a DRALAVIK support gets its connected pipe looked up. A
                                    ' plain Plant3D support stays selected with no pipe, and the
                                    ' pipe prompt further down then asks for one.
                                    Dim connections As Autodesk.ProcessPower.PnP3dObjects.ConnectionCollection = (New Autodesk.ProcessPower.PnP3dObjects.ConnectionManager).GetConnections(GlobObjects.SelectedSupportOid)

                                    ' A connection may list the support on either side. The other
                                    ' side is taken if it is a pipe, and the first pipe found
                                    ' wins. For a support that is not an DRALAVIK support, no pipe
                                    ' is looked up.
                                    For Each conn As Autodesk.ProcessPower.PnP3dObjects.Connection In connections
                                        pProperty = conn.ObjectId1
                                        If pProperty.Equals(GlobObjects.SelectedSupportOid) Then
                                            pProperty = conn.ObjectId2
                                            If pProperty.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(Autodesk.ProcessPower.PnP3dObjects.Pipe))) Then
                                                GlobObjects.SelectedPipeOid = conn.ObjectId2
                                                Exit For
                                            Else
                                                'check next connection
                                            End If
                                        Else
                                            pProperty = conn.ObjectId1
                                            If pProperty.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(Autodesk.ProcessPower.PnP3dObjects.Pipe))) Then
                                                GlobObjects.SelectedPipeOid = conn.ObjectId1
                                                'break For-Each
                                                Exit For
                                            Else
                                                'check next connection
                                            End If
                                        End If
                                    Next conn
                                End If
                            ElseIf Not GlobObjects.SelectedPipeOid.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(Autodesk.ProcessPower.PnP3dObjects.Pipe))) Then  ' its not a pipe nor a support
                                ' An object that is neither a pipe nor a support is ignored, as if
                                ' nothing had been preselected.
                                GlobObjects.SelectedPipeOid = Nothing
                            End If

                        Catch ex As System.Exception
                            GlobObjects.SelectedPipeOid = Nothing
                        End Try
                    End If
                End If

                ' PROCEED with SELECT A DRALAVIK SUPPORT...
                Try
                    ' ConfigNo -1 means an existing DRALAVIK support must be chosen when none came
                    ' from the pickfirst set. Every failure in this block returns -5 before any
                    ' jig starts.
                    If (ConfigNo = -1) And (GlobObjects.SelectedSupportOid = Nothing) Then
                        ' Build support or grid selection criteria
                        GlobObjects.SelectedPipeOid = Nothing
                        ' The filter keeps only entities of DXF type ACPPSUPPORT that carry XData
                        ' registered under AcPp3d. The DRALAVIK class test is done afterwards on
                        ' the picked id.
                        aTvsPickFirst(0) = New TypedValue(DxfCode.Start, "ACPPSUPPORT")
                        aTvsPickFirst(1) = New TypedValue(DxfCode.ExtendedDataRegAppName, "AcPp3d")
                        sfPickFirst = New SelectionFilter(aTvsPickFirst)
                        psoPickFirst = New PromptSelectionOptions()
                        psoPickFirst.SingleOnly = True
                        psoPickFirst.MessageForAdding = My.Resources.Resources.SelectALISEGAPipeSupport
                        ' Do the selection
                        Do
                            ' The prompt repeats for every status other than OK or Cancel. Only an
                            ' explicit cancel or a valid pick leaves the loop.
                            oPStatus = ed.GetSelection(psoPickFirst, sfPickFirst)
                            If Not (oPStatus.Status = PromptStatus.OK Or oPStatus.Status = PromptStatus.Cancel) Then
                                ed.WriteMessage($"{vbLf}GetSelection Error: Return value: {oPStatus.Status.ToString()}{vbLf}Selected object wasn't a pipe support!")
                            End If
                        Loop While (Not (oPStatus.Status = PromptStatus.OK Or oPStatus.Status = PromptStatus.Cancel))

                        If Not (oPStatus.Status = PromptStatus.OK) Then
                            ed.WriteMessage($"{ vbCrLf }{My.Resources.Resources.SelectionWrongCommandCanceled}")
                            Return (-5)
                        Else
                            oSsPickFirst = oPStatus.Value
                            ssPrFirstObjs = oSsPickFirst.GetObjectIds
                            If ssPrFirstObjs.Count > 1 Then
                                ed.WriteMessage($"{ vbCrLf}{My.Resources.Resources.OnlyOneObjectAllowedToSelectCommandCancele}")
                                Return (-5)
                            Else
                                'Exactly 1
                                If (oSsPickFirst.Count = 1) Then
                                    ed.WriteMessage($"{ vbCrLf}{My.Resources.Resources.OnlyOneObjectSelectedOk}")
                                    GlobObjects.SelectedSupportOid = ssPrFirstObjs(0)
                                    ed.WriteMessage($"{ vbCrLf}{My.Resources.Resources.CheckingNowSelectionObjectType}")
                                    If GlobObjects.SelectedSupportOid.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(Autodesk.ProcessPower.PnP3dObjects.Support))) Then          'Check whether its a Support
                                        If GlobObjects.SelectedSupportOid.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(SupportClasses.DRALAVIK_Support))) Then     'Check whether its a DRALAVIK Support
                                            ed.WriteMessage($"{ vbCrLf}{My.Resources.Resources.DRALAVIKSupportSelectedOk}")
                                        Else
                                            ed.WriteMessage($"{ vbCrLf}{My.Resources.Resources.SelectedObjectIsNotDRALAVIKSupportCommandAbo}")
                                            Return (-5)
                                        End If
                                    Else
                                        ed.WriteMessage($"{ vbCrLf}{My.Resources.Resources.SelectedObjectIsNotSupportCommandAborted}")
                                        Return (-5)
                                    End If
                                ElseIf oSsPickFirst.Count = 0 Then
                                    ed.WriteMessage($"{ vbCrLf}{My.Resources.Resources.NothingSelectedCommandCanceled}")
                                    Return (-5)
                                ElseIf (oSsPickFirst.Count > 1) Then
                                    'More than 1 PIPE wrong object selected
                                    ed.WriteMessage($"{ vbCrLf}{My.Resources.Resources.MoreThanOneObjectSelectedCommandCanceled}")
                                    Return (-5)
                                End If

                            End If
                        End If

                    End If
                Catch ex As System.Exception
                    ' Any exception during support selection shows an alert, clears both ids and
                    ' returns -5.
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.ShowAlertDialog(String.Format(My.Resources.Resources.PickFirstSelectionFuncsErrorX0X1, vbCrLf, ex.Message))
                    GlobObjects.SelectedSupportOid = Nothing
                    GlobObjects.SelectedPipeOid = Nothing
                    Return -5
                End Try

                ' Try to get the hange Markno
                If (GlobObjects.SelectedSupportOid <> Nothing) Then
                    Dim db As Database = ed.Document.Database
                    Dim xd As ResultBuffer = Nothing
                    Try
                        Using tr As Transaction = db.TransactionManager.StartTransaction()
                            Using DocumentLock As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument
                                Dim selSupport As Autodesk.ProcessPower.PnP3dObjects.Support = Nothing
                                selSupport = tr.GetObject(GlobObjects.SelectedSupportOid, OpenMode.ForRead)

                                If Not IsDBNull(selSupport) Then
                                    Dim btr As BlockTableRecord = tr.GetObject(selSupport.SymbolId, OpenMode.ForRead) ' Support block reference or the DatabaseObject
                                    If Not IsDBNull(btr) Then
                                        xd = btr.XData ' Undergeordnetes Objekt XData from the Block of the selSupport Object in the database 
                                    End If
                                End If
                                If xd <> Nothing Then
                                    Dim index As Integer = -1
                                    Dim i As Integer = -1
                                    ' i is the position of the current entry. index starts at -1
                                    ' and becomes the position of the "Hangermark" label. The next
                                    ' ASCII string entry is taken as the mark, and the loop stops
                                    ' there.
                                    For Each TV As TypedValue In xd.AsArray()
                                        i += 1
                                        ' Example: with entries [regapp "AcPp3d", ascii
                                        ' "Hangermark", ascii "H-12"], i=1 sets index=1, then i=2
                                        ' satisfies index+1=i and sHangerMarkNo becomes "H-12".
                                        If (index = -1) And (TV.TypeCode = DxfCode.ExtendedDataAsciiString) AndAlso (TV.Value.ToString = "Hangermark") Then
                                            index = i
                                        End If
                                        If (index + 1 = i) And (TV.TypeCode = DxfCode.ExtendedDataAsciiString) Then
                                            sHangerMarkNo = TV.Value.ToString
                                            Exit For
                                        End If
                                    Next
                                End If
                            End Using
                        End Using
                    Catch ex As System.Exception
                        ShowExceptionMessage(ex)
                    End Try
                End If


                ' Config -1 edits an existing support, so without a stored hanger mark there is
                ' nothing to attach to and the command stops with -5.
                If (ConfigNo = -1) And (sHangerMarkNo.Equals(String.Empty)) Then
                    ed.WriteMessage($"{ vbCrLf }{My.Resources.Resources.NoHangerMarkNFoundInXDataCommandAborted}")
                    Return (-5)
                End If

                ' With no mark from the caller or from XData, a name is generated: the fixed
                ' prefix followed by a random integer from 0 to 99999, for example
                ' "Licad4Plant3D_4711".
                If sHangerMarkNo.Equals(String.Empty) Then
                    sHangerMarkNo = "Licad4Plant3D_"
                    sHangerMarkNo = sHangerMarkNo & New Random().Next(100000)
                End If


                ' convertieren
                Dim factor As Double = AcadUnits2MM(acCurDb)

                Dim jig As LiJig_PipeCenter
                Dim jigResult As Integer

                ' get pipe center
                Do
                    ' The pipe prompt appears only when no pipe is known yet. It is skipped for a
                    ' preselected pipe, for a pipe found through a DRALAVIK support's connections,
                    ' and on loop passes that keep the pipe.
                    If GlobObjects.SelectedPipeOid = Nothing Then
                        Dim aTvsPipe(0) As TypedValue
                        aTvsPipe.SetValue(New TypedValue(DxfCode.Start, "ACPPPIPE"), 0)
                        sfPickFirst = New SelectionFilter(aTvsPipe)
                        psoPickFirst = New PromptSelectionOptions()
                        psoPickFirst.SingleOnly = True
                        'Setup keywords
                        psoPickFirst.Keywords.Add("FRee")
                        ' GetDisplayString(True) appends the keyword list to the message, so the
                        ' user sees the FRee option in the prompt text.
                        Dim displayString As String = psoPickFirst.Keywords.GetDisplayString(True)
                        'Add an optional keyword to a get selection prompt
                        psoPickFirst.MessageForAdding = "Please select a straight pipe or " & displayString
                        ' Typing the keyword raises KeywordInput. The handler throws
                        ' MyKeywordBreakException out of GetSelection, which the catch below turns
                        ' into KeywordInput = True.
                        AddHandler psoPickFirst.KeywordInput, AddressOf MyKeywordInputEventHandler

                        Dim KeywordInput As Boolean = False
                        Try
                            Do
                                oPStatus = ed.GetSelection(psoPickFirst, sfPickFirst)
                                If Not (oPStatus.Status = PromptStatus.OK Or oPStatus.Status = PromptStatus.Cancel Or oPStatus.Status = PromptStatus.Keyword) Then
                                    ed.WriteMessage($"{vbLf}Error in GetSelection: Return value: {oPStatus.Status.ToString()}{vbLf}Selected object wasn't a straight pipe!")
                                End If
                            Loop While (Not (oPStatus.Status = PromptStatus.OK Or oPStatus.Status = PromptStatus.Cancel Or oPStatus.Status = PromptStatus.Keyword))
                        Catch myex As MyKeywordBreakException
                            ' The keyword exception is expected here. It is logged and then leads
                            ' to the free-placement path, not to an abort.
                            KeywordInput = True
                            LogAndPrint(myex)
                        Catch ex As System.Exception
                            LogAndPrint(ex)
                        Finally
                            ' Remove the handler so that future selections no longer throw exceptions.
                            RemoveHandler psoPickFirst.KeywordInput, AddressOf MyKeywordInputEventHandler
                        End Try

                        ' Cancel ends the command with -5. The keyword jumps straight to the
                        ' pipe-center jig with SelectedPipeOid still Nothing, so no pipe diameter,
                        ' orientation or markers are computed.
                        If oPStatus.Status = PromptStatus.Cancel Then
                            Return (-5)
                        ElseIf KeywordInput Then
                            ' Continue with DRAW A PIPE
                            GoTo StartPipeCenterJig
                        ElseIf oPStatus.Status = PromptStatus.OK Then
                            oSsPickFirst = oPStatus.Value
                            ssPrFirstObjs = oSsPickFirst.GetObjectIds
                            GlobObjects.SelectedPipeOid = ssPrFirstObjs(0)
                            PrintInfos4Oid(GlobObjects.SelectedPipeOid)
                        End If
                    End If
                    ' X axis is the default orientation. It is replaced below only when a pipe
                    ' object is found.
                    SupportOrientation = Vector3d.XAxis

                    Dim PipeObj As Autodesk.ProcessPower.PnP3dObjects.Pipe = Nothing
                    If Not GlobObjects.SelectedPipeOid = Nothing Then
                        PipeObj = acTrans.GetObject(GlobObjects.SelectedPipeOid, OpenMode.ForRead)
                        ' PipeDiameter is scaled by factor here, once. That is why the final
                        ' conversion block leaves it unchanged, while the points and Width are
                        ' scaled there.
                        PipeDiameter = PipeObj.OuterDiameter * factor
                        Dim vecBetweenPipeEndAndStartPts As Vector3d = (PipeObj.EndPoint - PipeObj.StartPoint).GetNormal()
                        ' Winkel zwischen Rohr und Z-Achse bestimmen
                        Dim angle As Double
                        ' Pipes within 4 degrees of the Z axis, in either direction, count as
                        ' vertical ("V"). Every other angle ends up as "H".
                        angle = vecBetweenPipeEndAndStartPts.GetAngleTo(Vector3d.ZAxis)
                        angle = Math.Abs(angle)
                        '   If zwischen 0 und 4 Grad oder zwischen 176 und 180 Grad then
                        '       Rohr ist Senkrecht
                        '   elseif if zwischen 86 und 94 Grad then
                        '       Rohr ist Waagerecht
                        '   else
                        '       Schräges Rohr abfragen, nicht unterstützt!

                        If ((angle <= 4 * Math.PI / 180) Or (angle >= 176 * Math.PI / 180)) Then
                            PipeKind = "V"
                            SupportOrientation = Vector3d.XAxis
                        ElseIf ((86 * Math.PI / 180 <= angle) Or (angle <= 94 * Math.PI / 180)) Then
                            PipeKind = "H"
                        Else
                            PipeKind = "H"
                        End If

                        ' Example: a pipe from (0,0,0) to (1000,0,0) has angle 90 degrees, so it
                        ' is "H" with orientation (1,0,0). A pipe to (0,0,1000) has angle 0, so it
                        ' is "V" with orientation X axis.
                        If (PipeKind = "H") Then
                            SupportOrientation = vecBetweenPipeEndAndStartPts
                        Else
                            SupportOrientation = Vector3d.XAxis
                        End If
                    End If

                    ' When a support is already chosen, the user can keep its stored geometry
                    ' instead of running the jigs. "No" is the default, so pressing Enter keeps
                    ' the geometry. "Yes" falls through to the jig path.
                    If Not GlobObjects.SelectedSupportOid = Nothing Then
                        Dim JigOptions As PromptKeywordOptions = New PromptKeywordOptions("Change installation situation ?")
                        JigOptions.Keywords.Add("Yes")
                        JigOptions.Keywords.Add("No")
                        JigOptions.Keywords.Default = "No"
                        Dim JigKeywordResult As PromptResult = ed.GetKeywords(JigOptions)
                        If JigKeywordResult.Status <> PromptStatus.OK Then
                            Return (-98)
                        Else
                            ' The "No" branch rebuilds the outputs from the support's XData and
                            ' returns 0 without committing. Leaving the Using block then aborts
                            ' the transaction, which here only read data.
                            If (JigKeywordResult.StringResult.ToUpper() = "NO") Then
                                Try
                                    Dim selSupport As Autodesk.ProcessPower.PnP3dObjects.Support = Nothing
                                    selSupport = acTrans.GetObject(GlobObjects.SelectedSupportOid, OpenMode.ForRead)
                                    Dim xd As ResultBuffer = Nothing
                                    If Not IsDBNull(selSupport) Then

                                        Dim btr As BlockTableRecord = acTrans.GetObject(selSupport.SymbolId, OpenMode.ForRead) ' Support block reference
                                        If Not IsDBNull(btr) Then
                                            xd = btr.XData
                                        End If

                                    End If
                                    If xd <> Nothing Then
                                        Dim index As Integer = -1
                                        Dim i As Integer = -1
                                        Dim indexPipeCenter As Integer = -1
                                        Dim indexConPt1 As Integer = -1
                                        Dim indexConPt2 As Integer = -1


                                        ' Each label ("PipeCenter", "ConPt1", "ConPt2") is an
                                        ' ASCII string entry followed by an XData point entry
                                        ' (ExtendedDataXCoordinate). The point directly after its
                                        ' label is read and scaled by factor. Points not present
                                        ' keep the values the caller passed in.
                                        For Each TV As TypedValue In xd.AsArray()
                                            i += 1
                                            ' Search for Pipecenter and conpt1
                                            If (index = -1) And (TV.TypeCode = DxfCode.ExtendedDataAsciiString) AndAlso (TV.Value.ToString = "PipeCenter") Then
                                                index = i
                                            End If
                                            If (index + 1 = i) And (TV.TypeCode = DxfCode.ExtendedDataXCoordinate) Then
                                                PipeCenterPt = TV.Value
                                                PipeCenterPt = factor * PipeCenterPt
                                            End If

                                            If (indexConPt1 = -1) And (TV.TypeCode = DxfCode.ExtendedDataAsciiString) AndAlso (TV.Value.ToString = "ConPt1") Then
                                                indexConPt1 = i
                                            End If
                                            If (indexConPt1 + 1 = i) And (TV.TypeCode = DxfCode.ExtendedDataXCoordinate) Then
                                                ConPt = TV.Value
                                                ConPt = factor * ConPt
                                            End If
                                            If (indexConPt2 = -1) And (TV.TypeCode = DxfCode.ExtendedDataAsciiString) AndAlso (TV.Value.ToString = "ConPt2") Then
                                                indexConPt2 = i
                                            End If
                                            If (indexConPt2 + 1 = i) And (TV.TypeCode = DxfCode.ExtendedDataXCoordinate) Then
                                                ConPt2 = TV.Value
                                                ConPt2 = factor * ConPt2
                                            End If
                                        Next
                                    End If

                                Catch ex As System.Exception
                                    LogAndPrint(ex)
                                End Try
                                ' ConfigNo 0 marks that the geometry came from stored data, with
                                ' both normals set to Z. Width is forced to 0. Trapeze2Zoffset is
                                ' the height of ConPt above ConPt2, for example 2500 - 2000 = 500.
                                ConfigNo = 0
                                ConPtNormal = Vector3d.ZAxis
                                ConPt2Normal = Vector3d.ZAxis
                                Width = 0 * factor
                                Trapeze2Zoffset = ConPt.Z - ConPt2.Z
                                Return 0
                            End If
                        End If

                    End If

                    ' Markers use the raw OuterDiameter in drawing units. Example: a 100 diameter
                    ' gives end circles of radius 150, drawn in planes normal to the pipe axis,
                    ' plus a line along the pipe.
                    If PipeObj <> Nothing Then
                        ' Rohr immer eingefügt oder gefunden --> 3D-Gizmo plazieren,
                        ' da allen Konfigurationen gleich

                        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

                        ' Create the JIG object passing the pipe reference and
                        ' the center point.
                        ' gizmo on pipe start, end, and center point(s)

                        Dim pipeDirVecN As Vector3d
                        ' The circles only need a normal along the pipe, so the unnormalized
                        ' start-minus-end vector is enough here.
                        pipeDirVecN = PipeObj.StartPoint - PipeObj.EndPoint

                        Dim markerCircleStartPt As New Circle(PipeObj.StartPoint, pipeDirVecN, PipeObj.OuterDiameter * 1.5)
                        markerCircleStartPt.ColorIndex = 23
                        Dim markerCircleEndPt As New Circle(PipeObj.EndPoint, pipeDirVecN, PipeObj.OuterDiameter * 1.5)
                        markerCircleEndPt.ColorIndex = 25
                        Dim markerLine As New Line(PipeObj.StartPoint, PipeObj.EndPoint)
                        markerLine.ColorIndex = 24

                        ' Create the JIG object passing: 
                        ' pipeDirVecN = pipe direction vector (n)
                        '
                        ' End of Jig declaration
                        '=======================================================
                        ' For transient graphics, use markerObj such that jig can grab grips.
                        ' All modifications should be done on markerObj instead of markerBrk
                        TransientManager.CurrentTransientManager.AddTransient(markerCircleStartPt, TransientDrawingMode.DirectTopmost, 128, intColl)
                        ' Save the main entity so we can flush transient graphics later
                        m_mrkers.Add(markerCircleStartPt)

                        ' For transient graphics, use markerObj such that jig can grab grips.
                        ' All modifications should be done on markerObj instead of markerBrk
                        TransientManager.CurrentTransientManager.AddTransient(markerCircleEndPt, TransientDrawingMode.DirectTopmost, 128, intColl)
                        ' Save the main entity so we can flush transient graphics later
                        m_mrkers.Add(markerCircleEndPt)

                        ' For transient graphics, use markerObj such that jig can grab grips.
                        ' All modifications should be done on markerObj instead of markerBrk
                        TransientManager.CurrentTransientManager.AddTransient(markerLine, TransientDrawingMode.DirectTopmost, 128, intColl)
                        ' Save the main entity so we can flush transient graphics later
                        m_mrkers.Add(markerLine)

                    End If

' The label is also the target of the FRee keyword jump. In that case the jig receives a Nothing
' pipe id.
StartPipeCenterJig:
                    jig = New LiJig_PipeCenter(ConfigNo, acDoc, ed, acCurDb, acTrans, GlobObjects.SelectedPipeOid)
                    jigResult = jig.StartJig()

                    ' A jig result of -1 drops the pipe and repeats the loop, so the user is
                    ' prompted for a pipe again. Any other result leaves the loop, and only 0 lets
                    ' the command continue.
                    If jigResult = -1 Then
                        GlobObjects.SelectedPipeOid = Nothing
                    Else
                        Exit Do
                    End If
                Loop While True

                ' Aborting here also undoes anything the jig may have added through acTrans before
                ' the command returns -3.
                If Not jigResult = 0 Then
                    ed.WriteMessage(String.Format(My.Resources.Resources.X0CommandSupAborted2X0, vbCrLf))
                    acTrans.Abort()
                    Return -3
                End If

                ' The jig decides the final ConfigNo, and that value, not the requested one,
                ' selects the config branch below.
                PipeCenterPt = jig.PipeCenterPoint
                SupportOrientation = jig.SupportOrientation
                ConfigNo = jig.ConfigNo

                ' get pipe diameter already captured in JIG

                Dim matrix As Matrix3d = jig.RotationMatrix

                ' Free jig object and get pipe diameter
                jig = Nothing
                Dim lPipeDia As Double
                ' A diameter of 0 means no pipe was read (free placement). 300 is then used as a
                ' working diameter for the config jigs only. PipeDiameter itself stays 0.
                If (PipeDiameter = 0) Then
                    lPipeDia = 300
                Else
                    lPipeDia = PipeDiameter
                End If

                ' For specific configs, start additional JIG operation to get ConPt
                If (ConfigNo = 1) Then
                    ' The last two arguments are derived from lPipeDia. For a 300 diameter they
                    ' are 350 and 10000.
                    Dim jig2 As LiJig_ConPointTopCenter = New LiJig_ConPointTopCenter(ConfigNo, PipeKind, acDoc, ed, acCurDb, acTrans, PipeCenterPt, SupportOrientation, lPipeDia, matrix, lPipeDia / 2 + 200, 10000)
                    If Not jig2.StartJig() Then
                        ed.WriteMessage(String.Format(My.Resources.Resources.X0CommandSupAborted3X0, vbCrLf))
                        acTrans.Abort()
                        Return -4
                    End If
                    ConPt = jig2.TopCenterPoint
                    jig2 = Nothing
                ElseIf (ConfigNo = 2) Then
                    ' For a 300 diameter the last two arguments are 200 and 1150.
                    Dim jig2 As LiJig_ConPointBottomCenter = New LiJig_ConPointBottomCenter(ConfigNo, PipeKind, acDoc, ed, acCurDb, acTrans, PipeCenterPt, SupportOrientation, lPipeDia, matrix, lPipeDia / 2 + 50, lPipeDia / 2 + 1000)
                    If Not jig2.StartJig() Then
                        ed.WriteMessage($"{vbCrLf}{My.Resources.Resources.CommandSupAborted3}{vbCrLf}")
                        acTrans.Abort()
                        Return -4
                    End If
                    ConPt = jig2.BottomCenterPoint
                    jig2 = Nothing
                ElseIf (ConfigNo = 3) Then
                    ' Same jig type as config 2 with larger values. For a 300 diameter they are
                    ' 400 and 2150.
                    Dim jig2 As LiJig_ConPointBottomCenter = New LiJig_ConPointBottomCenter(ConfigNo, PipeKind, acDoc, ed, acCurDb, acTrans, PipeCenterPt, SupportOrientation, lPipeDia, matrix, lPipeDia / 2 + 50 + 200, lPipeDia / 2 + 2000)
                    If Not jig2.StartJig() Then
                        ed.WriteMessage($"{vbCrLf}{My.Resources.Resources.CommandSupAborted3}{vbCrLf}")
                        acTrans.Abort()
                        Return -4
                    End If
                    ConPt = jig2.BottomCenterPoint
                    jig2 = Nothing
                ElseIf (ConfigNo = 4) Then
                    Dim supportEdim As Double
                    ' Config 4 needs two picks. The first yields ConPt1, Width and SupportEdim,
                    ' and these feed the second jig.
                    Dim jig2 = New LiJig_ConPoint1_Conf4(ConfigNo, PipeKind, acDoc, ed, acCurDb, acTrans, PipeCenterPt, SupportOrientation, lPipeDia, matrix, 1.1 * lPipeDia / 2, 1400, lPipeDia / 2, 10000)
                    If Not jig2.StartJig() Then
                        ed.WriteMessage($"{vbCrLf}{My.Resources.Resources.CommandSupAborted3}{vbCrLf}")
                        acTrans.Abort()
                        Return -4
                    End If
                    ConPt = jig2.ConPoint1
                    Width = jig2.Width
                    supportEdim = jig2.SupportEdim
                    jig2 = Nothing
                    ' The second jig gets the first point, Width scaled by AcadUnits2MM, and the
                    ' supportEdim from the first jig. It returns ConPt2.
                    Dim jig3 As LiJig_ConPoint2_Conf4 = New LiJig_ConPoint2_Conf4(ConfigNo, PipeKind, acDoc, ed, acCurDb, acTrans, PipeCenterPt, ConPt, SupportOrientation, lPipeDia, matrix, Width * AcadUnits2MM(acCurDb), lPipeDia / 2, 10000, supportEdim)
                    If Not jig3.StartJig() Then
                        ed.WriteMessage($"{vbCrLf}{My.Resources.Resources.CommandSupAborted3}{vbCrLf}")
                        acTrans.Abort()
                        Return -4
                    End If
                    ConPt2 = jig3.ConPoint2
                    jig3 = Nothing
                    ' Width can come back signed from the first jig. Only its magnitude is
                    ' returned to the caller.
                    Width = Math.Abs(Width)
                ElseIf (ConfigNo = 5) Then
                    ' Config 5 picks the trapeze edge point first. It sets ConPt2 and Width, and
                    ' its height above the pipe center seeds the top-center jig.
                    Dim jig2 As LiJig_TrapezeEdgePoint_Conf5 = New LiJig_TrapezeEdgePoint_Conf5(ConfigNo, PipeKind, acDoc, ed, acCurDb, acTrans, PipeCenterPt, SupportOrientation, lPipeDia, matrix, 1.1 * lPipeDia / 2, 1400, lPipeDia / 2 + 100, 9000)
                    If Not jig2.StartJig() Then
                        ed.WriteMessage($"{vbCrLf}{My.Resources.Resources.CommandSupAborted3}{vbCrLf}")
                        acTrans.Abort()
                        Return -4
                    End If
                    ConPt2 = jig2.TrapezeEdgePoint
                    Width = jig2.Width
                    jig2 = Nothing
                    ' Example: pipe center Z 1000 and edge point Z 1800 give 800. This value goes
                    ' to the next jig both unscaled and scaled by AcadUnits2MM.
                    Trapeze2Zoffset = ConPt2.Z - PipeCenterPt.Z

                    Dim jig3 As LiJig_ConPointTopCenter_Conf5 = New LiJig_ConPointTopCenter_Conf5(ConfigNo, PipeKind, acDoc, ed, acCurDb, acTrans, PipeCenterPt, SupportOrientation, lPipeDia, matrix, Trapeze2Zoffset, Width, Trapeze2Zoffset * AcadUnits2MM(acCurDb), 10000)
                    If Not jig3.StartJig() Then
                        ed.WriteMessage($"{vbCrLf}{My.Resources.Resources.CommandSupAborted3}{vbCrLf}")
                        acTrans.Abort()
                        Return -4
                    End If
                    ConPt = jig3.TopCenterPoint
                    jig3 = Nothing
                End If

                'Set the point in mm
                Dim Abwicklungsfaktor As Double = AcadUnits2MM(acCurDb)
                ' Points and Width are scaled here. PipeDiameter was already scaled when the pipe
                ' was read, so it is not scaled again.
                PipeCenterPt = PipeCenterPt * Abwicklungsfaktor
                ConPt = ConPt * Abwicklungsfaktor
                ConPt2 = ConPt2 * Abwicklungsfaktor
                PipeDiameter = PipeDiameter
                Width = Width * Abwicklungsfaktor
                ' Recomputed from the scaled points, this overwrites any earlier value, including
                ' the one set in config 5. Example: ConPt Z 3000 and ConPt2 Z 1800 give 1200.
                Trapeze2Zoffset = ConPt.Z - ConPt2.Z
                LogAndPrint($"Selected type of support  : {SuppType}")
                LogAndPrint($"Pipe Center Point         : ({Math.Round(PipeCenterPt.X, 3)}; {Math.Round(PipeCenterPt.Y, 3)}; {Math.Round(PipeCenterPt.Z, 3)})")
                LogAndPrint($"Building Connection Point : ({Math.Round(ConPt.X, 3)}; {Math.Round(ConPt.Y, 3)}; {Math.Round(ConPt.Z, 3)})")
                LogAndPrint($"2. Point : ({Math.Round(ConPt2.X, 3)}; {Math.Round(ConPt2.Y, 3)}; {Math.Round(ConPt2.Z, 3)})")
                LogAndPrint($"Pipe kind                 : {PipeKind}")
                LogAndPrint($"Pipe diameter             : {Math.Round(PipeDiameter, 3)}")
                LogAndPrint($"Width                     : {Math.Round(Width, 3)}")
                LogAndPrint($"2. Trapeze Z offset       : {Math.Round(Trapeze2Zoffset, 3)}")

                ' Committing keeps whatever the jigs added through acTrans. Every earlier failure
                ' path aborts instead.
                acTrans.Commit()

            End Using 'transaction

            ' Return the point selected
            Return 0
        Catch ex As System.Exception
            ' Any exception not caught inside is printed in full to the command line and reported
            ' as -100.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage($"{vbCrLf}{ex.ToString()}{vbCrLf}")
            Return -100
        Finally
            ' Runs on every exit, including the early returns, so the pipe markers never outlive
            ' the command.
            ClearMarkers()
        End Try

    End Function

    ''' <summary>
    ''' Creates or reuses a UCS named DralavikPipeSupportHelpUCS with its origin at the pipe start
    ''' and X along the pipe. It makes that UCS current in the active viewport and commits in its
    ''' own transaction.
    ''' </summary>
    Public Shared Sub SetPipeSupportUCS(pipe As Autodesk.ProcessPower.PnP3dObjects.Pipe)
        Dim acdoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acdoc.Database

        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Open the UCS table for read
            Dim acUCSTbl As UcsTable
            acUCSTbl = acTrans.GetObject(acCurDb.UcsTableId, OpenMode.ForRead)
            Dim sUCSTblRec As String
            Dim acUCSTblRec As UcsTableRecord
            sUCSTblRec = "DralavikPipeSupportHelpUCS"

            ' Check to see if the UCS is already in the UCS table
            If Not acUCSTbl.Has(sUCSTblRec) Then
                acUCSTblRec = New UcsTableRecord
                acUCSTblRec.Name = sUCSTblRec

                ' Upgrade the UCS table for write
                acUCSTbl.UpgradeOpen()

                ' Add the new UCS table record and set its properties
                acUCSTbl.Add(acUCSTblRec)
                acTrans.AddNewlyCreatedDBObject(acUCSTblRec, True)

            Else
                ' Open the UCS table record for write
                acUCSTblRec = acTrans.GetObject(acUCSTbl.Item(sUCSTblRec), OpenMode.ForWrite)
            End If

            acUCSTblRec.Origin = pipe.StartPoint
            acUCSTblRec.XAxis = (pipe.EndPoint - pipe.StartPoint).GetNormal()
            ' For a vertical pipe, Y is X cross world X. For X = (0,0,1) that gives (0,1,0), and
            ' for (0,0,-1) it gives (0,-1,0).
            If (acUCSTblRec.XAxis.IsParallelTo(Vector3d.ZAxis)) Then
                acUCSTblRec.YAxis = acUCSTblRec.XAxis.CrossProduct(Vector3d.XAxis)
            Else
                ' Otherwise Y is world Z with its component along X removed, then normalized.
                ' Example: X = (0.707,0,0.707) gives (0,0,1) - (0.5,0,0.5) = (-0.5,0,0.5),
                ' normalized to (-0.707,0,0.707), so Y points as far upward as a
                ' pipe-perpendicular axis can.
                acUCSTblRec.YAxis = (Vector3d.ZAxis - acUCSTblRec.XAxis * acUCSTblRec.XAxis.DotProduct(Vector3d.ZAxis)).GetNormal()
            End If

            'Before it was acView.TargetDisplacement and acView.ViewDirection
            Dim acViewportTblRec As ViewportTableRecord
            ' The viewport record is opened for write because its icon flags and UCS are changed.
            ' UpdateTiledViewportsFromDatabase then pushes those changes to the screen.
            acViewportTblRec = acTrans.GetObject(acdoc.Editor.ActiveViewportId, OpenMode.ForWrite)

            ' Display UCS Icon at UCS Origin
            acViewportTblRec.IconAtOrigin = True
            acViewportTblRec.IconEnabled = True

            ' Set the UCS current
            acViewportTblRec.SetUcs(acUCSTblRec.ObjectId)
            acdoc.Editor.UpdateTiledViewportsFromDatabase()

            Dim acCurUCSTblRec As UcsTableRecord

            acCurUCSTblRec = acTrans.GetObject(acViewportTblRec.UcsName, OpenMode.ForRead)

            ' Save the changes
            acTrans.Commit()
        End Using 'acTrans Transaction


    End Sub

    ''' <summary>
    ''' The DRALAVIK test comes first, so such a support is not reported by the more general Support
    ''' test.
    ''' </summary>
    Private Shared Sub PrintInfos4Oid(ByVal oid As ObjectId)
        ' Writes a one-line classification of the id to the command line. GetInfo uses it only for
        ' diagnostics of preselected and picked objects.
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        If oid.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(SupportClasses.DRALAVIK_Support))) Then
            ed.WriteMessage($"{vbCrLf}Object is a DRALAVIK support !!!!!!!!")
            Return
        End If
        If oid.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(Autodesk.ProcessPower.PnP3dObjects.Support))) Then
            ed.WriteMessage($"{vbCrLf}Object is only a Plant3D support !!!!!!!!")
            Return
        End If
        If oid.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(Autodesk.ProcessPower.PnP3dObjects.Pipe))) Then
            ed.WriteMessage($"{vbCrLf}Object is a pipe !!!!!!!!")
            Return
        End If
        ed.WriteMessage($"{vbCrLf}Object is NOT a pipe or a support!")
    End Sub

    ''' <summary>
    ''' Walks the markers from last to first. Each is removed from the transient manager before it
    ''' is disposed, so no disposed entity remains registered. The list is then cleared for the next
    ''' command.
    ''' </summary>
    Private Shared Sub ClearMarkers()
        ' Clear the transient graphics
        For i As Integer = (m_mrkers.Count - 1) To 0 Step -1
            TransientManager.CurrentTransientManager.EraseTransient(m_mrkers.Item(i), intColl)
            m_mrkers.Item(i).Dispose()
        Next
        m_mrkers.Clear()
    End Sub

    ''' <summary>
    ''' Works inside the caller's transaction and never commits, so the caller decides whether the
    ''' "New_UCS" record and the viewport change are kept. Any exception is logged and not rethrown.
    ''' </summary>
    Public Shared Sub NewUCS(PipeCenterPt As Point3d, PipeDirection As Vector3d, acDoc As Document, acCurDb As Database, acTrans As Transaction, ed As Editor)

        Try
            ' Kontorolle ob UCS Tabelle
            Dim acUCSTbl As UcsTable
            acUCSTbl = acTrans.GetObject(acCurDb.UcsTableId, OpenMode.ForRead)

            Dim sUCSTblRec As String
            Dim acUCSTblRec As UcsTableRecord
            'New_UCS ist der name der UCS der neuangelegt werden soll. --------------
            sUCSTblRec = "New_UCS"

            ' Neu angelegte UCS achsen Definieren
            If Not acUCSTbl.Has(sUCSTblRec) Then
                acUCSTblRec = New UcsTableRecord
                acUCSTblRec.Name = sUCSTblRec
                acUCSTbl.UpgradeOpen()

                acUCSTbl.Add(acUCSTblRec)
                acTrans.AddNewlyCreatedDBObject(acUCSTblRec, True)
            Else
                acUCSTblRec = acTrans.GetObject(acUCSTbl.Item(sUCSTblRec), OpenMode.ForWrite)
            End If

            '3D-Punkt in den Ursprung verschieben und ausrichten
            acUCSTblRec.Origin = PipeCenterPt
            ' Y is fixed to world Z, so PipeDirection is expected to be a horizontal vector
            ' perpendicular to it. The origin is the pipe center, not the pipe start as in
            ' SetPipeSupportUCS.
            acUCSTblRec.XAxis = PipeDirection
            acUCSTblRec.YAxis = Vector3d.ZAxis

            'Nach der Neupositonierung muss das fenster wieder arritiert werden
            Dim viewportTableID As ObjectId = acDoc.Editor.ActiveViewportId
            Dim acVpTblRec As ViewportTableRecord
            acVpTblRec = acTrans.GetObject(viewportTableID, OpenMode.ForWrite)

            'UCS Icon am Ursprung anzeigen
            acVpTblRec.IconAtOrigin = True
            acVpTblRec.IconEnabled = True

            ' Setting the UCS on the active viewport record and then updating the tiled viewports
            ' makes the new UCS visible immediately.
            acVpTblRec.SetUcs(acUCSTblRec.ObjectId)
            ed.UpdateTiledViewportsFromDatabase()

        Catch ex As System.Exception
            LogAndPrint(ex)
        End Try

    End Sub

End Class
