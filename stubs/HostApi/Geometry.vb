' Stand-in of the CAD host's geometry API (Autodesk.AutoCAD.Geometry), written for CData's calls.
Namespace Autodesk.AutoCAD.Geometry

    Public Structure Point2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Public Shared ReadOnly Property Origin As Point2d
            Get
                Return New Point2d(0, 0)
            End Get
        End Property
        Public ReadOnly Property Coordinate(i As Integer) As Double
            Get
                Return If(i = 0, X, Y)
            End Get
        End Property
        Public Function GetDistanceTo(p As Point2d) As Double
            Return Math.Sqrt((p.X - X) ^ 2 + (p.Y - Y) ^ 2)
        End Function
        Public Function Convert3d() As Point3d
            Return New Point3d(X, Y, 0)
        End Function
        Public Overrides Function ToString() As String
            Return "(" & X.ToString(Globalization.CultureInfo.InvariantCulture) & "," & Y.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public Structure Vector3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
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
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property
        Public Function GetNormal() As Vector3d
            Dim l = Length
            If l = 0 Then Return Me
            Return New Vector3d(X / l, Y / l, Z / l)
        End Function
        Public Function CrossProduct(v As Vector3d) As Vector3d
            Return New Vector3d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
        End Function
        Public Function DotProduct(v As Vector3d) As Double
            Return X * v.X + Y * v.Y + Z * v.Z
        End Function
        Public Function TransformBy(m As Matrix3d) As Vector3d
            Return m.Apply(X, Y, Z, 0).AsVector()
        End Function
        Public Shared Operator *(v As Vector3d, k As Double) As Vector3d
            Return New Vector3d(v.X * k, v.Y * k, v.Z * k)
        End Operator
        Public Shared Operator *(k As Double, v As Vector3d) As Vector3d
            Return v * k
        End Operator
        Public Shared Operator /(v As Vector3d, k As Double) As Vector3d
            Return New Vector3d(v.X / k, v.Y / k, v.Z / k)
        End Operator
        Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator
        Public Shared Operator -(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
        Public Shared Operator -(a As Vector3d) As Vector3d
            Return New Vector3d(-a.X, -a.Y, -a.Z)
        End Operator
    End Structure

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Sub New(xyz As Double())
            Me.New(xyz(0), xyz(1), If(xyz.Length > 2, xyz(2), 0))
        End Sub
        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property
        Default Public ReadOnly Property Item(i As Integer) As Double
            Get
                Return If(i = 0, X, If(i = 1, Y, Z))
            End Get
        End Property
        Public ReadOnly Property Coordinate(i As Integer) As Double
            Get
                Return Item(i)
            End Get
        End Property
        Public Function DistanceTo(p As Point3d) As Double
            Return (p - Me).Length
        End Function
        Public Function GetAsVector() As Vector3d
            Return New Vector3d(X, Y, Z)
        End Function
        ''' <summary>
        ''' The plane argument is ignored and Z is simply dropped, unlike AutoCAD, which projects
        ''' the point into the given plane's own coordinates.
        ''' </summary>
        Public Function Convert2d(Optional plane As Object = Nothing) As Point2d
            Return New Point2d(X, Y)
        End Function
        Public Function Add(v As Vector3d) As Point3d
            Return Me + v
        End Function
        Public Function TransformBy(m As Matrix3d) As Point3d
            Return m.Apply(X, Y, Z, 1)
        End Function
        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X + v.X, p.Y + v.Y, p.Z + v.Z)
        End Operator
        Public Shared Operator -(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X - v.X, p.Y - v.Y, p.Z - v.Z)
        End Operator
        Public Shared Operator -(a As Point3d, b As Point3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
        ''' <summary>
        ''' Coordinates are compared exactly here, whereas AutoCAD's equality operator compares
        ''' within the global tolerance, so points that differ only by rounding are equal there but
        ''' not in this stub.
        ''' </summary>
        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
        End Operator
        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Return Not a = b
        End Operator
        Friend Function AsVector() As Vector3d
            Return New Vector3d(X, Y, Z)
        End Function
        Public Overrides Function ToString() As String
            Dim c = Globalization.CultureInfo.InvariantCulture
            Return "(" & X.ToString(c) & "," & Y.ToString(c) & "," & Z.ToString(c) & ")"
        End Function
    End Structure

    ''' <summary>A 4x4 affine matrix, row-major, applied to column vectors.</summary>
    Public Structure Matrix3d
        Private ReadOnly m As Double(,)
        Private Sub New(v As Double(,))
            m = v
        End Sub
        Private ReadOnly Property E As Double(,)
            Get
                Return If(m, New Double(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
            End Get
        End Property
        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d(Nothing)
            End Get
        End Property
        Friend Function Apply(x As Double, y As Double, z As Double, w As Double) As Point3d
            Dim a = E
            Return New Point3d(a(0, 0) * x + a(0, 1) * y + a(0, 2) * z + a(0, 3) * w,
                               a(1, 0) * x + a(1, 1) * y + a(1, 2) * z + a(1, 3) * w,
                               a(2, 0) * x + a(2, 1) * y + a(2, 2) * z + a(2, 3) * w)
        End Function
        Private Shared Function FromAxes(xa As Vector3d, ya As Vector3d, za As Vector3d, o As Point3d) As Matrix3d
            Return New Matrix3d(New Double(,) {{xa.X, ya.X, za.X, o.X}, {xa.Y, ya.Y, za.Y, o.Y}, {xa.Z, ya.Z, za.Z, o.Z}, {0, 0, 0, 1}})
        End Function
        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Return FromAxes(Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, New Point3d(v.X, v.Y, v.Z))
        End Function
        Public Shared Function Scaling(k As Double, center As Point3d) As Matrix3d
            Return FromAxes(Vector3d.XAxis * k, Vector3d.YAxis * k, Vector3d.ZAxis * k, New Point3d(center.X * (1 - k), center.Y * (1 - k), center.Z * (1 - k)))
        End Function
        ''' <summary>Rotation by angle (radians, counter-clockwise looking down the axis) about an axis through center.</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim u = axis.GetNormal(), c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c
            Dim r As New Matrix3d(New Double(,) {
                {t * u.X * u.X + c, t * u.X * u.Y - s * u.Z, t * u.X * u.Z + s * u.Y, 0},
                {t * u.X * u.Y + s * u.Z, t * u.Y * u.Y + c, t * u.Y * u.Z - s * u.X, 0},
                {t * u.X * u.Z - s * u.Y, t * u.Y * u.Z + s * u.X, t * u.Z * u.Z + c, 0},
                {0, 0, 0, 1}})
            Return Displacement(center.GetAsVector()) * r * Displacement(-center.GetAsVector())
        End Function
        ''' <summary>Maps the plane of the given normal (an arbitrary-axis frame) to world.</summary>
        Public Shared Function PlaneToWorld(normal As Vector3d) As Matrix3d
            Dim za = normal.GetNormal()
            Dim xa As Vector3d
            If Math.Abs(za.X) < 1 / 64 AndAlso Math.Abs(za.Y) < 1 / 64 Then xa = Vector3d.YAxis.CrossProduct(za) Else xa = Vector3d.ZAxis.CrossProduct(za)
            xa = xa.GetNormal()
            Return FromAxes(xa, za.CrossProduct(xa).GetNormal(), za, Point3d.Origin)
        End Function
        Public Shared Function AlignCoordinateSystem(fromOrigin As Point3d, fromX As Vector3d, fromY As Vector3d, fromZ As Vector3d,
                                                     toOrigin As Point3d, toX As Vector3d, toY As Vector3d, toZ As Vector3d) As Matrix3d
            Return FromAxes(toX, toY, toZ, toOrigin) * FromAxes(fromX, fromY, fromZ, fromOrigin).Inverse()
        End Function
        Public Function Inverse() As Matrix3d
            ' Gauss-Jordan on the 4x4 matrix.
            Dim a = CType(E.Clone(), Double(,)), r = New Matrix3d(Nothing).E
            For c = 0 To 3
                Dim p = c
                For i = c + 1 To 3
                    If Math.Abs(a(i, c)) > Math.Abs(a(p, c)) Then p = i
                Next
                For j = 0 To 3
                    Dim t = a(c, j) : a(c, j) = a(p, j) : a(p, j) = t
                    t = r(c, j) : r(c, j) = r(p, j) : r(p, j) = t
                Next
                Dim d = a(c, c)
                For j = 0 To 3
                    a(c, j) /= d : r(c, j) /= d
                Next
                For i = 0 To 3
                    If i <> c Then
                        Dim f = a(i, c)
                        For j = 0 To 3
                            a(i, j) -= f * a(c, j) : r(i, j) -= f * r(c, j)
                        Next
                    End If
                Next
            Next
            Return New Matrix3d(r)
        End Function
        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim x = a.E, y = b.E, r(3, 3) As Double
            For i = 0 To 3
                For j = 0 To 3
                    For k = 0 To 3
                        r(i, j) += x(i, k) * y(k, j)
                    Next
                Next
            Next
            Return New Matrix3d(r)
        End Operator
    End Structure

    Public Class Point3dCollection
        Inherits List(Of Point3d)
        Public Sub New()
        End Sub
        Public Sub New(pts As Point3d())
            MyBase.New(pts)
        End Sub
    End Class

End Namespace
