' Stand-in for the CAD host's .NET API: namespace Autodesk.AutoCAD.Geometry.
' Points, vectors and 4x4 affine matrices with real math (matrices act on column vectors,
' translation in column 3), plus the two collections the plug-in uses. Only members the plug-in
' (or the rest of this stand-in) calls.

Namespace Autodesk.AutoCAD.Geometry

    Public Structure Point3d
        Private ReadOnly _x, _y, _z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            _x = x : _y = y : _z = z
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return _x
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return _y
            End Get
        End Property

        Public ReadOnly Property Z As Double
            Get
                Return _z
            End Get
        End Property

        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property

        ''' <summary>Coordinate by index: 0 = X, 1 = Y, 2 = Z.</summary>
        Public Function Coordinate(i As Integer) As Double
            Select Case i
                Case 0 : Return _x
                Case 1 : Return _y
                Case 2 : Return _z
            End Select
            Throw New ArgumentOutOfRangeException(NameOf(i))
        End Function

        Public Function GetAsVector() As Vector3d
            Return New Vector3d(_x, _y, _z)
        End Function

        Public Function GetVectorTo(p As Point3d) As Vector3d
            Return p - Me
        End Function

        Public Function ScaleBy(scaleFactor As Double, center As Point3d) As Point3d
            Return center + scaleFactor * (Me - center)
        End Function

        Public Function TransformBy(m As Matrix3d) As Point3d
            Return New Point3d(m(0, 0) * _x + m(0, 1) * _y + m(0, 2) * _z + m(0, 3),
                               m(1, 0) * _x + m(1, 1) * _y + m(1, 2) * _z + m(1, 3),
                               m(2, 0) * _x + m(2, 1) * _y + m(2, 2) * _z + m(2, 3))
        End Function

        ''' <summary>"(x,y,z)" in the current culture.</summary>
        Public Overrides Function ToString() As String
            Return ToString(Nothing)
        End Function

        ''' <summary>
        ''' "(x,y,z)". Numbers are written in invariant form and only the decimal sign is taken from
        ''' the provider, so the text has the same length in every culture.
        ''' </summary>
        Public Overloads Function ToString(provider As IFormatProvider) As String
            Return "(" & Fmt(_x, provider) & "," & Fmt(_y, provider) & "," & Fmt(_z, provider) & ")"
        End Function

        Private Shared Function Fmt(d As Double, provider As IFormatProvider) As String
            Dim s As String = d.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Dim sep As String = System.Globalization.NumberFormatInfo.GetInstance(provider).NumberDecimalSeparator
            If sep.Length = 1 Then s = s.Replace("."c, sep(0))
            Return s
        End Function

        Public Shared Operator *(d As Double, p As Point3d) As Point3d
            Return New Point3d(d * p._x, d * p._y, d * p._z)
        End Operator

        Public Shared Operator *(p As Point3d, d As Double) As Point3d
            Return New Point3d(d * p._x, d * p._y, d * p._z)
        End Operator

        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p._x + v.X, p._y + v.Y, p._z + v.Z)
        End Operator

        Public Shared Operator -(p As Point3d, q As Point3d) As Vector3d
            Return New Vector3d(p._x - q._x, p._y - q._y, p._z - q._z)
        End Operator

        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            ' Points are equal here only when every coordinate matches exactly, unlike the host
            ' API, whose point equality allows the global tolerance; points that differ only by
            ' rounding compare unequal in this stub.
            Return a._x = b._x AndAlso a._y = b._y AndAlso a._z = b._z
        End Operator

        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Return Not a = b
        End Operator
    End Structure

    Public Structure Vector3d
        Private ReadOnly _x, _y, _z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            _x = x : _y = y : _z = z
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return _x
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return _y
            End Get
        End Property

        Public ReadOnly Property Z As Double
            Get
                Return _z
            End Get
        End Property

        Public Shared ReadOnly Property XAxis As Vector3d
            Get
                Return New Vector3d(1, 0, 0)
            End Get
        End Property

        Public Shared ReadOnly Property YAxis As Vector3d
            Get
                Return New Vector3d(0, 1, 0)
            End Get
        End Property

        Public Shared ReadOnly Property ZAxis As Vector3d
            Get
                Return New Vector3d(0, 0, 1)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return System.Math.Sqrt(_x * _x + _y * _y + _z * _z)
            End Get
        End Property

        Public Function IsZeroLength() As Boolean
            Return Length <= 0.0000000001
        End Function

        Public Function DotProduct(v As Vector3d) As Double
            Return _x * v._x + _y * v._y + _z * v._z
        End Function

        Public Function CrossProduct(v As Vector3d) As Vector3d
            Return New Vector3d(_y * v._z - _z * v._y, _z * v._x - _x * v._z, _x * v._y - _y * v._x)
        End Function

        ''' <summary>Unit vector in the same direction; a zero vector stays zero.</summary>
        Public Function GetNormal() As Vector3d
            Dim l As Double = Length
            If l = 0 Then Return Me
            Return New Vector3d(_x / l, _y / l, _z / l)
        End Function

        ''' <summary>Unsigned angle between the vectors, 0..pi (0 if either is zero).</summary>
        Public Function GetAngleTo(v As Vector3d) As Double
            Dim l As Double = Length * v.Length
            If l = 0 Then Return 0
            Return System.Math.Acos(System.Math.Max(-1.0, System.Math.Min(1.0, DotProduct(v) / l)))
        End Function

        ''' <summary>Angle from this vector to v, 0..2pi, counter-clockwise seen from the tip of referenceVector.</summary>
        Public Function GetAngleTo(v As Vector3d, referenceVector As Vector3d) As Double
            Dim a As Double = GetAngleTo(v)
            Return If(CrossProduct(v).DotProduct(referenceVector) < 0, 2 * System.Math.PI - a, a)
        End Function

        ''' <summary>True for parallel and anti-parallel vectors; False if either is zero.</summary>
        Public Function IsParallelTo(v As Vector3d) As Boolean
            If IsZeroLength() OrElse v.IsZeroLength() Then Return False
            Return GetNormal().CrossProduct(v.GetNormal()).Length <= 0.0000000001
        End Function

        ''' <summary>Applies the linear part of m (no translation).</summary>
        Public Function TransformBy(m As Matrix3d) As Vector3d
            Return New Vector3d(m(0, 0) * _x + m(0, 1) * _y + m(0, 2) * _z,
                                m(1, 0) * _x + m(1, 1) * _y + m(1, 2) * _z,
                                m(2, 0) * _x + m(2, 1) * _y + m(2, 2) * _z)
        End Function

        Public Shared Operator *(d As Double, v As Vector3d) As Vector3d
            Return New Vector3d(d * v._x, d * v._y, d * v._z)
        End Operator
        Public Shared Operator *(v As Vector3d, d As Double) As Vector3d
            Return d * v
        End Operator

        Public Shared Operator -(a As Vector3d) As Vector3d
            Return New Vector3d(-a._x, -a._y, -a._z)
        End Operator

        Public Shared Operator -(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a._x - b._x, a._y - b._y, a._z - b._z)
        End Operator
    End Structure

    ''' <summary>
    ''' 4x4 matrix acting on column vectors (p' = M * p, translation in column 3). The default value
    ''' (Nothing) is the zero matrix.
    ''' </summary>
    Public Structure Matrix3d
        Private ReadOnly _m As Double() ' row-major, 16 elements; Nothing = zero matrix

        ''' <summary>16 doubles, row-major: data(row * 4 + column).</summary>
        Public Sub New(data As Double())
            _m = CType(data.Clone(), Double())
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Double
            Get
                If _m Is Nothing Then Return 0
                Return _m(row * 4 + column)
            End Get
        End Property

        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d({1.0, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
            End Get
        End Property

        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Return New Matrix3d({1.0, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1})
        End Function

        ''' <summary>Uniform scaling about center.</summary>
        Public Shared Function Scaling(scaleAll As Double, center As Point3d) As Matrix3d
            Dim t As Double = 1 - scaleAll
            Return New Matrix3d({scaleAll, 0, 0, t * center.X, 0, scaleAll, 0, t * center.Y,
                                 0, 0, scaleAll, t * center.Z, 0, 0, 0, 1})
        End Function

        ''' <summary>Right-hand rotation by angle (radians) about axis through center.</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim k As Vector3d = axis.GetNormal()
            Dim c As Double = System.Math.Cos(angle), s As Double = System.Math.Sin(angle), t As Double = 1 - c
            Dim x As Double = k.X, y As Double = k.Y, z As Double = k.Z
            Dim r As New Matrix3d({t * x * x + c, t * x * y - s * z, t * x * z + s * y, 0,
                                   t * x * y + s * z, t * y * y + c, t * y * z - s * x, 0,
                                   t * x * z - s * y, t * y * z + s * x, t * z * z + c, 0,
                                   0, 0, 0, 1})
            Return Displacement(center.GetAsVector()) * r * Displacement(-center.GetAsVector())
        End Function

        ''' <summary>
        ''' Maps coordinate system "from" onto "to": a point with coordinates (a,b,c) in "from" goes to
        ''' the point with coordinates (a,b,c) in "to". M = T(to) * [to axes] * [from axes]^-1 * T(-from).
        ''' </summary>
        Public Shared Function AlignCoordinateSystem(fromOrigin As Point3d, fromXAxis As Vector3d, fromYAxis As Vector3d, fromZAxis As Vector3d,
                                                     toOrigin As Point3d, toXAxis As Vector3d, toYAxis As Vector3d, toZAxis As Vector3d) As Matrix3d
            Return Frame(toOrigin, toXAxis, toYAxis, toZAxis) * Frame(fromOrigin, fromXAxis, fromYAxis, fromZAxis).Inverse()
        End Function

        ' Matrix with the axes as columns 0..2 and the origin as column 3.
        Private Shared Function Frame(o As Point3d, x As Vector3d, y As Vector3d, z As Vector3d) As Matrix3d
            Return New Matrix3d({x.X, y.X, z.X, o.X, x.Y, y.Y, z.Y, o.Y, x.Z, y.Z, z.Z, o.Z, 0, 0, 0, 1})
        End Function

        ''' <summary>Inverse by Gauss-Jordan elimination with partial pivoting.</summary>
        Public Function Inverse() As Matrix3d
            Dim a(3, 7) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    a(i, j) = Me(i, j)
                Next
                a(i, i + 4) = 1
            Next
            For col As Integer = 0 To 3
                Dim p As Integer = col
                For i As Integer = col + 1 To 3
                    If System.Math.Abs(a(i, col)) > System.Math.Abs(a(p, col)) Then p = i
                Next
                If System.Math.Abs(a(p, col)) < 1.0E-300 Then Throw New ArithmeticException("Matrix3d is singular.")
                For j As Integer = 0 To 7
                    Dim tmp As Double = a(col, j) : a(col, j) = a(p, j) : a(p, j) = tmp
                Next
                Dim piv As Double = a(col, col)
                For j As Integer = 0 To 7
                    a(col, j) /= piv
                Next
                For i As Integer = 0 To 3
                    If i <> col AndAlso a(i, col) <> 0 Then
                        Dim f As Double = a(i, col)
                        For j As Integer = 0 To 7
                            a(i, j) -= f * a(col, j)
                        Next
                    End If
                Next
            Next
            Dim r(15) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    r(i * 4 + j) = a(i, j + 4)
                Next
            Next
            Return New Matrix3d(r)
        End Function

        ''' <summary>Ordinary product: (a * b) applies b first, then a.</summary>
        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim r(15) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    Dim s As Double = 0
                    For k As Integer = 0 To 3
                        s += a(i, k) * b(k, j)
                    Next
                    r(i * 4 + j) = s
                Next
            Next
            Return New Matrix3d(r)
        End Operator
    End Structure

    Public Structure CoordinateSystem3d
        Private ReadOnly _origin As Point3d
        Private ReadOnly _x, _y, _z As Vector3d

        ''' <summary>Z axis = X x Y (normalised).</summary>
        Public Sub New(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d)
            _origin = origin : _x = xAxis : _y = yAxis : _z = xAxis.CrossProduct(yAxis).GetNormal()
        End Sub

        Public ReadOnly Property Origin As Point3d
            Get
                Return _origin
            End Get
        End Property

        Public ReadOnly Property Xaxis As Vector3d
            Get
                Return _x
            End Get
        End Property

        Public ReadOnly Property Yaxis As Vector3d
            Get
                Return _y
            End Get
        End Property

        Public ReadOnly Property Zaxis As Vector3d
            Get
                Return _z
            End Get
        End Property
    End Structure

    Public Class Point3dCollection
        Inherits Autodesk.AutoCAD.Runtime.DisposableWrapper
        Implements IEnumerable(Of Point3d)

        Private ReadOnly _items As New List(Of Point3d)

        Public Sub New()
        End Sub

        Public Function Add(p As Point3d) As Integer
            _items.Add(p)
            Return _items.Count - 1
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Point3d
            Get
                Return _items(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Point3d) Implements IEnumerable(Of Point3d).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    ''' <summary>Viewport number list for transient graphics; the plug-in only creates an empty one.</summary>
    Public Class IntegerCollection
        Inherits Autodesk.AutoCAD.Runtime.DisposableWrapper

        ''' <summary>
        ''' This collection stores nothing and has no members beyond the constructor, unlike the
        ''' host API's IntegerCollection, which holds integers and offers Add and Count.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class

End Namespace
