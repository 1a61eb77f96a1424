' Runs an AutoCAD point jig that lets the user pick a trapeze support point around a pipe, and
' derives the trapeze width and offset from that point. Each cursor point is expressed in a
' support coordinate system centred on the pipe centre, with X along the support orientation and Z
' along world Z. In that system, twice the absolute Y gives the width and Z gives the offset. The
' constructor converts the millimetre limits and builds the prompt; StartJig attaches a tooltip
' handler, drags until the input ends and then detaches it. Sampler keeps the stored results, read
' back through the properties, inside the configured ranges.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Public Class LiJig_TrapezeEdgePoint_Conf5
    Inherits LiJig_Template
    Protected Friend jigOpt As JigPromptPointOptions
    Private m_PipeDiameter As Double

    Private m_TrapezeEdgePoint As Point3d
    Private m_Min_YOffset As Double
    Private m_Max_YOffset As Double
    Private m_Min_ZOffset As Double
    Private m_Max_ZOffset As Double

    Public Sub New(ConfigNo As Integer,
                   PipeKind As String,
                   ActiveDoc As Document,
                   ActiveEditor As Editor,
                   ActiveDb As Database,
                   ActiveTrans As Transaction,
                   PipeCenterPt As Point3d,
                   SupportOrientation As Vector3d,
                   _PipeDiameter As Double,
                   RotMat As Matrix3d,
                   Min_YOffset As Double, Max_YOffset As Double,
                   Min_ZOffset As Double, Max_ZOffset As Double)
        MyBase.New(ConfigNo, PipeKind, ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)
        ' The base constructor runs first because it supplies m_scaleFactor_MM2AcadUnits, which
        ' turns the millimetre limits into drawing units.
        m_Min_YOffset = Min_YOffset * m_scaleFactor_MM2AcadUnits
        m_Max_YOffset = Max_YOffset * m_scaleFactor_MM2AcadUnits
        m_Min_ZOffset = Min_ZOffset * m_scaleFactor_MM2AcadUnits
        m_Max_ZOffset = Max_ZOffset * m_scaleFactor_MM2AcadUnits
        ' Configuration 4 shows a different prompt message; every other ConfigNo uses the trapeze
        ' point prompt.
        If ConfigNo = 4 Then
            m_JigMessage = My.Resources.SelectFirstBuildingConnectionPointOrientat2
        Else
            m_JigMessage = My.Resources.SelectTrapezePoint2
        End If

        jigOpt = New JigPromptPointOptions()
        jigOpt.Message = vbCrLf & m_JigMessage
        jigOpt.UserInputControls = UserInputControls.Accept3dCoordinates

        m_PipeDiameter = _PipeDiameter
        m_PipeKind = PipeKind
        m_RotMat = RotMat
        ' The build direction starts as X; the keywords "X" and "Y" handled in Sampler switch it.
        m_BuildDir = Vector3d.XAxis
        m_SupportOri = SupportOrientation
        m_PipeCenterPoint = PipeCenterPt

    End Sub

    ''' <summary>
    ''' Returns True only when the drag ends with an accepted point, and False on cancel or on any
    ''' exception.
    ''' </summary>
    Public Function StartJig()
        Dim MyhandlerRun = New PointMonitorEventHandler(AddressOf MyPointMonitorEventHandler)
        AddHandler m_ed.PointMonitor, MyhandlerRun
        Try


            Dim pt As PromptPointResult
            Dim res As Boolean = False
            Do

                ' A keyword result restarts the drag, so the user can change the build direction
                ' without leaving the jig.
                pt = m_ed.Drag(Me)

                If pt.Status = PromptStatus.OK Then
                    m_EnteredPoint = pt.Value
                    res = True
                End If
            Loop While pt.Status = PromptStatus.Keyword
            Return res
        Catch ex As System.Exception
            LogAndPrint(ex)
            Return False
        Finally
            ' Detaching the handler in Finally ensures it is removed even when Drag throws.
            RemoveHandler m_ed.PointMonitor, MyhandlerRun
        End Try
    End Function

    ReadOnly Property ConPtDir As Vector3d
        Get
            Return m_BuildDir
        End Get
    End Property

    ReadOnly Property Width As Double
        Get
            Return m_width
        End Get
    End Property

    ReadOnly Property TrapezeEdgePoint As Point3d
        Get
            Return m_TrapezeEdgePoint
        End Get
    End Property

    Private lastpt As Point3d = Point3d.Origin
    ''' <summary>
    ''' Shares lastpt with Sampler, and builds the tooltip from the raw cursor position without
    ''' applying the min/max limits.
    ''' </summary>
    Protected Sub MyPointMonitorEventHandler(ByVal sender As [Object], ByVal e As PointMonitorEventArgs)
        If e.Context.PointComputed = True Then
            lastpt = e.Context.ComputedPoint

            Try
                ' The horizontal axis perpendicular to the support orientation becomes the local Y
                ' axis.
                Dim y_axis_of_SupportCsys = Vector3d.ZAxis.CrossProduct(m_SupportOri)
                ' Maps the support system onto the world axes, so a transformed world point yields
                ' local coordinates. For example, with the pipe centre at (100,0,0) and the
                ' orientation along X, the point (100,250,80) becomes (0,250,80): offset 80, width
                ' 500.
                Dim tmpMatrix = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, y_axis_of_SupportCsys, Vector3d.ZAxis,
                                                               Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
                Dim Trapeze2ConnectionPt = lastpt.TransformBy(tmpMatrix)
                Dim _Offset = Trapeze2ConnectionPt.Z
                Dim _Width = Math.Abs(Trapeze2ConnectionPt.Y) * 2
                Dim format As String = "F0"

                ' Drawings in millimetres show whole numbers; other unit scales show three
                ' decimals.
                If m_scaleFactor_MM2AcadUnits = 1 Then
                    _Offset = Math.Round(_Offset)
                    _Width = Math.Round(_Width)
                Else
                    format = "F3"
                End If

                e.AppendToolTipText(String.Format("Support information: Trapeze Offset = {0} / Width = {1}",
                                                  _Offset.ToString(format), _Width.ToString(format)))

            Catch ex As System.Exception
                LogAndPrint(ex)
            End Try

        End If
    End Sub

    Private SamplerCallCounter As Integer = 0
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Try
            LogAndPrint("LiJig_ConPoint.Sampler: call counter = " & SamplerCallCounter.ToString & vbCrLf)
            SamplerCallCounter += 1

            ' The previous point is kept so the movement since the last sample can be measured.
            Dim oldpt As Point3d = lastpt
            Dim ptleft As PromptPointResult = prompts.AcquirePoint(jigOpt)

            If ptleft.Status = PromptStatus.Keyword Then
                If ptleft.StringResult = "X" Then
                    m_BuildDir = Vector3d.XAxis
                ElseIf ptleft.StringResult = "Y" Then
                    m_BuildDir = Vector3d.YAxis
                End If
                Return SamplerStatus.OK
            ElseIf ptleft.Status = PromptStatus.OK Then
                ' The acquired point, typed or picked, replaces the PointMonitor handler's point.
                lastpt = ptleft.Value
                Dim coord As Vector3d = lastpt - oldpt

                ' Movements shorter than 0.001 drawing units report NoChange, so the jig is not
                ' redrawn.
                If (coord.Length < 0.001) Then
                    Return SamplerStatus.NoChange
                Else
                    Dim tmpMatrix As Matrix3d
                    Dim Trapeze2ConnectionPt As Point3d
                    Try
                        tmpMatrix = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, Vector3d.ZAxis.CrossProduct(m_SupportOri), Vector3d.ZAxis,
                                                                   Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
                        Trapeze2ConnectionPt = lastpt.TransformBy(tmpMatrix)

                        LogAndPrint("tmpPt1.Y = " & Math.Round(Trapeze2ConnectionPt.Y / m_scaleFactor_MM2AcadUnits).ToString)

                        tmpMatrix = Nothing
                    Catch ex As System.Exception
                        LogAndPrint(ex)
                        Return SamplerStatus.Cancel
                    End Try

                    Dim absy As Double = Math.Abs(Trapeze2ConnectionPt.Y)

                    ' A point is rejected only when both Y and Z fall outside their ranges. When
                    ' one is in range, that value updates and the other keeps its last accepted
                    ' value. For example, with Y limited to 100–400 and Z to 0–300, the point
                    ' (absy 500, Z 150) keeps the old width and sets the offset to 150.
                    If (m_Min_YOffset > absy Or absy > m_Max_YOffset) And
                        (m_Min_ZOffset > Trapeze2ConnectionPt.Z Or Trapeze2ConnectionPt.Z > m_Max_ZOffset) Then
                        Return SamplerStatus.NoChange
                    End If

                    If m_Min_YOffset <= absy And absy <= m_Max_YOffset Then
                        m_width = absy * 2.0#
                    End If
                    If m_Min_ZOffset <= Trapeze2ConnectionPt.Z And Trapeze2ConnectionPt.Z <= m_Max_ZOffset Then
                        m_Trapeze2zOffset = Trapeze2ConnectionPt.Z
                        ' The E dimension is the offset plus 500 mm, converted to drawing units.
                        m_SupportEdim = m_Trapeze2zOffset + 500.0# * m_scaleFactor_MM2AcadUnits
                    End If

                    ' Dropping X projects the point onto the support's cross-section plane through
                    ' the pipe centre; Y and Z stay unclamped here.
                    Trapeze2ConnectionPt = New Point3d(0.0#, Trapeze2ConnectionPt.Y, Trapeze2ConnectionPt.Z)

                    ' calculate m_TrapezeEdgePoint
                    Dim tmpMatrix2 = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
                                                               m_PipeCenterPoint, m_SupportOri, Vector3d.ZAxis.CrossProduct(m_SupportOri), Vector3d.ZAxis)
                    ' The reverse alignment carries the local point back into world coordinates.
                    m_TrapezeEdgePoint = Trapeze2ConnectionPt.TransformBy(tmpMatrix2)

                End If
            Else
                ' Any status other than a keyword or an accepted point, such as a cancel, leaves
                ' the jig unchanged.
                Return SamplerStatus.NoChange
            End If

            Return SamplerStatus.OK
        Catch ex As System.Exception
            LogAndPrint(ex)
            Return SamplerStatus.Cancel
        End Try
    End Function

End Class
