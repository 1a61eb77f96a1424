' A drag jig lets the user pick the point where a support meets the building below the pipe
' centre. StartJig attaches a point-monitor handler that shows a height tooltip, then calls
' Editor.Drag on this object again each time the X or Y keyword switches the build direction.
' Sampler accepts a cursor point only when its drop below the pipe centre lies within the minimum
' and maximum limits, and then moves it onto the vertical line through the pipe centre. lastpt is
' shared between the monitor and Sampler, and BottomCenterPoint returns the last accepted point.
Imports System.Windows.Forms
Imports System.Drawing
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Exception = System.Exception
Imports Dralavik.Log

Public Class LiJig_ConPointBottomCenter
    Inherits LiJig_Template

    ''' <summary>
    ''' Built once in the constructor and reused on every Sampler call.
    ''' </summary>
    Protected Friend jigOpt As JigPromptPointOptions
    Private m_BottomCenterPoint As Point3d
    Private m_PipeDiameter As Double
    Private m_min_z As Double
    Private m_max_z As Double

    ''' <summary>
    ''' Counts Sampler calls only so each call can be logged.
    ''' </summary>
    Private SamplerCallCounter As Integer = 0
    ''' <summary>
    ''' Set only when Sampler accepts an in-range point, so StartJig can report failure when the
    ''' user ends the drag without one.
    ''' </summary>
    Private m_HasBottomPoint As Boolean = False

    ''' <summary>
    ''' Written both by the point monitor (live cursor) and by Sampler (acquired value), so it
    ''' always holds the most recent point either one saw.
    ''' </summary>
    Dim lastpt As Point3d = Nothing

    Public Sub New(ConfigNo As Integer, PipeKind As String, ActiveDoc As Document, ActiveEditor As Editor, ActiveDb As Database, ActiveTrans As Transaction,
                   PipeCenterPt As Point3d, SupportOrientation As Vector3d, _PipeDiameter As Double, RotMat As Matrix3d, min_Z As Double, max_Z As Double)
        MyBase.New(ConfigNo, PipeKind, ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)

        ' The limits arrive in millimetres and are compared with drawing coordinates, so they are
        ' scaled here. With the scale factor at 1, GetInfo's config 2 limits for a 300 diameter
        ' stay 200 and 1150.
        Me.m_max_z = max_Z * m_scaleFactor_MM2AcadUnits
        Me.m_min_z = min_Z * m_scaleFactor_MM2AcadUnits

        Me.m_JigMessage = My.Resources.SelectTheBuildingConnectionPointOrientatio
        jigOpt = New JigPromptPointOptions()
        jigOpt.Message = vbCrLf & Me.m_JigMessage
        ' Allows typed 3D coordinates as well as picked points.
        jigOpt.UserInputControls = UserInputControls.Accept3dCoordinates
        ' The keywords choose which world axis m_BuildDir follows. No other keywords are
        ' registered.
        jigOpt.Keywords.Add("X")
        jigOpt.Keywords.Add("Y")

        Me.m_PipeDiameter = _PipeDiameter
        Me.m_PipeKind = PipeKind
        Me.m_RotMat = RotMat
        ' The build direction starts on world X until the user types Y.
        Me.m_BuildDir = Vector3d.XAxis
        Me.m_SupportOri = SupportOrientation
        Me.m_PipeCenterPoint = PipeCenterPt
    End Sub

    Public Function StartJig()

        Dim OurEvent As PointMonitorEventHandler = New PointMonitorEventHandler(AddressOf MyPointMonitorEventHandler)
        AddHandler m_ed.PointMonitor, OurEvent
        Try
            Dim jb As Boolean = False
            Dim res As PromptPointResult
            Do
                ' After a keyword, Drag returns with Keyword status, so the loop starts a new drag
                ' that keeps the updated m_BuildDir. Any other status ends the loop.
                res = m_ed.Drag(Me)
                ' OK alone is not enough. If every point the user offered was out of range, no
                ' bottom point exists and StartJig returns False.
                If res.Status = PromptStatus.OK AndAlso m_HasBottomPoint Then
                    jb = True
                End If
            Loop Until res.Status <> PromptStatus.Keyword

            Return jb
        Catch ex As Exception
            GlobalFunctions.LogAndPrint(ex)
            Return False
        Finally
            ' Detached in Finally, so the tooltip handler never outlives the jig, even after an
            ' exception.
            RemoveHandler m_ed.PointMonitor, OurEvent
        End Try
    End Function

    Public ReadOnly Property BottomCenterPoint() As Point3d
        Get
            Return m_BottomCenterPoint
        End Get
    End Property

    Protected Sub MyPointMonitorEventHandler(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        If e.Context.PointComputed Then
            lastpt = e.Context.ComputedPoint
            Try
                ' hvec is horizontal and perpendicular to the support orientation. Together with
                ' world Z it forms a frame with its origin at the pipe centre.
                Dim hvec As Vector3d = Vector3d.ZAxis.CrossProduct(Me.m_SupportOri)
                Dim mat As Matrix3d = Matrix3d.AlignCoordinateSystem(Me.m_PipeCenterPoint,
                            Me.m_SupportOri, hvec, Vector3d.ZAxis, Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
                ' In that frame, pt.Z is the cursor's height relative to the pipe centre when the
                ' support orientation is horizontal. It is negative below the centre, which is the
                ' opposite sign to the drop Sampler checks.
                Dim pt = lastpt.TransformBy(mat)

                Dim h As Double = pt.Z
                Dim aformat As String = "F0"

                ' A scale factor of 1 means the drawing is in millimetres, so whole numbers are
                ' shown. Otherwise three decimals are shown.
                If Me.m_scaleFactor_MM2AcadUnits = 1 Then
                    h = System.Math.Round(h)
                Else
                    aformat = "F3"
                End If

                e.AppendToolTipText(String.Format("Support information: Height = {0}", h.ToString(aformat)))
            Catch ex As Exception
                GlobalFunctions.LogAndPrint(ex)
            End Try
        End If
    End Sub

    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        Try
            SamplerCallCounter += 1
            GlobalFunctions.LogAndPrint("LiJig_ConPoint.Sampler: call counter = " + SamplerCallCounter.ToString + vbCrLf)

            ' The previous point must be copied first, because the point monitor updates lastpt
            ' while AcquirePoint runs. An accepted point then takes res.Value, so typed input counts.
            Dim lastlastpt As Point3d = lastpt
            Dim res As PromptPointResult = prompts.AcquirePoint(jigOpt)
            If res.Status = PromptStatus.Keyword Then
                If res.StringResult = "X" Then
                    Me.m_BuildDir = Vector3d.XAxis
                ElseIf res.StringResult = "Y" Then
                    Me.m_BuildDir = Vector3d.YAxis
                End If
                ' Returning OK after a keyword lets Drag finish with Keyword status, and StartJig
                ' restarts it.
                Return SamplerStatus.OK
            ElseIf res.Status = PromptStatus.OK Then
                lastpt = res.Value
                ' Check if the point has changed since the last sampling
                If (lastlastpt - lastpt).Length < 0.001 Then Return SamplerStatus.NoChange

                Try
                    ' Example: pipe centre Z 5000 and cursor Z 4000 give h = 1000, which falls
                    ' inside 200 to 1150 and is accepted. A cursor at Z 4900 gives h = 100, which
                    ' is rejected with NoChange and keeps the previous bottom point.
                    Dim h As Double = Me.m_PipeCenterPoint.Z - lastpt.Z
                    If m_min_z > h Or h > m_max_z Then
                        Return SamplerStatus.NoChange
                    End If
                Catch ex As Exception
                    GlobalFunctions.LogAndPrint(ex)
                    Return SamplerStatus.Cancel
                End Try

                ' Get side edim
                Me.m_BottomCenterPoint = New Point3d(Me.m_PipeCenterPoint.X, Me.m_PipeCenterPoint.Y, lastpt.Z)

                ' Equals the h that passed the range check above.
                Me.m_SupportEdim = Me.m_PipeCenterPoint.Z - Me.m_BottomCenterPoint.Z
                m_HasBottomPoint = True

                Return SamplerStatus.OK
            Else
                ' Cancel and any other status end the drag without accepting a point.
                Return SamplerStatus.Cancel
            End If

        Catch ex As Exception
            GlobalFunctions.LogAndPrint(ex)
            Return SamplerStatus.Cancel
        End Try
    End Function

End Class
