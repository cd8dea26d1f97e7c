' Stand-in for the CAD host's geometry library (DSCGEOMCOMLib): plain 3D arithmetic in millimetres.
Namespace DSCGEOMCOMLib

    ' What points and vectors share: three coordinates, printed rounded to 0.1.
    Partial Public MustInherit Class Coords3d
        Public x, y, z As Double

        Public Sub Create(x As Double, y As Double, z As Double)
            Me.x = x : Me.y = y : Me.z = z
        End Sub

        Public Sub setFrom(c As Coords3d)
            Create(c.x, c.y, c.z)
        End Sub

        Public Overrides Function ToString() As String
            Return "(" & Fmt(x) & "," & Fmt(y) & "," & Fmt(z) & ")"
        End Function

        Friend Shared Function Fmt(v As Double) As String
            Dim r = Math.Round(v, 1)
            If r = 0 Then r = 0
            Return r.ToString("0.#", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    Partial Public Class Point3d
        Inherits Coords3d

        Public Sub Add(v As Vector3d)
            Create(x + v.x, y + v.y, z + v.z)
        End Sub

        Public Function Subtract(p As Point3d) As Vector3d
            Return Vector3d.Make(x - p.x, y - p.y, z - p.z)
        End Function

        Public Function DistanceTo(p As Point3d) As Double
            Return Subtract(p).Length
        End Function

        Public Sub TransformBy(m As Matrix3d)
            Dim r = m.Apply(x, y, z, 1)
            Create(r(0), r(1), r(2))
        End Sub

        ' Moves the point onto the plane along the plane's normal.
        Public Sub orthoProject(pl As plane)
            Dim d = Subtract(pl.Point).Dot(pl.Normal)
            Create(x - d * pl.Normal.x, y - d * pl.Normal.y, z - d * pl.Normal.z)
        End Sub

        Friend Function Copy() As Point3d
            Return Make(x, y, z)
        End Function

        Friend Shared Function Make(x As Double, y As Double, z As Double) As Point3d
            Dim p As New Point3d
            p.Create(x, y, z)
            Return p
        End Function
    End Class

    Partial Public Class Point3dClass
        Inherits Point3d
    End Class

    Partial Public Class Vector3d
        Inherits Coords3d

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(x * x + y * y + z * z)
            End Get
        End Property

        Public Sub Normalize()
            Dim l = Length
            If l > 0 Then Create(x / l, y / l, z / l)
        End Sub

        Public Sub Multiply(f As Double)
            Create(x * f, y * f, z * f)
        End Sub

        Public Function CrossProduct(v As Vector3d) As Vector3d
            Return Make(y * v.z - z * v.y, z * v.x - x * v.z, x * v.y - y * v.x)
        End Function

        ' A world axis well away from this direction, to build a square one from.
        Friend Function AxisAcross() As Vector3d
            Return If(Math.Abs(z) < 0.9, Make(0, 0, 1), Make(1, 0, 0))
        End Function

        Friend Function Dot(v As Vector3d) As Double
            Return x * v.x + y * v.y + z * v.z
        End Function

        ' Angle between the two vectors in radians, 0..pi.
        Public Function GetAngle(v As Vector3d) As Double
            Return Math.Atan2(CrossProduct(v).Length, Dot(v))
        End Function

        ' Parallel in either sense.
        Public Function IsParallelTo(v As Vector3d) As Boolean
            Dim l = Length * v.Length
            Return l > 0 AndAlso CrossProduct(v).Length <= 0.0001 * l
        End Function

        ' Parallel and in the same sense.
        Public Function IsParallelWith(v As Vector3d) As Boolean
            Return IsParallelTo(v) AndAlso Dot(v) > 0
        End Function

        ' Rotates only; a matrix's translation does not move a vector.
        Public Sub TransformBy(m As Matrix3d)
            Dim r = m.Apply(x, y, z, 0)
            Create(r(0), r(1), r(2))
        End Sub

        ' Drops the component along the plane's normal.
        Public Sub Project(pl As plane)
            Dim d = Dot(pl.Normal)
            Create(x - d * pl.Normal.x, y - d * pl.Normal.y, z - d * pl.Normal.z)
        End Sub

        ' Rotates about the axis by the angle (right hand, radians).
        Public Sub RotateBy(axis As Vector3d, angle As Double)
            Dim k = axis.Copy()
            k.Normalize()
            Dim c = Math.Cos(angle), s = Math.Sin(angle), kv = k.Dot(Me)
            Dim kx = k.CrossProduct(Me)
            Create(x * c + kx.x * s + k.x * kv * (1 - c), y * c + kx.y * s + k.y * kv * (1 - c), z * c + kx.z * s + k.z * kv * (1 - c))
        End Sub

        Friend Function Copy() As Vector3d
            Return Make(x, y, z)
        End Function

        Friend Shared Function Make(x As Double, y As Double, z As Double) As Vector3d
            Dim v As New Vector3d
            v.Create(x, y, z)
            Return v
        End Function
    End Class

    Partial Public Class Vector3dClass
        Inherits Vector3d
    End Class

    Public Interface IMatrix3d
        ReadOnly Property Inverse As Matrix3d
    End Interface

    ' An affine map: rows 0..2 of a 4x4 matrix (last row 0 0 0 1).
    Partial Public Class Matrix3d
        Implements IMatrix3d
        Friend m(2, 3) As Double

        Public Sub New()
            m(0, 0) = 1 : m(1, 1) = 1 : m(2, 2) = 1
        End Sub

        Friend Function Apply(x As Double, y As Double, z As Double, w As Double) As Double()
            Dim r(2) As Double
            For i = 0 To 2
                r(i) = m(i, 0) * x + m(i, 1) * y + m(i, 2) * z + m(i, 3) * w
            Next
            Return r
        End Function

        ' The rotation part is orthonormal for a CS, but the general 3x3 inverse is used.
        Public ReadOnly Property Inverse As Matrix3d Implements IMatrix3d.Inverse
            Get
                Dim a = m
                Dim det = a(0, 0) * (a(1, 1) * a(2, 2) - a(1, 2) * a(2, 1)) - a(0, 1) * (a(1, 0) * a(2, 2) - a(1, 2) * a(2, 0)) + a(0, 2) * (a(1, 0) * a(2, 1) - a(1, 1) * a(2, 0))
                Dim r As New Matrix3d
                For i = 0 To 2
                    For j = 0 To 2
                        Dim i1 = (j + 1) Mod 3, i2 = (j + 2) Mod 3, j1 = (i + 1) Mod 3, j2 = (i + 2) Mod 3
                        r.m(i, j) = (a(i1, j1) * a(i2, j2) - a(i1, j2) * a(i2, j1)) / det
                    Next
                Next
                For i = 0 To 2
                    r.m(i, 3) = -(r.m(i, 0) * a(0, 3) + r.m(i, 1) * a(1, 3) + r.m(i, 2) * a(2, 3))
                Next
                Return r
            End Get
        End Property
    End Class

    Partial Public Class CS3d
        Private m_Origin As New Point3d
        Private m_X As Vector3d = Vector3d.Make(1, 0, 0)
        Private m_Y As Vector3d = Vector3d.Make(0, 1, 0)
        Private m_Z As Vector3d = Vector3d.Make(0, 0, 1)

        Public Sub setFrom(cs As CS3d)
            m_Origin = cs.m_Origin.Copy() : m_X = cs.m_X.Copy() : m_Y = cs.m_Y.Copy() : m_Z = cs.m_Z.Copy()
        End Sub

        Public Property Origin As Point3d
            Get
                Return m_Origin.Copy()
            End Get
            Set(value As Point3d)
                m_Origin = value.Copy()
            End Set
        End Property

        Public Property XAxis As Vector3d
            Get
                Return m_X.Copy()
            End Get
            Set(value As Vector3d)
                m_X = value.Copy()
            End Set
        End Property

        Public Property YAxis As Vector3d
            Get
                Return m_Y.Copy()
            End Get
            Set(value As Vector3d)
                m_Y = value.Copy()
            End Set
        End Property

        Public Property ZAxis As Vector3d
            Get
                Return m_Z.Copy()
            End Get
            Set(value As Vector3d)
                m_Z = value.Copy()
            End Set
        End Property

        ' Maps local coordinates to world coordinates.
        Public ReadOnly Property Matrix3d As Matrix3d
            Get
                Dim r As New Matrix3d
                Dim axes = {m_X, m_Y, m_Z}
                For j = 0 To 2
                    r.m(0, j) = axes(j).x : r.m(1, j) = axes(j).y : r.m(2, j) = axes(j).z
                Next
                r.m(0, 3) = m_Origin.x : r.m(1, 3) = m_Origin.y : r.m(2, 3) = m_Origin.z
                Return r
            End Get
        End Property

        ' v is given in this CS's own axes.
        Public Sub TranslateCS(v As Vector3d)
            m_Origin.Create(m_Origin.x + v.x * m_X.x + v.y * m_Y.x + v.z * m_Z.x,
                            m_Origin.y + v.x * m_X.y + v.y * m_Y.y + v.z * m_Z.y,
                            m_Origin.z + v.x * m_X.z + v.y * m_Y.z + v.z * m_Z.z)
        End Sub

        ' Each rotation turns the CS about its own axis through its origin (right hand, radians).
        Public Sub RotateCSAroundX(angle As Double)
            m_Y.RotateBy(m_X, angle) : m_Z.RotateBy(m_X, angle)
        End Sub

        Public Sub RotateCSAroundY(angle As Double)
            m_X.RotateBy(m_Y, angle) : m_Z.RotateBy(m_Y, angle)
        End Sub

        Public Sub RotateCSAroundZ(angle As Double)
            m_X.RotateBy(m_Z, angle) : m_Y.RotateBy(m_Z, angle)
        End Sub

        Friend Function Copy() As CS3d
            Dim c As New CS3d
            c.setFrom(Me)
            Return c
        End Function

        Friend Shared Function Make(o As Point3d, x As Vector3d, y As Vector3d) As CS3d
            Dim c As New CS3d
            c.m_Origin = o.Copy() : c.m_X = x.Copy() : c.m_Y = y.Copy() : c.m_Z = x.CrossProduct(y)
            Return c
        End Function
    End Class

    Partial Public Class CS3dClass
        Inherits CS3d
    End Class

    Partial Public Class plane
        Friend Point As New Point3d
        Friend Normal As Vector3d = Vector3d.Make(0, 0, 1)

        Public Sub CreateFromPointAndNormal(p As Point3d, n As Vector3d)
            Point = p.Copy()
            Normal = n.Copy()
            Normal.Normalize()
        End Sub

        Public Overrides Function ToString() As String
            Return Point.ToString() & "n" & Normal.ToString()
        End Function
    End Class

    Partial Public Class planeClass
        Inherits plane
    End Class

    Partial Public Class Point3dArray
        Implements IEnumerable
        Friend ReadOnly Points As New List(Of Point3d)

        Public Sub Add(p As Point3d)
            Points.Add(p.Copy())
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Points.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(i As Integer) As Point3d
            Get
                Return Points(i).Copy()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Points.Select(Function(p) p.Copy()).GetEnumerator()
        End Function
    End Class

    Partial Public Class Point3dArrayClass
        Inherits Point3dArray
    End Class

    Partial Public Class AugPolygon3d
        Friend ReadOnly Vertices As New List(Of Point3d)

        Public Sub AppendVertices(pts As Point3dArray)
            Vertices.AddRange(pts.Points.Select(Function(p) p.Copy()))
        End Sub
    End Class

End Namespace
