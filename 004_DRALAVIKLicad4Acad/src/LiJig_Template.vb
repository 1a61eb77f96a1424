' Draws a live preview of a pipe clamp and its support while a point is being picked. The
' constructor scales fixed size constants into drawing units and sets the rod length from the
' configuration number. WorldDraw then picks one WorldDraw_* routine from the pipe kind and
' configuration number. Each routine builds temporary lines and circles in the YZ plane with the
' pipe centre at the origin, rotates them by m_RotMat, moves them to m_PipeCenterPoint, draws them
' and disposes them. Every redraw reads those two fields afresh, so changing them moves or turns
' the preview. DrawJig's abstract Sampler is left to derived classes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports DRALAVIK.Licad4Acad.GlobalFunctions
Public MustInherit Class LiJig_Template
    Inherits DrawJig
#Region "Temp Member variables(will be parameterized later)"
    ''' <summary>
    ''' Target of the final move in every WorldDraw_* routine; it starts at Point3d.Origin, so the
    ''' preview sits at the drawing origin until this field changes.
    ''' </summary>
    Protected m_PipeCenterPoint As Point3d
    ''' <summary>
    ''' Applied before the move: the routines multiply Displacement by this matrix, so a point p
    ''' ends up at m_PipeCenterPoint + m_RotMat·p. Identity leaves the YZ-plane drawing unturned.
    ''' </summary>
    Protected m_RotMat As Matrix3d = Matrix3d.Identity

#End Region
#Region "defining Size variables -> will be changed to dynamic property settings"

    ''' <summary>
    ''' Diameter of the drawn pipe circle; its half, the radius r, anchors most clamp points in the
    ''' routines below.
    ''' </summary>
    Protected m_DrawPipeDia As Double
    ''' <summary>
    ''' Z height where the rods end. WorldDraw_4H and WorldDraw_4V use this field for one rod and
    ''' m_SupportEdim2 for the other, so the two rod tops can differ if either field is reassigned,
    ''' although the constructor sets them equal.
    ''' </summary>
    Protected m_SupportEdim As Double
    Protected m_SupportEdim2 As Double
    ''' <summary>
    ''' Z of the upper bar's top edge in WorldDraw_5H and WorldDraw_5V. It is computed once from
    ''' m_SupportEdim in the constructor, so later changes to m_SupportEdim do not move it.
    ''' </summary>
    Protected m_Trapeze2zOffset As Double
    Protected m_RectLength As Double
    ''' <summary>
    ''' Width of the trapeze bars and of the vertical-pipe clamp top. Its sign decides which side
    ''' Point_05 and Point_1V_1 fall on.
    ''' </summary>
    Protected m_width As Double
    Protected m_ClampBaseFoot_Height As Double
    Protected m_ClampBase_Height As Double
    Protected m_SpringSupport_Height As Double
    Protected m_SupportOri As Vector3d
    Protected m_BuildDir As Vector3d
    ''' <summary>
    ''' Multiplier from the plain size constants in this class to drawing units, taken from
    ''' UnitConverter for m_Db. Every fixed length in the routines is a constant times this factor.
    ''' </summary>
    Protected m_scaleFactor_MM2AcadUnits As Double
    Protected m_scaleFactor_AcadUnits2MM As Double

#End Region
    'These can be parameterized with property settings. But, currently they are hardcoded
    'Curently, they will be accessed by onlu DERIVED CLASSES therefore m_color are protected, NOT public

#Region "Jig Member variables (properties and colors)"
    'Jig Properties
    Protected m_JigMessage As String = My.Resources.PleaseEnterPoint
    ''' <summary>
    ''' Together with m_PipeKind, selects which WorldDraw_* routine runs; see WorldDraw for the
    ''' pairs that draw anything.
    ''' </summary>
    Protected m_ConfigNo As Integer
    Protected m_PipeKind As String

    'Layout-document-object information
    Protected m_Doc As Document
    ''' <summary>
    ''' Context handed in by the caller. The transaction is only stored here: nothing in this class
    ''' starts, commits or disposes it.
    ''' </summary>
    Protected m_ed As Editor
    Protected m_Db As Database
    Protected m_tr As Transaction

    'output variables
    Protected m_EnteredPoint As Point3d
    ''' <summary>
    ''' Exposes m_EnteredPoint. Nothing in this class assigns that field, so its value comes from
    ''' whatever derived code sets it.
    ''' </summary>
    Public ReadOnly Property EnteredPoint() As Point3d
        Get
            Return m_EnteredPoint
        End Get
    End Property

    'properties like color of individual parts of jig ... etc
    Protected m_ClampColor As Integer = 4
    ''' <summary>
    ''' These colours and m_ClampColor above are AutoCAD Color Index numbers passed to NewCircle and
    ''' NewLine. In the standard palette, 1 to 5 are red, yellow, green, cyan and blue.
    ''' </summary>
    Protected m_RodColor As Integer = 3
    Protected m_TrapezeColor As Integer = 2
    Protected m_SpringColor As Integer = 1
    Protected m_LugColor As Integer = 5
#End Region
    ''' <summary>
    ''' constructor sets member variables according to property settings
    ''' </summary>
    ''' <param name="ConfigNo">Select shape of graphics according to ConfigNumber</param>
    ''' <param name="PipeKind">V means Vertical H means Horizontal</param>
    Public Sub New(ByVal ConfigNo As Integer, ByVal PipeKind As String, ByVal ActiveDoc As Document, ByVal ActiveEditor As Editor, ByVal ActiveDb As Database, ByVal ActiveTrans As Transaction)
        m_ConfigNo = ConfigNo
        m_PipeKind = PipeKind

        m_Doc = ActiveDoc
        m_ed = ActiveEditor
        m_Db = ActiveDb
        m_tr = ActiveTrans

        ' Both factors are read once here, so every size computed below stays fixed for the life
        ' of this jig.
        m_scaleFactor_MM2AcadUnits = CDbl(UnitConverter.MM2AcadUnits(m_Db))
        m_scaleFactor_AcadUnits2MM = CDbl(UnitConverter.AcadUnits2MM(m_Db))

        'set optimized length for drawing clamp and support
        'size
        m_DrawPipeDia = 300 * m_scaleFactor_MM2AcadUnits
        m_RectLength = 100 * m_scaleFactor_MM2AcadUnits
        m_width = 1000 * m_scaleFactor_MM2AcadUnits
        m_SpringSupport_Height = 300 * m_scaleFactor_MM2AcadUnits
        m_PipeCenterPoint = Point3d.Origin


        ' VB's / operator is floating-point, so 2 / 3 is 0.666…, not 0. The foot is therefore
        ' 200f, and the clamp base is 150f + 200f = 350f below the pipe centre.
        m_ClampBaseFoot_Height = 2 / 3 * m_DrawPipeDia
        m_ClampBase_Height = m_DrawPipeDia / 2 + m_ClampBaseFoot_Height

        'SId DImenison -> rody-length
        If ConfigNo = 2 Then
            ' Config 2 ends the support at the clamp base (350f). Config 3 adds the spring support
            ' (350f + 300f = 650f). Every other number gets 1500f.
            m_SupportEdim = m_ClampBase_Height
        ElseIf ConfigNo = 3 Then
            m_SupportEdim = m_ClampBase_Height + m_SpringSupport_Height
        'for clamp which don't have support
        'set a very large length upto pipe-diameter-center
        Else : m_SupportEdim = 1500 * m_scaleFactor_MM2AcadUnits
        End If
        m_SupportEdim2 = m_SupportEdim

        ' PipeKind must not be Nothing, because Equals is called on it and would throw
        ' NullReferenceException. Any value other than "V" is treated as horizontal.
        If m_PipeKind.Equals("V") Then : m_SupportOri = Vector3d.ZAxis
        Else : m_SupportOri = Vector3d.XAxis
        End If
        ' Two thirds of the rod length, e.g. 1000f for the default 1500f.
        m_Trapeze2zOffset = 2 / 3 * m_SupportEdim
        m_BuildDir = -Vector3d.XAxis

    End Sub
    ''' <summary>
    ''' Safer way to create new circle
    ''' </summary>
    Public Function NewCircle(ByVal pt As Point3d, ByVal Normal As Vector3d, ByVal Radius As Double, ByVal Color As Integer) As Entity
        ' Returns a new entity outside the database. The caller owns it, and the WorldDraw_*
        ' routines dispose it right after drawing.
        Dim CircleEnt As New Circle(pt, Normal, Radius)
        CircleEnt.ColorIndex = Color
        Return CircleEnt
    End Function
    ''' <summary>
    ''' Safer way to create new line
    ''' </summary>
    Public Function NewLine(ByVal p1 As Point3d, ByVal p2 As Point3d, ByVal Color As Integer) As Entity
        ' Same ownership as NewCircle; only the colour is set beyond the endpoints.
        Dim LineEnt As New Line(p1, p2)
        LineEnt.ColorIndex = Color
        Return LineEnt
    End Function
    ''' <summary>
    ''' This is functional part of asbtract class which makes the Jig class template. The 
    ''' real worlddraw is done in respective DERIVED classes.
    ''' </summary>
    ''' <remarks>By adding the drawing graphics for the possible shapes inside method, they 
    ''' can be collected to single JigTemplate class
    ''' The most important thing is to keep as must code in the template class itself to minimize 
    ''' redundancy</remarks>
    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean
        ' Vertical pipes draw only configs 4 and 5, horizontal pipes configs 1 to 5. Any other
        ' pair leaves the Select without a Return, so the function yields VB's default False and
        ' nothing is drawn.
        If m_PipeKind = "V" Then
            Select Case m_ConfigNo
                Case 4
                    Return WorldDraw_4V(draw)
                Case 5
                    Return WorldDraw_5V(draw)
            End Select
        Else
            Select Case m_ConfigNo
                Case 1 : Return WorldDraw_1H(draw)
                Case 2 : Return WorldDraw_2H(draw)
                Case 3 : Return WorldDraw_3H(draw)
                Case 4 : Return WorldDraw_4H(draw)
                Case 5 : Return WorldDraw_5H(draw)
            End Select
        End If
    End Function

#Region "WorldDraws of horizontal Supports"

    Protected Function WorldDraw_1H(ByVal draw As WorldDraw) As Boolean
        Try
            ' Lug square of side m_RectLength centred on the Z axis with its top at m_SupportEdim.
            ' With the default 1500f it spans Z 1400f to 1500f and Y −50f to 50f.
            Dim Point_1H_8 As New Point3d(0, -m_RectLength / 2, m_SupportEdim)
            Dim Point_1H_9 As New Point3d(0, +m_RectLength / 2, m_SupportEdim)
            Dim Point_1H_10 As New Point3d(0, -m_RectLength / 2, m_SupportEdim - m_RectLength)
            Dim Point_1H_11 As New Point3d(0, +m_RectLength / 2, m_SupportEdim - m_RectLength)

            Dim colEntsJig As New DBObjectCollection
            ' The normal is the X axis, so the circle lies in the YZ plane like every other point
            ' here, all of which have X = 0.
            colEntsJig.Add(NewCircle(New Point3d(0, 0, 0), Vector3d.XAxis, m_DrawPipeDia / 2, m_ClampColor))
            colEntsJig.Add(NewLine(Point_1H_8, Point_1H_9, m_LugColor))
            colEntsJig.Add(NewLine(Point_1H_9, Point_1H_11, m_LugColor))
            colEntsJig.Add(NewLine(Point_1H_11, Point_1H_10, m_LugColor))
            colEntsJig.Add(NewLine(Point_1H_10, Point_1H_8, m_LugColor))

            ' Rod from the pipe's top (Z = r = 150f) up to the lug's lower edge (1400f by
            ' default).
            colEntsJig.Add(NewLine(New Point3d(0, 0, m_DrawPipeDia / 2), New Point3d(0, 0, m_SupportEdim - m_RectLength), m_RodColor))

            Dim pt3Jig As New Point3d(m_PipeCenterPoint.X,
                                      m_PipeCenterPoint.Y,
                                      m_PipeCenterPoint.Z)

            ' Each point is rotated about the origin first and then moved. While m_RotMat is a
            ' pure rotation, the pipe centre therefore lands exactly on m_PipeCenterPoint.
            Dim mt3Jig As Matrix3d = Matrix3d.Displacement(pt3Jig.GetAsVector) * m_RotMat

            ' The entities never enter the database, so each is drawn once and disposed straight
            ' after. The collection is disposed after the loop.
            For Each ent As Entity In colEntsJig
                'Provide the appropriate transformation for the current ent
                ent.TransformBy(mt3Jig)
                draw.Geometry.Draw(ent)

                ent.Dispose()
                ent = Nothing
            Next
            colEntsJig.Dispose()
            Return True
        Catch ex As Exception
            ' A failure is passed to LogAndPrint and reported as False, so the exception does not
            ' leave WorldDraw.
            LogAndPrint(ex)
            Return False
        End Try
    End Function


    Protected Function WorldDraw_2H(ByVal draw As WorldDraw) As Boolean
        Try
            ' Point on the circle 45° below the Y axis: Y = r·cos45° and Z = −r·sin45°, i.e.
            ' ±106.07f for r = 150f.
            Dim Pnt_02 As New Point3d(0, m_DrawPipeDia / 2 * Math.Cos(45 * Math.PI / 180),
                                      -m_DrawPipeDia / 2 * Math.Sin(45 * Math.PI / 180))

            ' Shoulder Z is a third of (m_SupportEdim + Pnt_02.Z), negated. For config 2 that is
            ' −(350f − 106.07f)/3 ≈ −81.31f.
            Dim Pnt_03 As New Point3d(0, m_DrawPipeDia / 2, -(m_SupportEdim + Pnt_02.Z) / 3)
            ' Base at −m_SupportEdim, which equals −m_ClampBase_Height (−350f) for config 2. The
            ' mir points negate Y, making the outline symmetric about the Z axis.
            Dim Pnt_04 As New Point3d(0, Pnt_03.Y, -m_SupportEdim)
            Dim Pnt_04mir As New Point3d(0, -Pnt_04.Y, Pnt_04.Z)
            Dim Pnt_03mir As New Point3d(0, -Pnt_03.Y, Pnt_03.Z)
            Dim Pnt_02mir As New Point3d(0, -Pnt_02.Y, Pnt_02.Z)

            ' The outline runs 02→03→04→04mir→03mir→02mir and is open at the top, where the circle
            ' closes it.
            Dim colEntsJig As New DBObjectCollection
            colEntsJig.Add(NewCircle(New Point3d(0, 0, 0), Vector3d.XAxis, m_DrawPipeDia / 2, m_ClampColor))
            colEntsJig.Add(NewLine(Pnt_02, Pnt_03, m_ClampColor))
            colEntsJig.Add(NewLine(Pnt_03, Pnt_04, m_ClampColor))
            colEntsJig.Add(NewLine(Pnt_04, Pnt_04mir, m_ClampColor))
            colEntsJig.Add(NewLine(Pnt_04mir, Pnt_03mir, m_ClampColor))
            colEntsJig.Add(NewLine(Pnt_03mir, Pnt_02mir, m_ClampColor))

            Dim pt3Jig As New Point3d(m_PipeCenterPoint.X,
                                      m_PipeCenterPoint.Y,
                                      m_PipeCenterPoint.Z)

            Dim mt3Jig As Matrix3d = Matrix3d.Displacement(pt3Jig.GetAsVector) * m_RotMat

            For Each ent As Entity In colEntsJig
                'Provide the appropriate transformation for the current ent
                ent.TransformBy(mt3Jig)
                draw.Geometry.Draw(ent)
                ent.Dispose()
            Next
            colEntsJig.Dispose()
            Return True
        Catch ex As Exception
            LogAndPrint(ex)
            Return False
        End Try
    End Function


    Protected Function WorldDraw_3H(ByVal draw As WorldDraw) As Boolean
        Try
            Dim Point_02 As New Point3d(0, m_DrawPipeDia / 2 * Math.Cos(45 * Math.PI / 180),
                                        -m_DrawPipeDia / 2 * Math.Sin(45 * Math.PI / 180))

            ' Shoulder 100f below the pipe's bottom (−250f); base at −m_ClampBase_Height (−350f).
            Dim Point_03 As New Point3d(0, m_DrawPipeDia / 2, -m_DrawPipeDia / 2 - 100 * m_scaleFactor_MM2AcadUnits)
            Dim Point_04 As New Point3d(0, Point_03.Y, -m_ClampBase_Height)
            Dim Point_04mir As New Point3d(0, -Point_04.Y, Point_04.Z)
            Dim Point_03mir As New Point3d(0, -Point_03.Y, Point_03.Z)
            Dim Point_02mir As New Point3d(0, -Point_02.Y, Point_02.Z)


            ' The spring neck is 0.75r wide (112.5f) and the box below it 1.25r wide (187.5f),
            ' both centred on Z.
            Dim Width_SpringSupport As Double = m_DrawPipeDia / 2 * 0.75
            Dim Width_Upper As Double = m_DrawPipeDia / 2 * 1.25

            ' Neck: two vertical 50f lines at Y = ±56.25f from Z −350f to −400f, drawn without
            ' horizontal ends.
            Dim Point_06 As New Point3d(0, Width_SpringSupport / 2, Point_04.Z)
            Dim Point_07 As New Point3d(0, Point_06.Y, Point_06.Z - 50 * m_scaleFactor_MM2AcadUnits)
            Dim Point_08 As New Point3d(0, -Width_SpringSupport / 2, Point_07.Z)
            Dim Point_09 As New Point3d(0, Point_08.Y, Point_06.Z)

            ' Box from Z −400f down to −m_SupportEdim. Only config 3 reaches this routine, so the
            ' bottom is −650f and the box is 250f tall.
            Dim Point_10 As New Point3d(0, Width_Upper / 2, Point_07.Z)
            Dim Point_11 As New Point3d(0, Point_10.Y, -m_SupportEdim)
            Dim Point_12 As New Point3d(0, -Width_Upper / 2, Point_11.Z)
            Dim Point_13 As New Point3d(0, Point_12.Y, Point_10.Z)

            Dim colEntsJig As New DBObjectCollection
            colEntsJig.Add(NewCircle(New Point3d(0, 0, 0), Vector3d.XAxis, m_DrawPipeDia / 2, m_ClampColor))
            colEntsJig.Add(NewLine(Point_02, Point_03, m_ClampColor))
            colEntsJig.Add(NewLine(Point_03, Point_04, m_ClampColor))
            colEntsJig.Add(NewLine(Point_04, Point_04mir, m_ClampColor))
            colEntsJig.Add(NewLine(Point_04mir, Point_03mir, m_ClampColor))
            colEntsJig.Add(NewLine(Point_03mir, Point_02mir, m_ClampColor))

            colEntsJig.Add(NewLine(Point_06, Point_07, m_SpringColor))
            colEntsJig.Add(NewLine(Point_08, Point_09, m_SpringColor))
            colEntsJig.Add(NewLine(Point_13, Point_10, m_SpringColor))
            colEntsJig.Add(NewLine(Point_10, Point_11, m_SpringColor))
            colEntsJig.Add(NewLine(Point_11, Point_12, m_SpringColor))
            colEntsJig.Add(NewLine(Point_12, Point_13, m_SpringColor))
            Dim pt3Jig As New Point3d(m_PipeCenterPoint.X,
                                      m_PipeCenterPoint.Y,
                                      m_PipeCenterPoint.Z)

            Dim mt3Jig As Matrix3d = Matrix3d.Displacement(pt3Jig.GetAsVector) * m_RotMat

            For Each ent As Entity In colEntsJig
                'Provide the appropriate transformation for the current ent
                ent.TransformBy(mt3Jig)
                draw.Geometry.Draw(ent)
                ent.Dispose()
            Next
            colEntsJig.Dispose()
            Return True
        Catch ex As Exception
            LogAndPrint(ex)
            Return False
        End Try
    End Function


    Protected Function WorldDraw_4H(ByVal draw As WorldDraw) As Boolean
        Try
            Dim Point_01 As New Point3d(0, m_DrawPipeDia / 2 * Math.Cos(45 * Math.PI / 180),
                                     -m_DrawPipeDia / 2 * Math.Sin(45 * Math.PI / 180))

            ' Clamp sides at Y = ±150f run from −250f to −450f, closed by a bottom edge at −450f.
            Dim Point_02 As New Point3d(0, m_DrawPipeDia / 2, -m_DrawPipeDia / 2 - 100 * m_scaleFactor_MM2AcadUnits)
            Dim Point_03 As New Point3d(0, Point_02.Y, -m_DrawPipeDia / 2 - 300 * m_scaleFactor_MM2AcadUnits)
            Dim Point_04 As New Point3d(0, -Point_03.Y, Point_03.Z)
            Dim Point_02mir As New Point3d(0, -Point_02.Y, Point_02.Z)
            Dim Point_01mir As New Point3d(0, -Point_01.Y, Point_01.Z)

            ' Bar m_width wide (Y −500f to 500f) and 100f deep, with its top edge on the clamp's
            ' bottom at Z −450f.
            Dim Point_05 As New Point3d(0, -m_width / 2, Point_03.Z)
            Dim Point_06 As New Point3d(0, Point_05.Y, Point_05.Z - 100 * m_scaleFactor_MM2AcadUnits)
            Dim Point_08 As New Point3d(0, -Point_06.Y, Point_06.Z)
            Dim Point_07 As New Point3d(0, Point_08.Y, Point_05.Z)

            ' Rod tops sit above the bar's ends at m_SupportEdim and m_SupportEdim2, 1500f each by
            ' default.
            Dim Point_09 As New Point3d(0, Point_05.Y, m_SupportEdim)
            Dim Point_10 As New Point3d(0, Point_08.Y, m_SupportEdim2)

            Dim colEntsJig As New DBObjectCollection
            colEntsJig.Add(NewCircle(New Point3d(0, 0, 0), Vector3d.XAxis, m_DrawPipeDia / 2, m_ClampColor))
            colEntsJig.Add(NewLine(Point_01, Point_02, m_ClampColor))
            colEntsJig.Add(NewLine(Point_02, Point_03, m_ClampColor))
            colEntsJig.Add(NewLine(Point_03, Point_04, m_ClampColor))
            colEntsJig.Add(NewLine(Point_04, Point_02mir, m_ClampColor))
            colEntsJig.Add(NewLine(Point_02mir, Point_01mir, m_ClampColor))


            colEntsJig.Add(NewLine(Point_05, Point_06, m_TrapezeColor))
            colEntsJig.Add(NewLine(Point_06, Point_08, m_TrapezeColor))
            colEntsJig.Add(NewLine(Point_08, Point_07, m_TrapezeColor))
            colEntsJig.Add(NewLine(Point_07, Point_05, m_TrapezeColor))

            ' One rod starts at the bar's top-left corner (Point_05), the other at its
            ' top-right corner (Point_07).
            colEntsJig.Add(NewLine(Point_05, Point_09, m_RodColor))
            colEntsJig.Add(NewLine(Point_07, Point_10, m_RodColor))


            Dim pt3Jig As New Point3d(m_PipeCenterPoint.X,
                                      m_PipeCenterPoint.Y,
                                      m_PipeCenterPoint.Z)

            Dim mt3Jig As Matrix3d = Matrix3d.Displacement(pt3Jig.GetAsVector) * m_RotMat

            For Each ent As Entity In colEntsJig
                'Provide the appropriate transformation for the current ent
                ent.TransformBy(mt3Jig)
                draw.Geometry.Draw(ent)
                ent.Dispose()
            Next
            colEntsJig.Dispose()
            Return True
        Catch ex As Exception
            LogAndPrint(ex)
            Return False
        End Try
    End Function

    Protected Function WorldDraw_4V(ByVal draw As WorldDraw) As Boolean
        Try
            ' Gives +1 or −1 with the sign of m_width, keeping Point_1V_3 on the same side as
            ' Point_1V_1. A zero width gives 0/0 = NaN coordinates.
            Dim widthSign As Double = Math.Abs(m_width) / m_width
            ' Clamp top spans m_width at the pipe centre level (Z 0, Y ±500f). It drops to −56.25f
            ' at the ends and narrows to ±150f at −112.5f. No pipe circle is drawn for vertical
            ' pipes.
            Dim Point_1V_1 As New Point3d(0, m_width / 2, 0)
            Dim Point_1V_2 As New Point3d(0, Point_1V_1.Y, -(3 / 8 * m_DrawPipeDia / 2))
            Dim Point_1V_3 As New Point3d(0, m_DrawPipeDia / 2 * widthSign, -(3 / 4 * m_DrawPipeDia / 2))
            Dim Point_1V_4 As New Point3d(0, -Point_1V_3.Y, Point_1V_3.Z)
            Dim Point_1V_2mir As New Point3d(0, -Point_1V_2.Y, Point_1V_2.Z)
            Dim Point_1V_1mir As New Point3d(0, -Point_1V_1.Y, Point_1V_1.Z)
            Dim Point_1V_6 As New Point3d(0, Point_1V_1.Y,
                                          m_SupportEdim)
            Dim Point_1V_7 As New Point3d(0, Point_1V_1mir.Y,
                                          m_SupportEdim2)

            Dim colEntsJig As New DBObjectCollection
            colEntsJig.Add(NewLine(Point_1V_1, Point_1V_2, m_ClampColor))
            colEntsJig.Add(NewLine(Point_1V_2, Point_1V_3, m_ClampColor))
            colEntsJig.Add(NewLine(Point_1V_3, Point_1V_4, m_ClampColor))
            colEntsJig.Add(NewLine(Point_1V_4, Point_1V_2mir, m_ClampColor))
            colEntsJig.Add(NewLine(Point_1V_2mir, Point_1V_1mir, m_ClampColor))
            colEntsJig.Add(NewLine(Point_1V_1mir, Point_1V_1, m_ClampColor))
            ' Rods rise from the clamp's two top corners to m_SupportEdim and m_SupportEdim2.
            colEntsJig.Add(NewLine(Point_1V_1, Point_1V_6, m_RodColor))
            colEntsJig.Add(NewLine(Point_1V_1mir, Point_1V_7, m_RodColor))

            Dim pt3Jig As New Point3d(m_PipeCenterPoint.X,
                                      m_PipeCenterPoint.Y,
                                      m_PipeCenterPoint.Z)

            Dim mt3Jig As Matrix3d = Matrix3d.Displacement(pt3Jig.GetAsVector) * m_RotMat

            For Each ent As Entity In colEntsJig
                'Provide the appropriate transformation for the current ent
                ent.TransformBy(mt3Jig)
                draw.Geometry.Draw(ent)
                ent.Dispose()
            Next
            colEntsJig.Dispose()
            Return True
        Catch ex As Exception
            LogAndPrint(ex)
            Return False
        End Try
    End Function


    Protected Function WorldDraw_5H(ByVal draw As WorldDraw) As Boolean
        Try
            Dim Point_01 As New Point3d(0, m_DrawPipeDia / 2 * Math.Cos(45 * Math.PI / 180),
                                        -m_DrawPipeDia / 2 * Math.Sin(45 * Math.PI / 180))

            Dim Point_02 As New Point3d(0, m_DrawPipeDia / 2, -m_DrawPipeDia / 2 - 100 * m_scaleFactor_MM2AcadUnits)
            Dim Point_03 As New Point3d(0, Point_02.Y, -m_DrawPipeDia / 2 - 300 * m_scaleFactor_MM2AcadUnits)
            Dim Point_04 As New Point3d(0, -Point_03.Y, Point_03.Z)
            Dim Point_02mir As New Point3d(0, -Point_02.Y, Point_02.Z)
            Dim Point_01mir As New Point3d(0, -Point_01.Y, Point_01.Z)

            ' Unlike WorldDraw_4H, Point_05 is at +m_width/2, so corner names swap sides, but the
            ' lower bar covers the same rectangle.
            Dim Point_05 As New Point3d(0, +m_width / 2, Point_03.Z)
            Dim Point_06 As New Point3d(0, Point_05.Y, Point_05.Z - 100 * m_scaleFactor_MM2AcadUnits)
            Dim Point_08 As New Point3d(0, -Point_06.Y, Point_06.Z)
            Dim Point_07 As New Point3d(0, Point_08.Y, Point_05.Z)

            ' Upper bar: top edge at m_Trapeze2zOffset (1000f by default), 100f deep, as wide as
            ' the lower bar.
            Dim Point_09 As New Point3d(0, Point_05.Y, m_Trapeze2zOffset)
            Dim Point_10 As New Point3d(0, Point_09.Y, Point_09.Z - 100 * m_scaleFactor_MM2AcadUnits)
            Dim Point_11 As New Point3d(0, -Point_10.Y, Point_10.Z)
            Dim Point_12 As New Point3d(0, Point_11.Y, Point_09.Z)

            Dim ptmid_03 As New Point3d(0, 0, Point_09.Z)
            Dim ptmid_04 As New Point3d(0, 0, m_SupportEdim)


            Dim colEntsJig As New DBObjectCollection
            colEntsJig.Add(NewCircle(New Point3d(0, 0, 0), Vector3d.XAxis, m_DrawPipeDia / 2, m_ClampColor))
            colEntsJig.Add(NewLine(Point_01, Point_02, m_ClampColor))
            colEntsJig.Add(NewLine(Point_02, Point_03, m_ClampColor))
            colEntsJig.Add(NewLine(Point_03, Point_04, m_ClampColor))
            colEntsJig.Add(NewLine(Point_04, Point_02mir, m_ClampColor))
            colEntsJig.Add(NewLine(Point_02mir, Point_01mir, m_ClampColor))


            colEntsJig.Add(NewLine(Point_05, Point_06, m_TrapezeColor))
            colEntsJig.Add(NewLine(Point_06, Point_08, m_TrapezeColor))
            colEntsJig.Add(NewLine(Point_08, Point_07, m_TrapezeColor))
            colEntsJig.Add(NewLine(Point_07, Point_05, m_TrapezeColor))

            colEntsJig.Add(NewLine(Point_09, Point_10, m_TrapezeColor))
            colEntsJig.Add(NewLine(Point_10, Point_11, m_TrapezeColor))
            colEntsJig.Add(NewLine(Point_11, Point_12, m_TrapezeColor))
            colEntsJig.Add(NewLine(Point_12, Point_09, m_TrapezeColor))

            ' Side rods join the lower bar's top corners (Z −450f) to the upper bar's bottom
            ' corners (900f). The centre rod continues from the upper bar's top (1000f) to
            ' m_SupportEdim (1500f).
            colEntsJig.Add(NewLine(Point_05, Point_10, m_RodColor))
            colEntsJig.Add(NewLine(Point_07, Point_11, m_RodColor))
            colEntsJig.Add(NewLine(ptmid_03, ptmid_04, m_RodColor))

            Dim pt3Jig As New Point3d(m_PipeCenterPoint.X,
                                      m_PipeCenterPoint.Y,
                                      m_PipeCenterPoint.Z)

            Dim mt3Jig As Matrix3d = Matrix3d.Displacement(pt3Jig.GetAsVector) * m_RotMat

            For Each ent As Entity In colEntsJig
                'Provide the appropriate transformation for the current ent
                ent.TransformBy(mt3Jig)
                draw.Geometry.Draw(ent)
                ent.Dispose()
            Next
            colEntsJig.Dispose()
            Return True
        Catch ex As Exception
            LogAndPrint(ex)
            Return False
        End Try
    End Function

    Protected Function WorldDraw_5V(ByVal draw As WorldDraw) As Boolean
        Try
            Dim Point_1V_1 As New Point3d(0, m_width / 2, 0)
            Dim Point_1V_2 As New Point3d(0, Point_1V_1.Y, -(3 / 8 * m_DrawPipeDia / 2))
            ' Same clamp outline as WorldDraw_4V, except that Point_1V_3 uses +r without the width
            ' sign.
            Dim Point_1V_3 As New Point3d(0, m_DrawPipeDia / 2, -(3 / 4 * m_DrawPipeDia / 2))
            Dim Point_1V_4 As New Point3d(0, -Point_1V_3.Y, Point_1V_3.Z)
            Dim Point_1V_2mir As New Point3d(0, -Point_1V_2.Y, Point_1V_2.Z)
            Dim Point_1V_1mir As New Point3d(0, -Point_1V_1.Y, Point_1V_1.Z)
            '********2nd Frame begins********
            Dim Point_02_mid As New Point3d(0, Point_1V_1.Y, m_Trapeze2zOffset)
            ' Upper bar with its top at m_Trapeze2zOffset (1000f) and bottom corners at 900f, Y
            ' ±500f.
            Dim Point_02_mid_right As New Point3d(0, Point_02_mid.Y, Point_02_mid.Z - 100 * m_scaleFactor_MM2AcadUnits)
            Dim Point_02_mid_left As New Point3d(0, -Point_02_mid_right.Y, Point_02_mid_right.Z)
            Dim Point_12 As New Point3d(0, Point_02_mid_left.Y, Point_02_mid.Z)
            Dim Point_11_mid As New Point3d(0, 0, Point_02_mid.Z)
            Dim Point_10_mid As New Point3d(0, 0, m_SupportEdim)

            Dim colEntsJig As New DBObjectCollection
            colEntsJig.Add(NewLine(Point_1V_1, Point_1V_2, m_ClampColor))
            colEntsJig.Add(NewLine(Point_1V_2, Point_1V_3, m_ClampColor))
            colEntsJig.Add(NewLine(Point_1V_3, Point_1V_4, m_ClampColor))
            colEntsJig.Add(NewLine(Point_1V_4, Point_1V_2mir, m_ClampColor))
            colEntsJig.Add(NewLine(Point_1V_2mir, Point_1V_1mir, m_ClampColor))
            colEntsJig.Add(NewLine(Point_1V_1mir, Point_1V_1, m_ClampColor))
            ' Centre rod from the bar's top (1000f) to m_SupportEdim. Side rods run from the
            ' clamp's top corners at Z 0 to the bar's bottom corners.
            colEntsJig.Add(NewLine(Point_11_mid, Point_10_mid, m_RodColor))
            colEntsJig.Add(NewLine(Point_1V_1, Point_02_mid_right, m_RodColor))
            colEntsJig.Add(NewLine(Point_1V_1mir, Point_02_mid_left, m_RodColor))

            colEntsJig.Add(NewLine(Point_02_mid, Point_02_mid_right, m_TrapezeColor))
            colEntsJig.Add(NewLine(Point_02_mid_right, Point_02_mid_left, m_TrapezeColor))
            colEntsJig.Add(NewLine(Point_02_mid_left, Point_12, m_TrapezeColor))
            colEntsJig.Add(NewLine(Point_12, Point_02_mid, m_TrapezeColor))

            Dim pt3Jig As New Point3d(m_PipeCenterPoint.X,
                                      m_PipeCenterPoint.Y,
                                      m_PipeCenterPoint.Z)

            Dim mt3Jig As Matrix3d = Matrix3d.Displacement(pt3Jig.GetAsVector) * m_RotMat

            For Each ent As Entity In colEntsJig
                'Provide the appropriate transformation for the current ent
                ent.TransformBy(mt3Jig)
                draw.Geometry.Draw(ent)
                ent.Dispose()
            Next
            colEntsJig.Dispose()
            Return True
        Catch ex As Exception
            LogAndPrint(ex)
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Rod length set by the constructor: 350f for config 2, 650f for config 3, 1500f otherwise,
    ''' unless derived code reassigns m_SupportEdim.
    ''' </summary>
    Public ReadOnly Property SupportEdim() As Double
        Get
            Return m_SupportEdim
        End Get
    End Property


End Class
