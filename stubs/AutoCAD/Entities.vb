' Stand-in for the CAD host's .NET API: entities (namespace Autodesk.AutoCAD.DatabaseServices).
' Curves, text and regions keep their defining geometry and transform it; Solid3d has no geometry
' kernel: it records the operations asked of it and keeps an axis-aligned bounding box.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>
    ''' Entity geometry for the host's database namespace. Each entity type keeps its defining
    ''' points, and Entity.GeometricExtents builds an axis-aligned box from the points each type
    ''' supplies through SamplePoints. TransformBy moves those defining values.
    ''' Region.CreateFromCurves gathers curve samples into one boundary and derives its normal.
    ''' Solid3d and BlockReference take their boxes from a stored box or from the block's entities
    ''' instead.
    ''' </summary>
    Public Enum Poly3dType
        SimplePoly = 0
        QuadSplinePoly = 1
        CubicSplinePoly = 2
    End Enum

    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
        TextAlign = 3
        TextMid = 4
        TextFit = 5
    End Enum

    Public Enum TextVerticalMode
        TextBase = 0
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum

    Public Enum BooleanOperationType
        BoolUnite = 0
        BoolIntersect = 1
        BoolSubtract = 2
    End Enum

    Public Structure Extents3d
        Private m_Min, m_Max As Point3d
        Public Sub New(min As Point3d, max As Point3d)
            m_Min = min : m_Max = max
        End Sub
        Public ReadOnly Property MinPoint As Point3d
            Get
                Return m_Min
            End Get
        End Property
        Public ReadOnly Property MaxPoint As Point3d
            Get
                Return m_Max
            End Get
        End Property
        Private Sub SetTo(e As Extents3d)
            m_Min = e.m_Min : m_Max = e.m_Max
        End Sub
        ''' <summary>Box around points (origin box for none).</summary>
        Friend Shared Function Around(points As IEnumerable(Of Point3d)) As Extents3d
            If Not points.Any() Then Return New Extents3d()
            Return New Extents3d(New Point3d(points.Min(Function(p) p.X), points.Min(Function(p) p.Y), points.Min(Function(p) p.Z)),
                                 New Point3d(points.Max(Function(p) p.X), points.Max(Function(p) p.Y), points.Max(Function(p) p.Z)))
        End Function
        Friend Function Corners() As Point3d()
            Dim a = MinPoint, b = MaxPoint
            Return {a, New Point3d(b.X, a.Y, a.Z), New Point3d(a.X, b.Y, a.Z), New Point3d(b.X, b.Y, a.Z),
                    New Point3d(a.X, a.Y, b.Z), New Point3d(b.X, a.Y, b.Z), New Point3d(a.X, b.Y, b.Z), b}
        End Function
        Public Sub AddPoint(p As Point3d)
            SetTo(Around({MinPoint, MaxPoint, p}))
        End Sub
        Public Sub AddExtents(e As Extents3d)
            SetTo(Around({MinPoint, MaxPoint, e.MinPoint, e.MaxPoint}))
        End Sub
        ''' <summary>Mutates: the box around the transformed corners.</summary>
        Public Sub TransformBy(m As Matrix3d)
            SetTo(Around(Corners().Select(Function(p) p.TransformBy(m))))
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & MinPoint.ToString() & "," & MaxPoint.ToString() & ")"
        End Function
    End Structure

    ''' <summary>Layer (must exist in the drawing), colour, transform and extents.</summary>
    Public MustInherit Class Entity
        Inherits DBObject
        Private m_Layer As String = "0"
        Public Property ColorIndex As Integer = 256
        Public Property Layer As String
            Get
                Return m_Layer
            End Get
            Set(value As String)
                Dim db As Database = If(Database, HostApplicationServices.WorkingDatabase)
                If db IsNot Nothing AndAlso Not db.LayerExists(value) Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, "Layer not found: " & value)
                m_Layer = value
            End Set
        End Property
        ''' <summary>
        ''' The base body does nothing, so an entity type without its own override is left unmoved,
        ''' whereas in the host every entity transforms its geometry.
        ''' </summary>
        Public Overridable Sub TransformBy(m As Matrix3d)
        End Sub
        Public Overridable ReadOnly Property GeometricExtents As Extents3d
            Get
                Return Extents3d.Around(SamplePoints())
            End Get
        End Property
        ''' <summary>What LIST shows of the entity after its layer: its extents, or a host type's own data.</summary>
        Friend Overridable Function ListText() As String
            Return "  extents=" & Internal.HostLink.Pt(GeometricExtents.MinPoint) & "-" & Internal.HostLink.Pt(GeometricExtents.MaxPoint)
        End Function
        ''' <summary>Points on the entity (for extents and region normals).</summary>
        Friend Overridable Function SamplePoints() As List(Of Point3d)
            Return New List(Of Point3d)
        End Function
    End Class

    Public MustInherit Class Curve
        Inherits Entity
        Public Overridable ReadOnly Property StartPoint As Point3d
        Public Overridable ReadOnly Property EndPoint As Point3d
    End Class

    Public Class Line
        Inherits Curve
        Private m_Start, m_End As Point3d
        Public Sub New()
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            m_Start = pointer1 : m_End = pointer2
        End Sub
        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return m_Start
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return m_End
            End Get
        End Property
        Public Overrides Sub TransformBy(m As Matrix3d)
            m_Start = m_Start.TransformBy(m) : m_End = m_End.TransformBy(m)
        End Sub
        Friend Overrides Function SamplePoints() As List(Of Point3d)
            Return New List(Of Point3d) From {m_Start, m_End}
        End Function
    End Class

    ''' <summary>Circle and arc: centre, normal, radius; the arc's angles are measured in its object coordinate
    ''' system (the host's arbitrary-axis rule).</summary>
    Public Class Circle
        Inherits Curve
        Public Property Center As Point3d
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Radius As Double
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            Me.Center = center : Me.Normal = normal.GetNormal() : Me.Radius = radius
        End Sub
        Friend Shared Function OcsXAxis(n As Vector3d) As Vector3d
            If Math.Abs(n.X) < 1 / 64.0 AndAlso Math.Abs(n.Y) < 1 / 64.0 Then Return Vector3d.YAxis.CrossProduct(n).GetNormal()
            Return Vector3d.ZAxis.CrossProduct(n).GetNormal()
        End Function
        Friend Function PointAt(angle As Double) As Point3d
            Dim ax As Vector3d = OcsXAxis(Normal), ay As Vector3d = Normal.CrossProduct(ax)
            Return Center + (Radius * Math.Cos(angle)) * ax + (Radius * Math.Sin(angle)) * ay
        End Function
        Friend Function AngleOf(p As Point3d) As Double
            Dim ax As Vector3d = OcsXAxis(Normal), ay As Vector3d = Normal.CrossProduct(ax), v As Vector3d = p - Center
            Dim a As Double = Math.Atan2(v.DotProduct(ay), v.DotProduct(ax))
            Return If(a < 0, a + 2 * Math.PI, a)
        End Function
        Friend Overridable ReadOnly Property Sweep As Double
            Get
                Return 2 * Math.PI
            End Get
        End Property
        Friend Overridable ReadOnly Property StartAngleValue As Double
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return PointAt(StartAngleValue)
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return PointAt(StartAngleValue + Sweep)
            End Get
        End Property
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim rim As Point3d = PointAt(0).TransformBy(m)
            Center = Center.TransformBy(m)
            Normal = Normal.TransformBy(m).GetNormal()
            Radius = (rim - Center).Length
        End Sub
        Friend Overrides Function SamplePoints() As List(Of Point3d)
            Dim pts As New List(Of Point3d)
            For i As Integer = 0 To 16
                pts.Add(PointAt(StartAngleValue + Sweep * i / 16))
            Next
            Return pts
        End Function
    End Class

    Public Class Arc
        Inherits Circle
        Public Property StartAngle As Double
        Public Property EndAngle As Double
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double, startAngle As Double, endAngle As Double)
            MyBase.New(center, normal, radius)
            Me.StartAngle = startAngle : Me.EndAngle = endAngle
        End Sub
        Friend Overrides ReadOnly Property StartAngleValue As Double
            Get
                Return StartAngle
            End Get
        End Property
        Friend Overrides ReadOnly Property Sweep As Double
            Get
                Dim s As Double = EndAngle - StartAngle
                While s <= 0 : s += 2 * Math.PI : End While
                While s > 2 * Math.PI : s -= 2 * Math.PI : End While
                Return s
            End Get
        End Property
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim p1 As Point3d = StartPoint.TransformBy(m), p2 As Point3d = EndPoint.TransformBy(m)
            MyBase.TransformBy(m)
            StartAngle = AngleOf(p1) : EndAngle = AngleOf(p2)
        End Sub
    End Class

    Public Class Polyline3d
        Inherits Curve
        Private m_Points As Point3d()
        ''' <summary>
        ''' Read-only here, while the host's Polyline3d.Closed can also be set.
        ''' </summary>
        Public ReadOnly Property Closed As Boolean
        Public Sub New()
            m_Points = {}
        End Sub
        ''' <summary>
        ''' The type argument is ignored and the vertices are kept as a plain polyline, whereas the
        ''' host fits a quadratic or cubic spline for QuadSplinePoly and CubicSplinePoly.
        ''' </summary>
        Public Sub New(type As Poly3dType, vertices As Point3dCollection, closed As Boolean)
            m_Points = vertices.Cast(Of Point3d)().ToArray()
            Me.Closed = closed
        End Sub
        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return m_Points.FirstOrDefault()
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return If(Closed, StartPoint, m_Points.LastOrDefault())
            End Get
        End Property
        Public Overrides Sub TransformBy(m As Matrix3d)
            m_Points = m_Points.Select(Function(p) p.TransformBy(m)).ToArray()
        End Sub
        Friend Overrides Function SamplePoints() As List(Of Point3d)
            Return m_Points.ToList()
        End Function
    End Class

    Public Class DBText
        Inherits Entity
        Public Property Position As Point3d
        Public Property AlignmentPoint As Point3d
        Public Property Height As Double = 2.5
        Public Property Rotation As Double
        Public Property TextString As String = ""
        Public Property HorizontalMode As TextHorizontalMode
        Public Property VerticalMode As TextVerticalMode
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Height is left as it is, so a scaling transform changes only positions and rotation,
        ''' while the host also scales the text height.
        ''' </summary>
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim dir As Vector3d = New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0).TransformBy(m)
            Position = Position.TransformBy(m) : AlignmentPoint = AlignmentPoint.TransformBy(m)
            Rotation = Math.Atan2(dir.Y, dir.X)
        End Sub
        ''' <summary>
        ''' Only the two anchor points are sampled, so the extents do not cover the characters,
        ''' unlike the host, whose extents enclose the drawn text.
        ''' </summary>
        Friend Overrides Function SamplePoints() As List(Of Point3d)
            Return New List(Of Point3d) From {Position, AlignmentPoint}
        End Function
    End Class

    ''' <summary>A planar area bounded by curves; keeps the boundary points and the normal (Newell's method).</summary>
    Public Class Region
        Inherits Entity
        Private m_Points As Point3d()
        Public ReadOnly Property Normal As Vector3d
        Public Sub New()
            m_Points = {}
            Normal = Vector3d.ZAxis
        End Sub

        ''' <summary>One region from the curves of one closed loop (curves in loop order).</summary>
        Public Shared Function CreateFromCurves(curves As DBObjectCollection) As DBObjectCollection
            Dim pts As New List(Of Point3d)
            Dim circle As Circle = Nothing
            For Each c As Curve In curves
                If c.GetType() Is GetType(Circle) Then circle = DirectCast(c, Circle)
                Dim sp As List(Of Point3d) = c.SamplePoints()
                If TypeOf c Is Line AndAlso pts.Count > 0 AndAlso (pts(pts.Count - 1) - sp(1)).Length < (pts(pts.Count - 1) - sp(0)).Length Then sp.Reverse()
                pts.AddRange(sp)
            Next
            If pts.Count = 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "No curves")
            Dim r As New Region() With {.m_Points = pts.ToArray()}
            If circle IsNot Nothing AndAlso curves.Count = 1 Then
                r._Normal = circle.Normal
            Else
                Dim nx, ny, nz As Double
                For i As Integer = 0 To pts.Count - 1
                    Dim a As Point3d = pts(i), b As Point3d = pts((i + 1) Mod pts.Count)
                    nx += (a.Y - b.Y) * (a.Z + b.Z) : ny += (a.Z - b.Z) * (a.X + b.X) : nz += (a.X - b.X) * (a.Y + b.Y)
                Next
                Dim n As New Vector3d(nx, ny, nz)
                If n.IsZeroLength() Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "Curves are not a planar loop")
                r._Normal = n.GetNormal()
            End If
            Dim res As New DBObjectCollection()
            res.Add(r)
            Return res
        End Function

        Public Overrides Sub TransformBy(m As Matrix3d)
            m_Points = m_Points.Select(Function(p) p.TransformBy(m)).ToArray()
            _Normal = Normal.TransformBy(m).GetNormal()
        End Sub
        Friend Overrides Function SamplePoints() As List(Of Point3d)
            Return m_Points.ToList()
        End Function
    End Class

    Public Structure Solid3dMassProperties
        Public ReadOnly Property Extents As Extents3d
        Friend Sub New(e As Extents3d)
            Extents = e
        End Sub
    End Structure

    ''' <summary>No geometry kernel: History lists the operations asked of the solid; the extents are an
    ''' axis-aligned box (union for unite, unchanged for subtract, box of the 8 transformed corners).</summary>
    Public Class Solid3d
        Inherits Entity
        Private m_Box As Extents3d
        Private m_HasBox As Boolean
        Private m_History As New List(Of String)
        Public Sub New()
        End Sub

        Public ReadOnly Property History As IList(Of String)
            Get
                Return m_History.AsReadOnly()
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return Not m_HasBox
            End Get
        End Property

        Private Sub SetBox(pts As IEnumerable(Of Point3d), entry As String)
            m_Box = Extents3d.Around(pts) : m_HasBox = True
            m_History.Add(entry)
        End Sub

        Public Sub CreateFrustum(height As Double, xRadius As Double, yRadius As Double, topXRadius As Double)
            Dim rx As Double = Math.Max(xRadius, topXRadius), ry As Double = Math.Max(yRadius, If(xRadius = 0, 0, topXRadius * yRadius / xRadius))
            SetBox({New Point3d(-rx, -ry, -height / 2), New Point3d(rx, ry, height / 2)}, String.Format(Inv, "Frustum h={0} rx={1} ry={2} top={3}", height, xRadius, yRadius, topXRadius))
        End Sub

        ''' <summary>
        ''' taperAngle only goes into History. The box spans the region's points plus those points
        ''' moved by height along the normal, while the host tapers the side faces.
        ''' </summary>
        Public Sub Extrude(region As Region, height As Double, taperAngle As Double)
            Dim pts As List(Of Point3d) = region.SamplePoints()
            Dim d As Vector3d = height * region.Normal
            SetBox(pts.Concat(pts.Select(Function(p) p + d)), String.Format(Inv, "Extrude h={0} taper={1}", height, taperAngle))
        End Sub

        Public Sub Revolve(region As Region, axisPoint As Point3d, axisDir As Vector3d, angleOfRevolution As Double)
            Dim a As Vector3d = axisDir.GetNormal()
            Dim pts As New List(Of Point3d)
            For Each p In region.SamplePoints()
                Dim v As Vector3d = p - axisPoint
                Dim c As Point3d = axisPoint + v.DotProduct(a) * a
                Dim r As Double = (p - c).Length
                Dim e As New Vector3d(r * Math.Sqrt(Math.Max(0, 1 - a.X * a.X)), r * Math.Sqrt(Math.Max(0, 1 - a.Y * a.Y)), r * Math.Sqrt(Math.Max(0, 1 - a.Z * a.Z)))
                pts.Add(c + e) : pts.Add(c + (-e))
            Next
            SetBox(pts, String.Format(Inv, "Revolve angle={0}", angleOfRevolution))
        End Sub

        ''' <summary>Combines with solid; solid is left empty (as the host does).</summary>
        Public Sub BooleanOperation(operation As BooleanOperationType, solid As Solid3d)
            Dim entry As String = operation.ToString() & " [" & String.Join("; ", solid.m_History) & "]"
            If operation = BooleanOperationType.BoolUnite AndAlso solid.m_HasBox Then
                If m_HasBox Then m_Box.AddExtents(solid.m_Box) Else m_Box = solid.m_Box
                m_HasBox = True
            ElseIf operation = BooleanOperationType.BoolIntersect AndAlso m_HasBox AndAlso solid.m_HasBox Then
                Dim a = m_Box, b = solid.m_Box
                m_Box = New Extents3d(New Point3d(Math.Max(a.MinPoint.X, b.MinPoint.X), Math.Max(a.MinPoint.Y, b.MinPoint.Y), Math.Max(a.MinPoint.Z, b.MinPoint.Z)),
                                      New Point3d(Math.Min(a.MaxPoint.X, b.MaxPoint.X), Math.Min(a.MaxPoint.Y, b.MaxPoint.Y), Math.Min(a.MaxPoint.Z, b.MaxPoint.Z)))
            End If
            m_History.Add(entry)
            solid.m_HasBox = False : solid.m_History.Clear()
        End Sub

        Public Overrides Sub TransformBy(m As Matrix3d)
            If m_HasBox Then m_Box.TransformBy(m)
            m_History.Add("Transform")
        End Sub

        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Return m_Box
            End Get
        End Property

        Public ReadOnly Property MassProperties As Solid3dMassProperties
            Get
                Return New Solid3dMassProperties(m_Box)
            End Get
        End Property

        Public Overrides Function Clone() As Object
            Dim c As Solid3d = DirectCast(MyBase.Clone(), Solid3d)
            c.m_History = New List(Of String)(m_History)
            Return c
        End Function

        Private Shared ReadOnly Inv As IFormatProvider = Globalization.CultureInfo.InvariantCulture
    End Class

    ''' <summary>An insert of a block definition: position and orientation live in BlockTransform.</summary>
    Public Class BlockReference
        Inherits Entity
        Public ReadOnly Property BlockTableRecord As ObjectId
        Public ReadOnly Property BlockTransform As Matrix3d
        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Me.BlockTableRecord = blockTableRecord
            BlockTransform = Matrix3d.Displacement(position.GetAsVector())
        End Sub
        Public Property Position As Point3d
            Get
                Return Point3d.Origin.TransformBy(BlockTransform)
            End Get
            Set(value As Point3d)
                _BlockTransform = Matrix3d.Displacement(value - Position) * BlockTransform
            End Set
        End Property
        ''' <summary>Angle of the block's X axis in the XY plane, 0..2π.</summary>
        Public ReadOnly Property Rotation As Double
            Get
                Dim v As Vector3d = Vector3d.XAxis.TransformBy(BlockTransform)
                Dim a As Double = Math.Atan2(v.Y, v.X)
                Return If(a < 0, a + 2 * Math.PI, a)
            End Get
        End Property
        Public ReadOnly Property Normal As Vector3d
            Get
                Return Vector3d.ZAxis.TransformBy(BlockTransform).GetNormal()
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Dim btr As BlockTableRecord = TryCast(BlockTableRecord.Target, BlockTableRecord)
                Return If(btr Is Nothing, "", btr.Name)
            End Get
        End Property
        Public Overrides Sub TransformBy(m As Matrix3d)
            _BlockTransform = m * BlockTransform
        End Sub
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim btr As BlockTableRecord = TryCast(BlockTableRecord.Target, BlockTableRecord)
                Dim pts As New List(Of Point3d)
                If btr IsNot Nothing Then
                    For Each id As ObjectId In btr
                        Dim e As Entity = TryCast(id.Target, Entity)
                        If e IsNot Nothing Then pts.AddRange(e.GeometricExtents.Corners().Select(Function(p) p.TransformBy(BlockTransform)))
                    Next
                End If
                If pts.Count = 0 Then pts.Add(Position)
                Return Extents3d.Around(pts)
            End Get
        End Property
    End Class

End Namespace
