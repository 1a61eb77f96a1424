' Drags a support's lower connection point straight below a given pipe center point and shows the
' current height in a tooltip. The constructor converts the allowed height range from millimetres
' into drawing units and builds the point prompt with the X and Y keywords. StartJig hooks the
' editor's point monitor and then drags this jig until input other than a keyword arrives. While
' dragging, the monitor stores the cursor in lastpt and writes the tooltip. Sampler reads that
' field, keeps only points whose depth below the pipe center lies inside the range, and sets
' BottomCenterPoint and the base class's support dimension.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Public Class LiJig_ConPointBottomCenter
    Inherits LiJig_Template


    ''' <summary>
    ''' Prompt options reused by every Sampler call; X and Y are the only keywords, and they only
    ''' set the build direction.
    ''' </summary>
    Protected Friend jigOpt As JigPromptPointOptions
    Private m_BottomCenterPoint As Point3d
    Private m_HasBottomPoint As Boolean = False
    Private m_PipeDiameter As Double
    Private m_min_z As Double
    Private m_max_z As Double

    ''' <summary>
    ''' min_Z and max_Z arrive in millimetres and become drawing units through the base class scale
    ''' factor; with a factor of 1.0, min_Z 200 and max_Z 800, only points 200 to 800 units below
    ''' the pipe center are accepted. The build direction starts as X until a keyword changes it.
    ''' </summary>
    Sub New(ConfigNo As Integer, PipeKind As String, ActiveDoc As Document, ActiveEditor As Editor, ActiveDb As Database, ActiveTrans As Transaction, PipeCenterPt As Point3d, SupportOrientation As Vector3d, _PipeDiameter As Double, RotMat As Matrix3d, min_Z As Double, max_Z As Double) 'unit is mm
        MyBase.New(ConfigNo, PipeKind, ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)

        m_max_z = max_Z * m_scaleFactor_MM2AcadUnits
        m_min_z = min_Z * m_scaleFactor_MM2AcadUnits


        m_JigMessage = My.Resources.SelectTheBuildingConnectionPointOrientatio
        jigOpt = New JigPromptPointOptions
        jigOpt.Message = vbCrLf & m_JigMessage
        jigOpt.UserInputControls = UserInputControls.Accept3dCoordinates
        jigOpt.Keywords.Add("X")
        jigOpt.Keywords.Add("Y")

        m_PipeDiameter = _PipeDiameter
        m_PipeKind = PipeKind
        m_RotMat = RotMat
        m_BuildDir = Vector3d.XAxis
        m_SupportOri = SupportOrientation

        m_PipeCenterPoint = PipeCenterPt

    End Sub

    Public Function StartJig() As Object

        ' The handler is removed in Finally, so it is detached even when dragging throws.
        Dim tmPntMon = New PointMonitorEventHandler(AddressOf Me.MyPointMonitorEventHandler)
        AddHandler m_ed.PointMonitor, tmPntMon
        Try
            Dim loop_ As Boolean = False
            Dim userinput As PromptPointResult

            ' Keyword input only changes the build direction and drags again. The result is True
            ' only when the final status is OK and Sampler accepted at least one in-range point;
            ' an OK with every point out of range leaves m_HasBottomPoint False.
            Do
                userinput = m_ed.Drag(Me)
                If (userinput.Status = PromptStatus.OK) AndAlso m_HasBottomPoint Then
                    loop_ = True
                End If
            Loop While userinput.Status = PromptStatus.Keyword

            Return loop_
        Catch ex As System.Exception
            LogAndPrint(ex)
            Return False
        Finally
            RemoveHandler m_ed.PointMonitor, tmPntMon
        End Try
    End Function
    Public ReadOnly Property BottomCenterPoint As Point3d
        Get
            Return m_BottomCenterPoint
        End Get
    End Property
    Protected Sub MyPointMonitorEventHandler(sender As Object, e As PointMonitorEventArgs)
        If (e.Context.PointComputed) Then
            lastpt = e.Context.ComputedPoint
            Try
                ' Local support frame: origin at the pipe center, X along the support orientation,
                ' Y horizontal and perpendicular to it, Z up. Mapping it onto the world axes gives
                ' cursor coordinates relative to the pipe center, so p2.Z is cursor height minus
                ' center height, e.g. center Z 1000 and cursor Z 400 give -600.
                Dim tmpVec As Vector3d = Vector3d.ZAxis.CrossProduct(m_SupportOri)
                Dim Mat As Matrix3d = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, tmpVec, Vector3d.ZAxis,
                                                               Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
                Dim p2 As Point3d = lastpt.TransformBy(Mat) 'transform to local coordinate system of support
                Dim h As Double = p2.Z
                Dim format As String = "F0"
                ' With a scale factor of 1.0 the height is shown in whole units, otherwise with
                ' three decimals.
                If m_scaleFactor_MM2AcadUnits = 1.0 Then h = Math.Round(h) Else format = "F3"
                e.AppendToolTipText(String.Format("Support information: Height = {0}", h.ToString(format)))
            Catch ex As System.Exception
                LogAndPrint(ex)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' lastpt is shared: the point monitor writes it on each cursor move, and Sampler reads and
    ''' then overwrites it with the acquired point.
    ''' </summary>
    Dim SamplerCallCounter As Integer = 0
    Dim lastpt As Point3d = New Point3d()
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus

        Try
            SamplerCallCounter += 1 'counter for debug messages
            LogAndPrint("LiJig_ConPoint.Sampler: call counter = " & SamplerCallCounter.ToString & vbCrLf)

            ' lastpt is written by the point monitor, so the previous value is captured before
            ' AcquirePoint. An accepted point then takes jres.Value, so typed input counts.
            Dim prevLastpt As Point3d = lastpt

            Dim jres As PromptPointResult = prompts.AcquirePoint(jigOpt)
            If jres.Status = PromptStatus.Keyword Then

                If jres.StringResult = "X" Then
                    m_BuildDir = Vector3d.XAxis
                ElseIf jres.StringResult = "Y" Then
                    m_BuildDir = Vector3d.YAxis
                End If

                Return SamplerStatus.OK
            End If

            If (jres.Status = PromptStatus.OK) Then
                lastpt = jres.Value
                ' Moves under 0.001 drawing units count as no movement, so the jig skips a redraw.
                If (prevLastpt - lastpt).Length < 0.001 Then ' if there is no movement
                    Return SamplerStatus.NoChange
                End If

                Try
                    ' distance is how far the point lies below the pipe center; outside min..max
                    ' the result is NoChange and the last accepted bottom point stays. With factor
                    ' 1.0, range 200..800 and center Z 1000, cursor Z 500 gives 500 and is
                    ' accepted, while cursor Z 100 gives 900 and is ignored.
                    Dim distance As Double = m_PipeCenterPoint.Z - lastpt.Z

                    If m_min_z > distance Or m_max_z < distance Then
                        Return SamplerStatus.NoChange
                    End If
                Catch ex As System.Exception
                    LogAndPrint(ex)
                    Return SamplerStatus.Cancel
                End Try
                'LiRemeasure--------------------------------------------------------------
                m_BottomCenterPoint = New Point3d(m_PipeCenterPoint.X, m_PipeCenterPoint.Y, lastpt.Z)
                m_HasBottomPoint = True
                ' The bottom point keeps the pipe center's X and Y and takes only the cursor's Z,
                ' so the support dimension is the vertical gap, 500 in the example above.
                m_SupportEdim = m_PipeCenterPoint.Z - m_BottomCenterPoint.Z
                '-------------------------------------------------------------------------
                'end of:'LiRemeasure-------------------------------------------------------
                Return SamplerStatus.OK
            End If
            ' Any status other than Keyword or OK, such as a cancel, ends the drag.
            Return SamplerStatus.Cancel
        Catch ex As System.Exception
            LogAndPrint(ex)
            Return SamplerStatus.Cancel
        End Try

    End Function
End Class
