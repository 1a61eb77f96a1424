' Two point jigs let the user drag out the connection points of a pipe support in AutoCAD:
' LiJig_ConPoint1_Conf4 picks the first point, and LiJig_ConPoint2_Conf4 picks the second, given
' an already known first point, width and height in its constructor. Both run the same cycle:
' StartJig hooks the editor's PointMonitor for a live height and width tooltip, then Editor.Drag
' calls Sampler on each cursor move. Sampler maps the cursor into a local frame at the pipe center
' and checks the local offsets against millimetre limits scaled to drawing units. It then drops
' the local X and maps the point back to world coordinates to get the connection point. The first
' jig sets the width and the first height; the second mirrors the first point's local Y and takes
' only the cursor's height.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Jig for the first connection point; after StartJig the caller reads ConPoint1, Width and
''' ConPtDir, while the height stays in the inherited m_SupportEdim.
''' </summary>
Public Class LiJig_ConPoint1_Conf4
    Inherits LiJig_Template
    ''' <summary>
    ''' Prompt options shared by every Sampler call, set up once in the constructor with the message
    ''' and, for configuration 4, the X and Y keywords.
    ''' </summary>
    Protected Friend jigOpt As JigPromptPointOptions

    Private m_PipeDiameter As Double

    'Variable to catch the Support for poing 4 
    'Variable to catch the Support information for 
    'building direction and supportorientation

    Private m_ConPoint1 As Point3d


    ''' <summary>
    ''' Allowed range of the half width, meaning the absolute local Y distance from the pipe center,
    ''' in drawing units after the constructor's scaling.
    ''' </summary>
    Private m_Min_YOffset, m_Max_YOffset As Double
    ''' <summary>
    ''' Allowed range of the local Z height relative to the pipe center, in drawing units.
    ''' </summary>
    Private m_Min_ZOffset, m_Max_ZOffset As Double

    Private SamplerCallCounter As Integer = 0
    Private lastpt As Point3d = Point3d.Origin
    ''' <summary>
    ''' Last sample that passed the move test; Sampler ignores moves under 0.001 units from it, and
    ''' starting at the origin means a first sample exactly at the origin is ignored.
    ''' </summary>
    Private m_PrevSampledPt As Point3d = Point3d.Origin

    Sub New(ByVal ConfigNo As Integer, ByVal PipeKind As String, ByVal ActiveDoc As Document, _
            ByVal ActiveEditor As Editor, ByVal ActiveDb As Database, _
            ByVal ActiveTrans As Transaction, _
            ByVal PipeCenterPt As Point3d, _
            ByVal SupportOrientation As Vector3d, ByVal _PipeDiameter As Double, ByVal RotMat As Matrix3d, _
            ByVal Min_YOffset As Double, ByVal Max_YOffset As Double, _
            ByVal Min_ZOffset As Double, ByVal Max_ZOffset As Double)
        MyBase.New(ConfigNo, PipeKind, ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)

        ' Base class handles common properties
        m_Min_YOffset = Min_YOffset * m_scaleFactor_MM2AcadUnits
        ' The Y and Z limits arrive in millimetres and are scaled to drawing units here and on the
        ' neighbouring lines, so later comparisons with local coordinates match; with a factor of
        ' 0.001 a limit of 500 becomes 0.5.
        m_Max_YOffset = Max_YOffset * m_scaleFactor_MM2AcadUnits
        m_Min_ZOffset = Min_ZOffset * m_scaleFactor_MM2AcadUnits
        m_Max_ZOffset = Max_ZOffset * m_scaleFactor_MM2AcadUnits

        ' Configuration 4 prompts for a building connection point with a direction choice; any
        ' other configuration prompts for a trapeze point without keywords.
        If ConfigNo = 4 Then
            m_JigMessage = My.Resources.SelectFirstBuildingConnectionPointOrientat
        Else
            m_JigMessage = My.Resources.SelectTrapezePoint
        End If

        jigOpt = New JigPromptPointOptions(vbCrLf + m_JigMessage)
        jigOpt.Message = vbCrLf + m_JigMessage
        ' The UserInputControls are set to accept 3D coordinates
        jigOpt.UserInputControls = _
                    UserInputControls.Accept3dCoordinates
        ' The X and Y keywords let the user switch the build direction during the drag; Sampler
        ' records the choice and StartJig starts a new drag after each one.
        If ConfigNo = 4 Then
            jigOpt.Keywords.Add("X")
            jigOpt.Keywords.Add("Y")
        End If

        m_PipeDiameter = _PipeDiameter
        m_PipeKind = PipeKind
        ' Initialize our dynamic data
        ' set  transformation matrix (rotation matrix)
        m_RotMat = RotMat

        'building direction and supportorientation
        m_BuildDir = Vector3d.XAxis
        m_SupportOri = SupportOrientation
        m_PipeCenterPoint = PipeCenterPt

    End Sub


    ''' <summary>
    ''' Drags until a point is accepted or the prompt ends otherwise; returns True, boxed as Object,
    ''' only when a point was accepted, and False on cancel, any other status or an exception. The
    ''' handler is removed in Finally so it does not outlive the jig, even after an error.
    ''' </summary>
    Public Function StartJig() As Object
        Dim acctPointMonitorHandler As New PointMonitorEventHandler(AddressOf MyPointMonitorEventHandler)
        AddHandler m_ed.PointMonitor, acctPointMonitorHandler
        Try
            Dim ptres As PromptPointResult
            Dim exitLoop As Boolean = False
            Do
                ' Drag calls Sampler repeatedly; a keyword status ends this Drag and the loop
                ' starts another with the new build direction in place.
                ptres = DirectCast(m_ed.Drag(Me), PromptPointResult)
                If ptres.Status = PromptStatus.OK Then
                    ' Store the first point
                    m_EnteredPoint = ptres.Value
                    exitLoop = True
                End If
            Loop While ptres.Status = PromptStatus.Keyword
            Return exitLoop
        Catch ex As System.Exception
            GlobalFunctions.LogAndPrint(ex)
            Return False
        Finally
            RemoveHandler m_ed.PointMonitor, acctPointMonitorHandler
        End Try
    End Function

    ''' <summary>
    ''' Build direction chosen by keyword: world X by default or after X, and the support
    ''' orientation after Y.
    ''' </summary>
    Public ReadOnly Property ConPtDir() As Vector3d
        Get
            Return m_BuildDir
        End Get
    End Property

    ''' <summary>
    ''' Twice the signed local Y of the last sample whose half width was in range, so it is negative
    ''' when that point lay on the negative local Y side.
    ''' </summary>
    Public ReadOnly Property Width() As Double
        Get
            Return m_width
        End Get
    End Property


    Public ReadOnly Property ConPoint1() As Point3d
        Get
            Return m_ConPoint1
        End Get
    End Property

    ''' <summary>
    ''' Adds a live tooltip with the height and full width the cursor would give. It uses the same
    ''' local frame as Sampler but checks no limits, so it can show values that Sampler rejects.
    ''' </summary>
    Protected Sub MyPointMonitorEventHandler(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        'Get the selected Point
        If e.Context.PointComputed Then
            lastpt = e.Context.ComputedPoint
            Try
                ' Create a tooltip that displays the height and the
                ' width of the support
                Dim localOrientation As Vector3d = Vector3d.ZAxis.CrossProduct(m_SupportOri)
                ' Maps world points into the local frame: the pipe center is the origin, the
                ' support orientation is X, world Z crossed with it is Y, and world Z is Z.
                ' Example: with the orientation along world X, local Y is world Y, so a cursor 30
                ' along Y and 120 up from the center shows height 120 and width 60.
                Dim Mxf As Matrix3d = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, _
                                                                     localOrientation, Vector3d.ZAxis, _
                                                                     Point3d.Origin, Vector3d.XAxis, _
                                                                     Vector3d.YAxis, Vector3d.ZAxis)
                Dim p1LocSys As Point3d = lastpt.TransformBy(Mxf)
                Dim SupportHeight As Double = p1LocSys.Z
                Dim SupportWidth As Double = Math.Abs(p1LocSys.Y) * 2.0
                Dim tipStr As String = "F0"
                ' When the scale factor is exactly 1, values are rounded and shown without
                ' decimals; otherwise three decimals are shown.
                If m_scaleFactor_MM2AcadUnits = 1.0 Then
                    SupportHeight = Math.Round(SupportHeight)
                    SupportWidth = Math.Round(SupportWidth)
                Else
                    tipStr = "F3"
                End If
                e.AppendToolTipText(String.Format("Support information: Height = {0} / Width = {1}", _
                        SupportHeight.ToString(tipStr), SupportWidth.ToString(tipStr)))

            Catch ex As System.Exception
                ' Errors are only logged, so a failing tooltip does not interrupt the drag.
                GlobalFunctions.LogAndPrint(ex)
            End Try
        End If
    End Sub

    ' This is the callback for AcquirePoint() - doesn't modify the database,
    ' but makes updates based on the new input value
    Protected Overrides Function Sampler( _
                    ByVal prompts As JigPrompts) As SamplerStatus
        ' Each call either records a keyword, ignores the sample, or accepts it and recomputes
        ' m_ConPoint1 from the cursor; any exception cancels the jig.
        Try
            Dim pt2 As Point3d = Point3d.Origin
            ' Increment the calculation counter
            SamplerCallCounter += 1
            ' Print a message
            GlobalFunctions.LogAndPrint("LiJig_ConPoint.Sampler: call counter = " & SamplerCallCounter.ToString & vbCrLf)
            ' Comparing against the last sample that passed, not the last raw one, lets small
            ' drifts add up until they exceed 0.001.
            pt2 = m_PrevSampledPt

            Dim prompt_res As PromptPointResult
            prompt_res = prompts.AcquirePoint(jigOpt)
            ' A keyword only changes m_BuildDir, and NoChange keeps the current preview; note that
            ' Y selects the support orientation here, not world Y.
            If prompt_res.Status = PromptStatus.Keyword Then
                If prompt_res.StringResult = "X" Then
                    m_BuildDir = Vector3d.XAxis
                ElseIf prompt_res.StringResult = "Y" Then
                    m_BuildDir = m_SupportOri
                End If
                Return SamplerStatus.NoChange
            Else
                If prompt_res.Status = PromptStatus.OK Then
                    ' Check if the new point has changed
                    Dim diff As Vector3d = prompt_res.Value - pt2
                    ' And has moved appreciably...
                    ' (we may need to ignore small movements here)

                    If diff.Length < 0.001 Then
                        Return SamplerStatus.NoChange
                    End If
                    ' The sample is remembered before the range check, so a rejected point still
                    ' becomes the reference for the next move test.
                    m_PrevSampledPt = prompt_res.Value
                    lastpt = prompt_res.Value

                    ' Set the appropriate Value to Property value
                    Dim p1LocSys As Point3d

                    Try
                        Dim localOrientation As Vector3d = Vector3d.ZAxis.CrossProduct(m_SupportOri)
                        Dim Mxf As Matrix3d = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, _
                                                                             localOrientation, Vector3d.ZAxis, _
                                                                             Point3d.Origin, Vector3d.XAxis, _
                                                                             Vector3d.YAxis, Vector3d.ZAxis)
                        p1LocSys = lastpt.TransformBy(Mxf)


                        ' Logs the cursor and its local coordinates, divided back into millimetres
                        ' and rounded, for tracing.
                        GlobalFunctions.LogAndPrint("--------------------------------------------------------------------------------------------------------------------------------------------------")
                        GlobalFunctions.LogAndPrint(String.Format("lastpt  (x: {0} / Y: {1} / Z: {2} ) = ", _
                                                    Math.Round(lastpt.X / m_scaleFactor_MM2AcadUnits).ToString, _
                                                    Math.Round(lastpt.Y / m_scaleFactor_MM2AcadUnits).ToString, _
                                                    Math.Round(lastpt.Z / m_scaleFactor_MM2AcadUnits).ToString))

                        GlobalFunctions.LogAndPrint(String.Format("ptLocal (x: {0} / Y: {1} / Z: {2} ) = ", _
                                                    Math.Round(p1LocSys.X / m_scaleFactor_MM2AcadUnits).ToString, _
                                                    Math.Round(p1LocSys.Y / m_scaleFactor_MM2AcadUnits).ToString, _
                                                    Math.Round(p1LocSys.Z / m_scaleFactor_MM2AcadUnits).ToString))

                        Mxf = Nothing

                    Catch ex As System.Exception
                        GlobalFunctions.LogAndPrint(ex)
                        ' A transform failure cancels the whole jig rather than skipping one
                        ' sample.
                        Return SamplerStatus.Cancel
                    End Try

                    ' Half width is the distance from the pipe center line, so both sides of the
                    ' support use the same limits.
                    Dim my_y_offset As Double = Math.Abs(p1LocSys.Y)
                    ' A sample is rejected only when both the half width and the height are out of
                    ' range; otherwise only the in-range value is stored. Example with Y limits
                    ' 50..500 and Z limits 0..1000: a cursor at local Y 30 and Z 120 keeps the old
                    ' width, sets the height to 120, and the point still follows Y 30.
                    If (m_Min_YOffset > my_y_offset Or my_y_offset > m_Max_YOffset) And _
                       (m_Min_ZOffset > p1LocSys.Z Or p1LocSys.Z > m_Max_ZOffset) Then
                        Return SamplerStatus.NoChange
                    End If
                    If m_Min_YOffset <= my_y_offset And my_y_offset <= m_Max_YOffset Then
                        ' The signed Y is used here, so the stored width carries the side of the
                        ' cursor.
                        m_width = p1LocSys.Y * 2
                    End If
                    If m_Min_ZOffset <= p1LocSys.Z And p1LocSys.Z <= m_Max_ZOffset Then
                        m_SupportEdim = p1LocSys.Z
                    End If

                    ' Set the X coordinate to zero
                    p1LocSys = New Point3d(0, p1LocSys.Y, p1LocSys.Z)
                    ' Dropping local X projects the point onto the plane through the pipe center
                    ' normal to the support orientation, and this inverse alignment maps it back
                    ' to world; in the earlier example the result is the pipe center plus (0, 30,
                    ' 120).
                    Dim localOrientation2 As Vector3d = Vector3d.ZAxis.CrossProduct(m_SupportOri)
                    Dim Mxf2 As Matrix3d = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, _
                                                                 Vector3d.YAxis, Vector3d.ZAxis, _
                                                                 m_PipeCenterPoint, m_SupportOri, _
                                                                 localOrientation2, Vector3d.ZAxis)
                    m_ConPoint1 = p1LocSys.TransformBy(Mxf2)
                    Return SamplerStatus.OK
                Else
                    ' Results that are neither OK nor a keyword leave the preview unchanged; Drag
                    ' reports their status to StartJig.
                    Return SamplerStatus.NoChange
                End If
            End If

        Catch ex As System.Exception
            GlobalFunctions.LogAndPrint(ex)
            Return SamplerStatus.Cancel
        End Try

    End Function

End Class

''' <summary>
''' Jig for the second connection point: the first point, width and first height are fixed in
''' advance, and the user only chooses the second height, with the result placed opposite the first
''' point across the support's center plane.
''' </summary>
Public Class LiJig_ConPoint2_Conf4
    Inherits LiJig_Template
    Protected Friend jigOpt As JigPromptPointOptions

    Private m_PipeDiameter As Double

    ' Variables to hold the support values:for 
    Private m_ConPoint2 As Point3d

    ' Min and Max Z Offset
    Private m_Min_ZOffset, m_Max_ZOffset As Double

    ' As the Con Point 1 is allready known (first point of the position)
    Private m_ConPt1 As Point3d

    Private SamplerCallCounter As Integer = 0
    Private lastpt As Point3d = Point3d.Origin
    ''' <summary>
    ''' Last sample that passed the 0.001 move test, starting at the origin as in the first jig.
    ''' </summary>
    Private m_PrevSampledPt As Point3d = Point3d.Origin

    ' Constructor
    Sub New(ByVal ConfigNo As Integer, ByVal PipeKind As String, ByVal ActiveDoc As Document, _
            ByVal ActiveEditor As Editor, ByVal ActiveDb As Database, _
            ByVal ActiveTrans As Transaction, _
            ByVal PipeCenterPt As Point3d, ByVal ConPt1 As Point3d, _
            ByVal SupportOrientation As Vector3d, ByVal _PipeDiameter As Double, ByVal RotMat As Matrix3d, _
            ByVal Width As Double, _
            ByVal Min_ZOffset As Double, ByVal Max_ZOffset As Double, ByVal SupportEdim1 As Double)
        MyBase.New(ConfigNo, PipeKind, ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)

        ' Base class handles common properties
        m_SupportEdim = SupportEdim1 * m_scaleFactor_MM2AcadUnits
        ' Width, first height and Z limits arrive in millimetres and are scaled to drawing units;
        ' the width and first height feed the tooltip, while the Z limits gate Sampler.
        m_Min_ZOffset = Min_ZOffset * m_scaleFactor_MM2AcadUnits
        m_Max_ZOffset = Max_ZOffset * m_scaleFactor_MM2AcadUnits
        m_width = Width * m_scaleFactor_MM2AcadUnits


        ' Configuration 4 prompts for the second building connection point with keywords; other
        ' configurations prompt for a trapeze point.
        If ConfigNo = 4 Then
            m_JigMessage = My.Resources.SelectSecondBuildingConnectionPoint
        Else
            m_JigMessage = My.Resources.SelectTrapezePoint1
        End If
        'now for the Jig
        jigOpt = New JigPromptPointOptions
        ' Unlike the first jig, the message is set only through the Message property.
        jigOpt.Message = vbCrLf + m_JigMessage
        ' The UserInputControls are set to accept 3D coordinates
        jigOpt.UserInputControls = _
                    UserInputControls.Accept3dCoordinates


        If ConfigNo = 4 Then
            jigOpt.Keywords.Add("X")
            jigOpt.Keywords.Add("Y")
        End If

        m_PipeDiameter = _PipeDiameter
        m_PipeKind = PipeKind
        ' Initialize our dynamic data
        ' set  transformation matrix (rotation matrix)
        m_RotMat = RotMat

        'building direction and supportorientation
        m_BuildDir = Vector3d.XAxis
        m_SupportOri = SupportOrientation
        m_PipeCenterPoint = PipeCenterPt
        ' The first point is transformed in every Sampler call to get the local Y that the second
        ' point mirrors.
        m_ConPt1 = ConPt1 'correct beause is alredy known

    End Sub

    ' running of Jig
    Public Function StartJig() As Object
        ' The part of adding the Point Monitor  - fixed adding of the Keywords 
        Dim acctPointMonitorHandler As New PointMonitorEventHandler(AddressOf MyPointMonitorEventHandler)
        ' Same drag loop as the first jig: a keyword result restarts Drag, and True is returned
        ' only for an accepted point.
        AddHandler m_ed.PointMonitor, acctPointMonitorHandler
        Try
            Dim ptres As PromptPointResult
            Dim exitLoop As Boolean = False
            Do
                ptres = DirectCast(m_ed.Drag(Me), PromptPointResult)
                If ptres.Status = PromptStatus.OK Then
                    ' Store the point
                    m_EnteredPoint = ptres.Value
                    exitLoop = True
                End If
            Loop While ptres.Status = PromptStatus.Keyword
            Return exitLoop
        Catch ex As System.Exception
            GlobalFunctions.LogAndPrint(ex)
            Return False
        Finally
            RemoveHandler m_ed.PointMonitor, acctPointMonitorHandler
        End Try
    End Function

    ' Returns Vector which shows in wich direction the second Connection Point is located.
    Public ReadOnly Property ConPtDir() As Vector3d
        Get
            ' Build direction after the keywords: world X by default or after X, and world Y after
            ' Y, unlike the first jig, which uses the support orientation for Y.
            Return m_BuildDir
        End Get
    End Property


    ' Returns the second Connection Point! 
    Public ReadOnly Property ConPoint2() As Point3d
        Get
            Return m_ConPoint2
        End Get
    End Property

    ''' <summary>
    ''' Tooltip shows the cursor's local height as Height 2 beside the stored width and first
    ''' height, formatted as in the first jig.
    ''' </summary>
    Protected Sub MyPointMonitorEventHandler(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        'Get the selected Point
        If e.Context.PointComputed Then
            lastpt = e.Context.ComputedPoint
            Try
                ' Create a tooltip that displays both heights and the
                ' width of the support
                Dim localOrientation As Vector3d = Vector3d.ZAxis.CrossProduct(m_SupportOri)
                ' Same world-to-local frame as Sampler: pipe center as origin, support orientation
                ' as X, world Z crossed with it as Y.
                Dim Mxf As Matrix3d = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, _
                                                                     localOrientation, Vector3d.ZAxis, _
                                                                     Point3d.Origin, Vector3d.XAxis, _
                                                                     Vector3d.YAxis, Vector3d.ZAxis)
                Dim p1LocSys As Point3d = lastpt.TransformBy(Mxf)
                Dim SupportHeight1 As Double = m_SupportEdim
                Dim SupportHeight2 As Double = p1LocSys.Z
                Dim SupportWidth As Double = m_width
                Dim tipStr As String = "F0"

                If m_scaleFactor_MM2AcadUnits = 1.0 Then
                    SupportHeight1 = Math.Round(SupportHeight1)
                    SupportHeight2 = Math.Round(SupportHeight2)
                    SupportWidth = Math.Round(SupportWidth)
                Else
                    tipStr = "F3"
                End If

                e.AppendToolTipText(String.Format( _
                        "Support information: Height 2 = {0} / Width = {1} / Height 1 = {2}", _
                        SupportHeight2.ToString(tipStr), _
                        SupportWidth.ToString(tipStr), _
                        SupportHeight1.ToString(tipStr)))

            Catch ex As System.Exception
                GlobalFunctions.LogAndPrint(ex)
            End Try
        End If
    End Sub

    ' This is the callback for AcquirePoint() - doesn't modify the database,
    ' but makes updates based on the new input value
    Protected Overrides Function Sampler( _
                    ByVal prompts As JigPrompts) As SamplerStatus
        ' Same keyword, move-threshold and exception handling as the first jig's Sampler, but only
        ' the local height is checked, and the point's Y comes from the first connection point.
        Try
            Dim pt2 As Point3d = Point3d.Origin
            ' Increment the calculation counter
            SamplerCallCounter += 1
            ' Print a message
            GlobalFunctions.LogAndPrint("LiJig_ConPoint.Sampler: call counter = " & SamplerCallCounter.ToString & vbCrLf)
            pt2 = m_PrevSampledPt

            Dim prompt_res As PromptPointResult
            prompt_res = prompts.AcquirePoint(jigOpt)
            If prompt_res.Status = PromptStatus.Keyword Then
                If prompt_res.StringResult = "X" Then
                    m_BuildDir = Vector3d.XAxis
                ElseIf prompt_res.StringResult = "Y" Then
                    m_BuildDir = Vector3d.YAxis
                End If
                Return SamplerStatus.NoChange
            Else
                ' The entered point is taken from every non-keyword result before its status is
                ' checked.
                m_EnteredPoint = prompt_res.Value

                If prompt_res.Status = PromptStatus.OK Then

                    ' Check if the new point has changed
                    Dim diff As Vector3d = prompt_res.Value - pt2

                    ' And has moved appreciably...
                    ' (we may need to ignore small movements here)

                    If diff.Length < 0.001 Then
                        Return SamplerStatus.NoChange
                    End If

                    ' Set the appropriate Value to Property value
                    m_PrevSampledPt = prompt_res.Value
                    ' Remembered before the height check, so a rejected sample still becomes the
                    ' reference for the next move test.
                    lastpt = prompt_res.Value
                    Dim p2LocSys As Point3d
                    Dim p1LocSys As Point3d

                    Try
                        Dim Mxf As Matrix3d = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, _
                                                                         Vector3d.ZAxis.CrossProduct(m_SupportOri), Vector3d.ZAxis, _
                                                                         Point3d.Origin, Vector3d.XAxis, _
                                                                         Vector3d.YAxis, Vector3d.ZAxis)
                        p2LocSys = lastpt.TransformBy(Mxf)
                        ' The first point goes through the same transform to get its local Y.
                        p1LocSys = m_ConPt1.TransformBy(Mxf)
                        Mxf = Nothing

                    Catch ex As System.Exception
                        GlobalFunctions.LogAndPrint(ex)
                        Return SamplerStatus.Cancel
                    End Try


                    ' A height outside the Z range keeps the previous preview; the width is not
                    ' checked here.
                    If m_Min_ZOffset > p2LocSys.Z Or p2LocSys.Z > m_Max_ZOffset Then
                        Return SamplerStatus.NoChange
                    End If

                    ' The second height is the cursor's local Z, for example 200 for a cursor 200
                    ' units above the pipe center.
                    m_SupportEdim2 = p2LocSys.Z

                    ' Set the X coordinate to zero and mirror the Y coordinate of the first point
                    p2LocSys = New Point3d(0, -m_width / 2, p2LocSys.Z)
                    If p2LocSys.Y = 0 Then p2LocSys = New Point3d(p2LocSys.X, 1, p2LocSys.Z)
                    ' Zero local X, the negated local Y of the first point and the cursor's height
                    ' mirror the first point across the support's center plane; a first point at
                    ' local Y 30 with the cursor at local Z 200 gives (0, -30, 200).
                    p2LocSys = New Point3d(0, -p1LocSys.Y, p2LocSys.Z)

                    ' Maps the local point back to world coordinates with the inverse of the
                    ' alignment used above.
                    Dim Mxf2 As Matrix3d = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, _
                                                                 Vector3d.YAxis, Vector3d.ZAxis, _
                                                                 m_PipeCenterPoint, m_SupportOri, _
                                                                 Vector3d.ZAxis.CrossProduct(m_SupportOri), Vector3d.ZAxis)
                    m_ConPoint2 = p2LocSys.TransformBy(Mxf2)

                    Return SamplerStatus.OK

                Else
                    ' Non-OK results leave the preview unchanged, and Drag reports them to
                    ' StartJig.
                    Return SamplerStatus.NoChange
                End If
            End If

        Catch ex As System.Exception
            GlobalFunctions.LogAndPrint(ex)
            Return SamplerStatus.Cancel
        End Try

    End Function

End Class
