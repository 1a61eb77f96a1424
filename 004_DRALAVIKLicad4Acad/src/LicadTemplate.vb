' Three AutoCAD drag jigs gather the placement of a pipe support step by step, and each is derived
' from LiJig_Template. LiJig_PipeCenter lets the user drag the pipe center point, while keywords
' switch the configuration number, the horizontal or vertical pipe kind and the X or Y
' orientation. After StartJig, the caller reads the center point, orientation vector, rotation
' matrix, configuration and kind through properties. Those values are then passed into the
' constructor of LiJig_ConPointTopCenter or LiJig_ConPointTopCenter_Conf5. These let the user drag
' a height above the pipe center, reject heights outside the scaled Min_Z..Max_Z band, and store
' the top center point and m_SupportEdim. In every jig, StartJig repeats Editor.Drag while the
' result is a keyword, and Sampler updates the base-class fields during each drag.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Math
Imports DRALAVIK.Globalisation.basMessagebox

''' <summary>
''' This class is used to define a new jig object.
''' Following interfaces are used to initialize the object with values and return the values:
'''    1.) Public property to initialise the jig object before running
'''    2.) Public function <nameOfThisJigObject>.Startjig() to run the jig.
'''    3.) Public property to get the values after running the jig object
''' </summary>
Public Class LiJig_PipeCenter
    Inherits LiJig_Template
    ''' <summary>
    ''' Holds "X" or "Y" once set and decides which orientation keyword is offered; when a pipe
    ''' ObjectId is passed, it stays Nothing until a keyword sets it.
    ''' </summary>
    Private m_PipeOri As String
    ''' <summary>
    ''' A null ObjectId means a free center point; a non-null id hides the pipe-kind keyword and,
    ''' for horizontal pipes, the orientation keyword too.
    ''' </summary>
    Private m_PipeOid As ObjectId = Nothing
    Private m_HintAlreadyShown As Boolean = False
    'Constructor
    Public Sub New(ConfigNo As Integer,
                   ActiveDoc As Document, ActiveEditor As Editor, ActiveDb As Database, ActiveTrans As Transaction,
                   PipeOid As ObjectId)
        ' The base receives "H" as the pipe kind; without a pipe ObjectId the constructor also
        ' sets "H" explicitly together with an X orientation.
        MyBase.New(ConfigNo, "H", ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)
        m_PipeOid = PipeOid
        If m_PipeOid = Nothing Then
            m_PipeKind = "H"
            m_SupportOri = Vector3d.XAxis
            m_PipeOri = "X"
        End If
        m_JigMessage = My.Resources.Resources.SelectThePipeCenterPointOrientationInXOrYA
        ' Builds jigOpt so it exists before the first drag; Sampler rebuilds it again on every
        ' call.
        CreateJigOptKeywords()
    End Sub

    ''' <summary>
    ''' Replaced by CreateJigOptKeywords on every Sampler call, so the Add methods below always
    ''' write into a fresh keyword list.
    ''' </summary>
    Dim jigOpt As JigPromptPointOptions
    ''' <summary>
    ''' Offers every configuration except the current one, and 1 to 3 only for horizontal pipes;
    ''' e.g. ConfigNo 2 on a horizontal pipe offers 1, 3, 4, 5, while on a vertical pipe it offers 4
    ''' and 5.
    ''' </summary>
    Public Sub AddJigOptKeywords4ConfigNo()
        If m_PipeKind = "H" Then
            If m_ConfigNo <> 1 Then jigOpt.Keywords.Add("1")
            If m_ConfigNo <> 2 Then jigOpt.Keywords.Add("2")
            If m_ConfigNo <> 3 Then jigOpt.Keywords.Add("3")
        End If
        If m_ConfigNo <> 4 Then jigOpt.Keywords.Add("4")
        If m_ConfigNo <> 5 Then jigOpt.Keywords.Add("5")
    End Sub
    ''' <summary>
    ''' Only a free jig may toggle the kind, and the keyword shown is always the opposite of the
    ''' current kind.
    ''' </summary>
    Public Sub AddJigOptKeywords4PipeKind()
        If m_PipeOid = Nothing Then
            If m_PipeKind = "H" Then
                jigOpt.Keywords.Add("Vertical")
            Else
                jigOpt.Keywords.Add("Horizontal")
            End If
        End If
    End Sub
    Public Sub AddJigOptKeywords4PipeOri()
        ' Orientation may change on a free jig or on any vertical pipe; if m_PipeOri is still
        ' Nothing, VB compares it as an empty string, the test fails and "X" is offered.
        If m_PipeOid = Nothing Or m_PipeKind = "V" Then
            If m_PipeOri = "X" Then
                jigOpt.Keywords.Add("Y")
            Else
                jigOpt.Keywords.Add("X")
            End If
        End If
    End Sub
    Public Sub AddJigOptKeywords4OnPipeOrFree()
    End Sub
    Public Sub CreateJigOptKeywords()
        ' A new options object clears the keywords of the previous state, so toggling kind or
        ' orientation never leaves duplicate keywords.
        jigOpt = New JigPromptPointOptions()

        jigOpt.Message = vbCrLf & m_JigMessage
        jigOpt.UserInputControls =
                           UserInputControls.Accept3dCoordinates
        ' The call order fixes the keyword order on the prompt: kind, then orientation, then
        ' configuration numbers.
        AddJigOptKeywords4OnPipeOrFree()
        AddJigOptKeywords4PipeKind()
        AddJigOptKeywords4PipeOri()
        AddJigOptKeywords4ConfigNo()
    End Sub

    'Point monitor
    Protected Sub MyPointMonitorEventHandler(
                ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        ' Copies each computed cursor point into m_PipeCenterPoint, the same field Sampler writes,
        ' so PipeCenterPoint follows the cursor.
        If e.Context.PointComputed Then
            m_PipeCenterPoint = e.Context.ComputedPoint
        End If
    End Sub

    Public ReadOnly Property PipeCenterPoint() As Point3d
        Get
            Return m_PipeCenterPoint
        End Get
    End Property

    ''' <summary>
    ''' Support orientation is always in the direction of the building direction of the part before
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property SupportOrientation() As Vector3d
        Get
            Return m_SupportOri
        End Get
    End Property

    Public ReadOnly Property ConfigNo() As Integer
        Get
            Return m_ConfigNo
        End Get
    End Property

    Public ReadOnly Property PipeKind() As String
        Get
            Return m_PipeKind
        End Get
    End Property

    Public ReadOnly Property RotationMatrix As Matrix3d
        Get
            Return m_RotMat
        End Get
    End Property
    ''' <summary>
    ''' Returns 0 when a point was accepted, -1 when a keyword starting with P ended the loop, 1
    ''' when the drag ended with neither point nor keyword (e.g. cancel), -99 on an error inside the
    ''' loop and -2 if an exception still escapes; the monitor handler lives only for the drag and
    ''' is detached in Finally.
    ''' </summary>
    Public Function StartJig() As Integer
        ' Set the event
        AddHandler m_ed.PointMonitor, AddressOf MyPointMonitorEventHandler


        Try
            Return StartJig_internal()
        Catch ex As Exception
            LogAndPrint(ex)
            Return -2
        Finally
            ' Remove the event
            RemoveHandler m_ed.PointMonitor, AddressOf MyPointMonitorEventHandler
        End Try
    End Function
    Private Function StartJig_internal() As Integer
        Try
            ' Starts at 1, so a cancelled or failed drag, which leaves the loop without OK or
            ' keyword, returns 1.
            Dim resConfig As Integer = 1
            Dim pdo As PromptPointResult
            Dim status As Integer
            Dim keyword As String = ""
            Do
                ' Each Drag call runs Sampler repeatedly; when a keyword ends it, Sampler has
                ' already applied the keyword and the loop starts a new drag with the updated
                ' keyword list.
                pdo = m_ed.Drag(Me)
                status = pdo.Status
                If status = PromptStatus.Keyword Then
                    keyword = pdo.StringResult
                    ' Only the first letter is tested, case-insensitively, so any keyword
                    ' beginning with P stops the loop with -1.
                    If keyword.Length > 0 Then
                        If keyword.ToUpper.Chars(0) = "P" Then _
                          resConfig = -1
                    End If
                End If
                If status = PromptStatus.OK Then
                    ' Configurations 1 to 3 are refused for vertical pipes. The point is not
                    ' stored and resConfig keeps its earlier value.
                    If m_ConfigNo >= 1 And m_ConfigNo <= 3 And m_PipeKind = "V" Then
                        m_ed.WriteMessage(String.Format(My.Resources.Resources.VerticalPipeSupportWithConfigNoX0NotPossib, m_ConfigNo.ToString()) & vbCrLf)
                        ' -5005 is PromptStatus.Keyword, so the loop runs the drag again and the
                        ' user picks anew (another kind or configuration).
                        status = -5005
                        keyword = ""
                    Else
                        ' The accepted point goes to m_EnteredPoint; status OK then ends the loop
                        ' and 0 is returned.
                        m_EnteredPoint = pdo.Value
                        resConfig = 0
                    End If
                End If
            Loop While status = PromptStatus.Keyword And Not resConfig = -1

            Return resConfig
        Catch ex As Exception
            LogAndPrint(ex)
            Return -99
        End Try
    End Function

    ' Acquire the point:
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Try
            ' Holds the center before this sample, so an unmoved cursor can be reported as
            ' NoChange.
            Dim dBefo As Point3d = m_PipeCenterPoint
            Dim pdo As PromptPointResult
            'over here, we shall get real pipe dia?
            CreateJigOptKeywords()
            pdo = prompts.AcquirePoint(jigOpt)

            If pdo.Status = PromptStatus.Keyword Then
                'Set the ConfigNo
                If pdo.StringResult = "1" Or pdo.StringResult = "2" _
                    Or pdo.StringResult = "3" Or pdo.StringResult = "4" _
                    Or pdo.StringResult = "5" Then
                    ' Numeric keywords are matched exactly, so the string converts straight into
                    ' the configuration number.
                    m_ConfigNo = CInt(pdo.StringResult)

                ElseIf pdo.StringResult = "X" Then
                    m_PipeOri = "X"
                    m_SupportOri = New Vector3d(1, 0, 0)
                    ' X resets the rotation to identity, so the preview is drawn unrotated.
                    m_RotMat = Matrix3d.Identity

                ElseIf pdo.StringResult = "Y" Then
                    m_PipeOri = "Y"
                    Dim newYvec As New Vector3d(0, 1, 0)
                    m_SupportOri = Vector3d.YAxis
                    'Save the Matrix, because it's impossible to rebuild the display will rotation
                    'Therefore it must be save by the lijig object.
                    m_RotMat = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
                                                    Point3d.Origin, newYvec, Vector3d.ZAxis.CrossProduct(newYvec), Vector3d.ZAxis)
                ElseIf pdo.StringResult.ToUpper.Chars(0) = "V" Then
                    ' Kind and mode keywords are matched on their first letter only,
                    ' case-insensitively, so "Vertical" and "Horizontal" select V and H.
                    m_PipeKind = "V"
                ElseIf pdo.StringResult.ToUpper.Chars(0) = "H" Then
                    m_PipeKind = "H"
                ElseIf pdo.StringResult.ToUpper.Chars(0) = "F" Then
                    ' Clearing the pipe ObjectId switches the jig to free mode, so the next
                    ' rebuild offers the kind and orientation keywords again.
                    m_PipeOid = Nothing
                    m_JigMessage = My.Resources.Resources.SelectThePipeCenterPointOrientationInXOrYA

                ElseIf pdo.StringResult.ToUpper.Chars(0) = "P" Then
                    m_JigMessage = My.Resources.Resources.SelectThePipeCenterPointOrientationOfClamp
                End If
                ' OK after a keyword lets the preview redraw with the changed state.
                Return SamplerStatus.OK

            ElseIf pdo.Status = PromptStatus.OK Then
                ' Returns NoChange when the point has not moved the center, which avoids a
                ' redraw. A typed point counts like a picked one.
                m_PipeCenterPoint = pdo.Value
                If dBefo = m_PipeCenterPoint Then Return SamplerStatus.NoChange
                Return SamplerStatus.OK
            Else
                ' Any other status, such as cancel or an error from AcquirePoint, cancels the
                ' whole drag.
                Return SamplerStatus.Cancel
            End If
        Catch ex As Exception
            LogAndPrint(ex)
            Return SamplerStatus.Cancel
        End Try
    End Function
End Class

''' <summary>
'''  For upper support trapezes, rotation point on topside of trapeze will be needed.
''' </summary>
Public Class LiJig_ConPointTopCenter
    Inherits LiJig_Template

    'local variables and properties
    Protected Friend jigOpt As JigPromptPointOptions
    Private m_PipeDiameter As Double     'the m_scaleFactor_MM2AcadUnits scale factor will be applied
    Private m_TopCenterPoint As Point3d


    Private m_Min_Z As Double
    ''' <summary>
    ''' Lower and upper bound for the height of the top point above the pipe center, already
    ''' converted by the constructor.
    ''' </summary>
    Private m_Max_Z As Double
    'Constructor 
    Public Sub New(ConfigNo As Integer, PipeKind As String,
                   ActiveDoc As Document, ActiveEditor As Editor, ActiveDb As Database, ActiveTrans As Transaction,
                   PipeCenterPt As Point3d, SupportOrientation As Vector3d,  'Vector3d is used as type for m_SupportOri 
                   _PipeDiameter As Double, RotMat As Matrix3d,
                   Min_Z As Double, Max_Z As Double)
        MyBase.New(ConfigNo, PipeKind, ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)
        ' The bounds are multiplied by m_scaleFactor_MM2AcadUnits; e.g. Min_Z 200 with a factor of
        ' 0.001 gives 0.2, and with a factor of 1 it stays 200.
        m_Min_Z = Min_Z * m_scaleFactor_MM2AcadUnits
        m_Max_Z = Max_Z * m_scaleFactor_MM2AcadUnits

        m_JigMessage = My.Resources.Resources.SelectTheBuildingConnectionPointOrientatio1
        jigOpt = New JigPromptPointOptions(vbCrLf & m_JigMessage)
        jigOpt.UserInputControls =
                                                         UserInputControls.Accept3dCoordinates
        ' X and Y only change m_BuildDir, so this fixed keyword list needs no rebuilding in
        ' Sampler.
        jigOpt.Keywords.Add("X")
        jigOpt.Keywords.Add("Y")

        m_PipeDiameter = _PipeDiameter
        m_PipeKind = PipeKind
        m_RotMat = RotMat
        ' The build direction starts along X until the user picks the Y keyword.
        m_BuildDir = Vector3d.XAxis
        m_SupportOri = SupportOrientation
        ' The pipe center from the first jig is the reference for every height computed below.
        m_PipeCenterPoint = PipeCenterPt
    End Sub

    ''' <summary>
    ''' No return type is declared, so the result is an Object holding a Boolean: True once a point
    ''' is accepted, False on cancel or error. The loop repeats Drag after each X or Y keyword, and
    ''' the monitor handler is removed in Finally.
    ''' </summary>
    Public Function StartJig()
        ' Set the event
        AddHandler m_ed.PointMonitor, AddressOf MyPointMonitorEventHandler

        ' Here you should run the drag session/jig,
        Try
            Dim b_returnVal As Boolean = False
            Dim pdo As PromptPointResult
            Do
                pdo = m_ed.Drag(Me)
                ' Check the prompt result status
                If pdo.Status = PromptStatus.OK Then
                    m_EnteredPoint = pdo.Value
                    b_returnVal = True
                End If

            Loop While pdo.Status = PromptStatus.Keyword

            Return b_returnVal
        Catch ex As Exception
            LogAndPrint(ex)
            Return False
        Finally
            ' Remove the event
            RemoveHandler m_ed.PointMonitor, AddressOf MyPointMonitorEventHandler
        End Try
    End Function

    Public ReadOnly Property TopCenterPoint() As Point3d
        Get
            Return m_TopCenterPoint
        End Get
    End Property

    ' Monitor the jig events
    Protected Sub MyPointMonitorEventHandler(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        ' ---ComputedPoint ---
        If e.Context.PointComputed Then
            ' Get the computed point
            'Do the input-point tranformation error-free to get the railing hight.
            lastpt = e.Context.ComputedPoint
            Try
                ' cp1 completes a right-handed frame whose X axis is the support orientation and
                ' whose Z axis is world Z.
                Dim cp1 As Vector3d = Vector3d.ZAxis.CrossProduct(m_SupportOri)
                ' The matrix moves that frame, placed at the pipe center, onto the world origin
                ' and axes, so a transformed point gives its position relative to the pipe center;
                ' e.g. center Z 1000 and cursor Z 1250 give a height of 250.
                Dim newicsMat As Matrix3d = Matrix3d.AlignCoordinateSystem(
                                 m_PipeCenterPoint,
                                 m_SupportOri, cp1, Vector3d.ZAxis,
                                 Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
                Dim tempPoint = lastpt.TransformBy(newicsMat)
                Dim delta As Double = tempPoint.Z

                ' With a factor of 1 the height is rounded and shown without decimals, otherwise
                ' with three; e.g. 152.6 shows as 153 and 0.1526 as 0.153.
                Dim format As String = "F0"
                If m_scaleFactor_MM2AcadUnits = 1 Then
                    delta = Math.Round(delta)
                Else
                    format = "F3"
                End If

                e.AppendToolTipText(String.Format("Support information: Height = {0}", delta.ToString(format)))

            Catch ex As Exception
                LogAndPrint(ex)
            End Try
        End If
    End Sub

    'Point sampler
    Dim SamplerCallCounter As Integer = 0

    ''' <summary>
    ''' Written both by the point monitor and by Sampler, so dBefo holds whichever of them ran last.
    ''' </summary>
    Dim lastpt As Point3d = Point3d.Origin
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Try
            Dim pdo As PromptPointResult
            SamplerCallCounter += 1
            Dim dBefo As Point3d = lastpt

            pdo = prompts.AcquirePoint(jigOpt)
            If pdo.Status = PromptStatus.Keyword Then
                If pdo.StringResult = "X" Then
                    m_BuildDir = Vector3d.XAxis
                ElseIf pdo.StringResult = "Y" Then
                    m_BuildDir = Vector3d.YAxis
                End If
                Return SamplerStatus.OK
            ElseIf pdo.Status = PromptStatus.OK Then
                lastpt = pdo.Value
                ' Moves under 0.001 drawing units count as no move and do not redraw the preview.
                If (dBefo - lastpt).Length < 0.001 Then
                    Return SamplerStatus.NoChange
                End If

                'check, if the building point is on the available area.
                Try
                    ' The height equals the tooltip value because both frames share world Z; with
                    ' bounds 100..500 and center Z 1000, a cursor at Z 1300 gives 300 and is
                    ' taken, while one at Z 1600 gives 600 and is rejected.
                    Dim ldiff = lastpt.Z - m_PipeCenterPoint.Z
                    If m_Min_Z > ldiff Or ldiff > m_Max_Z Then
                        ' NoChange keeps the last valid top point in the preview; lastpt has
                        ' already moved, so the next comparison starts from the rejected position.
                        Return SamplerStatus.NoChange
                    End If
                Catch ex As Exception
                    LogAndPrint(ex)
                    Return SamplerStatus.Cancel
                End Try

                ' The top point keeps the pipe center's X and Y, so only the cursor height counts.
                m_TopCenterPoint = New Point3d(m_PipeCenterPoint.X, m_PipeCenterPoint.Y, lastpt.Z)
                ' The vertical distance to the pipe center, e.g. 300 in the example above.
                m_SupportEdim = m_TopCenterPoint.Z - m_PipeCenterPoint.Z
                Return SamplerStatus.OK
            Else
                Return SamplerStatus.Cancel
            End If
        Catch ex As Exception
            LogAndPrint(ex)
            Return SamplerStatus.Cancel
        End Try
    End Function
End Class

''' <summary>
'''  This is not a useful step, because the Z between the bottom of the lower trapeze steel to the supported object will be blind.
'''  At this time, next jig will be applied to let the user enter the needed value and check the min and max available value.
''' </summary>
Public Class LiJig_ConPointTopCenter_Conf5
    Inherits LiJig_Template

    'local variables and properties
    Protected Friend jigOpt As JigPromptPointOptions
    Private m_PipeDiameter As Double     'the m_scaleFactor_MM2AcadUnits scale factor will be applied
    Private m_TopCenterPoint As Point3d


    ''' <summary>
    ''' Same height band as in LiJig_ConPointTopCenter, already converted by the constructor.
    ''' </summary>
    Private m_Min_Z As Double
    Private m_Max_Z As Double


    '2 trapeze, from conf5
    'Constructor 
    Public Sub New(ConfigNo As Integer, PipeKind As String,
                   ActiveDoc As Document, ActiveEditor As Editor, ActiveDb As Database, ActiveTrans As Transaction,
                   PipeCenterPt As Point3d, SupportOrientation As Vector3d,  'Vector3d is used as type for m_SupportOri 
                   _PipeDiameter As Double, RotMat As Matrix3d, TrapezeZoffset As Double, Width As Double,
                   Min_Z As Double, Max_Z As Double)
        MyBase.New(ConfigNo, PipeKind, ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)
        ' Scaled the same way as in LiJig_ConPointTopCenter.
        m_Min_Z = Min_Z * m_scaleFactor_MM2AcadUnits
        m_Max_Z = Max_Z * m_scaleFactor_MM2AcadUnits

        m_JigMessage = My.Resources.Resources.SelectTheBuildingConnectionPointOrientatio2
        jigOpt = New JigPromptPointOptions(vbCrLf & m_JigMessage)
        jigOpt.UserInputControls =
                                                         UserInputControls.Accept3dCoordinates
        jigOpt.Keywords.Add("X")
        jigOpt.Keywords.Add("Y")

        m_PipeDiameter = _PipeDiameter
        m_PipeKind = PipeKind
        m_RotMat = RotMat
        m_BuildDir = Vector3d.XAxis
        m_SupportOri = SupportOrientation
        m_PipeCenterPoint = PipeCenterPt
        m_Trapeze2zOffset = TrapezeZoffset
    End Sub

    ''' <summary>
    ''' Same loop as in LiJig_ConPointTopCenter: True for an accepted point, False otherwise,
    ''' repeating the drag after each X or Y keyword.
    ''' </summary>
    Public Function StartJig()

        ' Here you should run the drag session/jig,
        Try
            Dim b_returnVal As Boolean = False
            Dim pdo As PromptPointResult
            Do
                pdo = m_ed.Drag(Me)
                ' Check the prompt result status
                If pdo.Status = PromptStatus.OK Then
                    m_EnteredPoint = pdo.Value
                    b_returnVal = True
                End If

            Loop While pdo.Status = PromptStatus.Keyword

            Return b_returnVal
        Catch ex As Exception
            LogAndPrint(ex)
            Return False
        End Try
    End Function

    Public ReadOnly Property TopCenterPoint() As Point3d
        Get
            Return m_TopCenterPoint
        End Get
    End Property

    'Point sampler
    Dim SamplerCallCounter As Integer = 0

    Dim lastpt As Point3d = Point3d.Origin
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Try
            Dim realbuildpt As Point3d


            Dim currVp As ViewportTableRecord
            SamplerCallCounter += 1
            ' Logs every sample with its running count.
            LogAndPrint("LiJig_ConPoint.Sampler: call counter = " & SamplerCallCounter.ToString() & vbCrLf)


            Dim pdo As PromptPointResult
            pdo = prompts.AcquirePoint(jigOpt)
            If pdo.Status = PromptStatus.Keyword Then
                If pdo.StringResult = "X" Then
                    m_BuildDir = Vector3d.XAxis
                ElseIf pdo.StringResult = "Y" Then
                    m_BuildDir = Vector3d.YAxis
                End If
                Return SamplerStatus.OK
            ElseIf pdo.Status = PromptStatus.OK Then
                ' Compared before lastpt is updated, so a point within 0.001 of the previous one
                ' is skipped without touching lastpt.
                If (lastpt - pdo.Value).Length < 0.001 Then
                    'Check, if both points are identical
                    Return SamplerStatus.NoChange
                End If

                lastpt = pdo.Value

                Try
                    Dim vpid As ObjectId = m_ed.ActiveViewportId
                    ' The viewport record is read through the transaction on each sample, so the
                    ' UCS active at that moment is used.
                    currVp = CType(m_tr.GetObject(vpid, OpenMode.ForRead), ViewportTableRecord)


                    ' The matrix takes coordinates expressed in the active viewport UCS to world
                    ' coordinates; e.g. a UCS with origin at Z 500 and world-aligned axes turns
                    ' (x, y, 200) into world Z 700.
                    Dim tmp_transfMat As Matrix3d = Matrix3d.AlignCoordinateSystem(
                            Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
                            currVp.Ucs.Origin, currVp.Ucs.Xaxis, currVp.Ucs.Yaxis, currVp.Ucs.Zaxis)
                    realbuildpt = lastpt.TransformBy(tmp_transfMat)

                    Dim myZ = realbuildpt.Z - m_PipeCenterPoint.Z
                    ' Same band test as in the other jig, applied to the world height above the
                    ' pipe center.
                    If m_Min_Z > myZ Or myZ > m_Max_Z Then
                        Return SamplerStatus.NoChange
                    End If

                    currVp.Dispose() : currVp = Nothing
                    tmp_transfMat = Nothing
                Catch ex As Exception
                    LogAndPrint(ex)
                    Return SamplerStatus.Cancel
                End Try

                ' Only the transformed height comes from the cursor; X and Y stay at the pipe
                ' center.
                m_TopCenterPoint = New Point3d(m_PipeCenterPoint.X, m_PipeCenterPoint.Y, realbuildpt.Z)
                m_SupportEdim = m_TopCenterPoint.Z - m_PipeCenterPoint.Z
                Return SamplerStatus.OK
            Else
                Return SamplerStatus.Cancel
            End If
        Catch ex As Exception
            LogAndPrint(ex)
            Return SamplerStatus.Cancel
        End Try
    End Function
End Class
