' Lets the user place a pipe support center point, either snapped onto a selected pipe or freely
' in space, while choosing the configuration number, the pipe kind (horizontal or vertical) and
' the orientation by keyword. The constructor reads the pipe's direction to pick vertical or
' horizontal and to set the support orientation and rotation matrix. Without a pipe it starts in
' free horizontal X mode. During dragging the point monitor projects the cursor onto the pipe axis
' into m_PipeCenterPoint, and Sampler rebuilds the keyword list from the current state before
' every input. StartJig wraps the drag loop and returns a status code; callers then read the four
' public properties.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application


Imports Autodesk.ProcessPower.PnP3dObjects

Public Class LiJig_PipeCenter
    Inherits LiJig_Template

    ''' <summary>
    ''' Holds "X" or "Y" and decides which orientation keyword is offered in free or vertical mode.
    ''' </summary>
    Private m_PipeOri As String

    Private m_PipeOid As ObjectId = New ObjectId()
    Private m_Pipe As Pipe
    Private m_HintAlreadyShown As Boolean = False

    Private jigOpt As JigPromptPointOptions
    ''' <summary>
    ''' A null ObjectId means no pipe was picked, and the jig starts in free mode.
    ''' </summary>
    Sub New(ConfigNo As Integer, ActiveDoc As Document, ActiveEditor As Editor, ActiveDb As Database, ActiveTrans As Transaction,
            PipeOid As ObjectId)
        MyBase.New(ConfigNo, "H", ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)

        m_PipeOid = PipeOid

        If (m_PipeOid <> New ObjectId()) Then
            m_Pipe = ActiveTrans.GetObject(m_PipeOid, OpenMode.ForRead)
            Dim PipeDir As Vector3d = (m_Pipe.EndPoint - m_Pipe.StartPoint).GetNormal
            ' GetAngleTo returns 0..π, so a pipe pointing down (near π) counts as vertical just
            ' like one pointing up.
            Dim angle As Double = PipeDir.GetAngleTo(Vector3d.ZAxis)
            angle = Math.Abs(angle)
            If angle <= 0.06981317007977318 Or angle >= 3.07177948351002 Then
                '"0...4 degree"  or "176...180 degree"
                m_PipeKind = "V"
                m_SupportOri = Vector3d.XAxis
                m_PipeOri = "X"
                ' Vertical pipes allow only configurations 4 and 5; any other number is replaced
                ' by 4.
                If m_ConfigNo < 4 Or m_ConfigNo > 5 Then m_ConfigNo = 4
            ElseIf 1.5009831567151235 <= angle Or angle <= 1.6406094968746698 Then
                '"86...94 degree" 
                m_PipeKind = "H"
            Else
                m_PipeKind = "H"
            End If

            If (m_PipeKind = "H") Then
                ' For a horizontal pipe the support follows the pipe. m_RotMat maps world X onto
                ' the pipe direction and world Y onto Z × direction, with Z kept.
                m_SupportOri = PipeDir
                Dim tmpVec As Vector3d = Vector3d.ZAxis.CrossProduct(PipeDir)
                m_RotMat = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
                                                            Point3d.Origin, PipeDir, tmpVec, Vector3d.ZAxis)
            Else
                m_RotMat = Matrix3d.Identity
                m_SupportOri = Vector3d.XAxis
            End If
        End If
        If (m_PipeOid = New ObjectId) Then

            m_PipeKind = "H"
            m_SupportOri = Vector3d.XAxis
            m_PipeOri = "X"
            Dim PipeDir As Vector3d = Vector3d.XAxis

        End If
        m_JigMessage = My.Resources.SelectThePipeCenterPointOrientationOfClamp
        CreateJigOptKeywords()

    End Sub

    ''' <summary>
    ''' Offers only configurations that differ from the current one. Numbers 1 to 3 exist only for
    ''' kind H, so a vertical pipe offers just 4 or 5.
    ''' </summary>
    Sub AddJigOptKeywords4ConfigNo()
        If m_PipeKind = "H" Then
            If m_ConfigNo <> 1 Then jigOpt.Keywords.Add("1")
            If m_ConfigNo <> 2 Then jigOpt.Keywords.Add("2")
            If m_ConfigNo <> 3 Then jigOpt.Keywords.Add("3")
        End If
        If m_ConfigNo <> 4 Then jigOpt.Keywords.Add("4")
        If m_ConfigNo <> 5 Then jigOpt.Keywords.Add("5")
    End Sub


    ''' <summary>
    ''' The kind can be switched only without a selected pipe, because with a pipe its direction
    ''' decides the kind.
    ''' </summary>
    Sub AddJigOptKeywords4PipeKind()
        If m_PipeOid = New ObjectId Then
            If m_PipeKind = "H" Then
                jigOpt.Keywords.Add("Vertical")
            Else
                jigOpt.Keywords.Add("Horizontal")
            End If

        End If
    End Sub

    ''' <summary>
    ''' The X/Y switch is offered in free mode and for vertical pipes, always as the opposite of the
    ''' current orientation.
    ''' </summary>
    Sub AddJigOptKeywords4PipeOri()
        If ((m_PipeOid = New ObjectId) Or (m_PipeKind = "V")) Then
            If m_PipeOri = "X" Then
                jigOpt.Keywords.Add("Y")
            Else
                jigOpt.Keywords.Add("X")
            End If

        End If
    End Sub


    ''' <summary>
    ''' Toggles between snapping to a pipe (Pipe) and free placement (FRee, whose capital letters
    ''' give the short input FR).
    ''' </summary>
    Sub AddJigOptKeywords4OnPipeOrFree()
        If (m_PipeOid = New ObjectId) Then
            jigOpt.Keywords.Add("Pipe")
        Else
            jigOpt.Keywords.Add("FRee")
        End If
    End Sub

    ''' <summary>
    ''' A fresh options object is built each time because the keywords depend on the current state;
    ''' this runs in the constructor and at the start of every Sampler call.
    ''' </summary>
    Sub CreateJigOptKeywords()

        jigOpt = New JigPromptPointOptions
        jigOpt.Message = vbCrLf & m_JigMessage
        jigOpt.UserInputControls = UserInputControls.Accept3dCoordinates


        AddJigOptKeywords4OnPipeOrFree()
        AddJigOptKeywords4PipeKind()
        AddJigOptKeywords4PipeOri()
        AddJigOptKeywords4ConfigNo()

    End Sub
    Protected Sub MyPointMonitorEventHandler(sender As Object, e As PointMonitorEventArgs)
        Dim pt As Point3d

        If (e.Context.PointComputed) Then
            pt = e.Context.ComputedPoint


            ' With a pipe, the cursor is projected perpendicularly onto the infinite pipe axis; a
            ' pipe from (0,0,0) to (1000,0,0) and a cursor at (400,80,30) give (400,0,0). A
            ' zero-length pipe, or a cursor exactly on the start point, yields the start point.
            If m_Pipe IsNot Nothing Then
                Dim startVec As Vector3d = pt - m_Pipe.StartPoint
                Dim pipeVec As Vector3d = m_Pipe.EndPoint - m_Pipe.StartPoint
                If pipeVec.Length = 0 Or startVec.Length = 0 Then
                    pt = m_Pipe.StartPoint
                Else
                    Dim normDir As Vector3d = pipeVec.GetNormal
                    Dim projVec As Vector3d = startVec.DotProduct(normDir) * normDir
                    pt = m_Pipe.StartPoint + projVec
                End If

                ' pt now lies on the axis, so vecStart and vecEnd point opposite ways inside the
                ' pipe (angle near 180°) or the same way outside it (angle near 0). A point
                ' outside goes to the nearer end: cursor (1200,50,0) projects to (1200,0,0), both
                ' vectors point along +X, and pt becomes (1000,0,0).
                Dim vecStart As Vector3d = pt - m_Pipe.StartPoint
                Dim vecEnd As Vector3d = pt - m_Pipe.EndPoint
                If ((Not vecStart.IsZeroLength) And (Not vecEnd.IsZeroLength)) Then
                    Dim angle As Double = vecStart.GetAngleTo(vecEnd)
                    If Math.Abs(angle) < 1 * Math.PI / 180.0 Then 'this defines a tolerance field for snapping before the start- and end-point of the pipe
                        'close to start- or end-point 
                        If vecStart.Length < vecEnd.Length Then
                            pt = m_Pipe.StartPoint
                        Else
                            pt = m_Pipe.EndPoint

                        End If

                    End If
                End If

            End If

            ' In free mode the raw cursor point is stored unchanged; Sampler compares this value
            ' to detect movement.
            m_PipeCenterPoint = pt

        End If
    End Sub


    Public ReadOnly Property PipeCenterPoint As Point3d
        Get
            Return m_PipeCenterPoint
        End Get
    End Property
    Public ReadOnly Property SupportOrientation As Vector3d
        Get
            Return m_SupportOri
        End Get
    End Property

    Public ReadOnly Property ConfigNo As Integer
        Get
            Return m_ConfigNo
        End Get
    End Property

    Public ReadOnly Property RotationMatrix As Matrix3d
        Get
            Return m_RotMat
        End Get
    End Property
    ''' <summary>
    ''' Returns 0 when a point was accepted and -1 when the Pipe keyword was chosen. It returns 1
    ''' when the drag ended with another status such as a cancel, and -2 or -99 on an exception.
    ''' </summary>
    Public Function StartJig() As Integer


        Dim tmPntMon = New PointMonitorEventHandler(AddressOf Me.MyPointMonitorEventHandler)
        AddHandler m_ed.PointMonitor, tmPntMon

        Try
            Return StartJig_internal()
        Catch ex As System.Exception
            LogAndPrint(ex)
            Return -2
        Finally
            RemoveHandler m_ed.PointMonitor, tmPntMon
        End Try

    End Function


    Private Function StartJig_internal() As Integer


        Try
            Dim loop_ As Integer = 1
            Dim userinput As PromptPointResult
            Dim status As PromptStatus

            Dim keywords As String = ""
            Do
                userinput = m_ed.Drag(Me)
                status = userinput.Status

                If (status = PromptStatus.Keyword) Then
                    keywords = userinput.StringResult
                    ' Only the first letter is checked, so a keyword starting with P ends the loop
                    ' with -1 instead of dragging again.
                    If keywords.Length > 0 AndAlso keywords.ToUpper()(0) = "P" Then
                        loop_ = -1
                    End If
                End If

                If (status = PromptStatus.OK) Then
                    ' Free mode can switch to vertical while keeping configuration 1, 2 or 3, so it
                    ' is refused here and the drag repeats.
                    If (m_ConfigNo >= 1 And m_ConfigNo <= 3 And m_PipeKind = "V") Then
                        m_ed.WriteMessage(String.Format(My.Resources.VerticalPipeSupportWithConfigNoX0NotPossib, m_ConfigNo.ToString()) & vbCrLf)
                        status = PromptStatus.Keyword ' wiederhole die While-schleife
                        keywords = ""
                    Else
                        ' userinput.Value is the raw picked point; the point snapped onto the pipe
                        ' stays in m_PipeCenterPoint.
                        m_EnteredPoint = userinput.Value
                        loop_ = 0
                    End If
                End If
            Loop While status = PromptStatus.Keyword And Not (loop_ = -1)

            Return loop_
        Catch ex As System.Exception
            LogAndPrint(ex)
            Return -99
        End Try

    End Function

    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        Try
            ' Captured before AcquirePoint because the point monitor updates m_PipeCenterPoint
            ' while the point is acquired; an unchanged value returns NoChange and avoids a
            ' redraw.
            Dim lastPoint As Point3d = m_PipeCenterPoint 'remember last position between two Twists
            CreateJigOptKeywords() ' Update Keywords in Jig

            Dim jres As PromptPointResult = prompts.AcquirePoint(jigOpt)
            If jres.Status = PromptStatus.Keyword Then
                ' The keyword text goes into the Integer field by implicit conversion, so "4"
                ' becomes 4.
                If jres.StringResult = "1" Or jres.StringResult = "2" Or jres.StringResult = "3" Or jres.StringResult = "4" Or jres.StringResult = "5" Then
                    m_ConfigNo = jres.StringResult
                ElseIf jres.StringResult = "X" Then
                    m_PipeOri = "X"
                    m_SupportOri = New Vector3d(1, 0, 0)
                    m_RotMat = Matrix3d.Identity
                ElseIf jres.StringResult = "Y" Then
                    m_PipeOri = "Y"
                    Dim ydir As Vector3d = New Vector3d(0, 1, 0)
                    m_SupportOri = Vector3d.YAxis()
                    m_RotMat = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
                                                               Point3d.Origin, ydir, Vector3d.ZAxis.CrossProduct(ydir), Vector3d.ZAxis)
                ElseIf jres.StringResult.ToUpper()(0) = "V" Then
                    m_PipeKind = "V"
                ElseIf jres.StringResult.ToUpper()(0) = "H" Then
                    m_PipeKind = "H"
                ElseIf jres.StringResult.ToUpper()(0) = "F" Then
                    ' Free mode drops the pipe, so the monitor stops projecting and the next
                    ' keyword list offers Pipe and a kind switch.
                    m_PipeOid = New ObjectId()
                    m_Pipe = Nothing
                    m_JigMessage = My.Resources.SelectThePipeCenterPointOrientationInXOrYA
                ElseIf jres.StringResult.ToUpper()(0) = "P" Then

                    ' Only the message changes here; StartJig_internal receives the same keyword
                    ' and returns -1.
                    m_JigMessage = My.Resources.SelectThePipeCenterPointOrientationOfClamp
                End If
                Return SamplerStatus.OK
            End If


            If (jres.Status = PromptStatus.OK) Then
                If (lastPoint = m_PipeCenterPoint) Then
                    Return SamplerStatus.NoChange
                Else
                    Return SamplerStatus.OK
                End If

            End If
            ' Any status other than Keyword or OK, such as a cancel, stops the jig.
            Dim ss As SamplerStatus = SamplerStatus.Cancel
            Return ss
        Catch ex As System.Exception
            LogAndPrint(ex)
            Return SamplerStatus.Cancel
        End Try


    End Function

End Class
