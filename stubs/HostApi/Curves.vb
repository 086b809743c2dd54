' Stand-in of the CAD host's drawing entities (Autodesk.AutoCAD.DatabaseServices): curves
' (lines, circles, polylines, 3D polylines), regions, block references and aligned dimensions.
' Region booleans and areas hand on to the Clipper2 library.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Clipper2Lib
Imports Btr = Autodesk.AutoCAD.DatabaseServices.BlockTableRecord

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>A piece of a curve: straight from A to B, or (R > 0) an arc about C of radius R from
    ''' angle S sweeping W radians (counter-clockwise when positive) in the plane Z = C.Z.</summary>
    Friend Structure CurvePiece
        Public A As Point3d, B As Point3d, C As Point3d, R As Double, S As Double, W As Double
        Public Function At(t As Double) As Point3d
            Return New Point3d(C.X + R * Math.Cos(t), C.Y + R * Math.Sin(t), C.Z)
        End Function
        ''' <summary>The piece from a to b; bulge = tan(arc angle / 4), 0 for straight.</summary>
        Public Shared Function Make(a As Point3d, b As Point3d, bulge As Double) As CurvePiece
            Dim q As New CurvePiece With {.A = a, .B = b}
            Dim c = a.DistanceTo(b)
            If bulge = 0 OrElse c = 0 Then Return q
            Dim u = (b - a) / c, k = c * (1 - bulge * bulge) / (4 * bulge)
            q.C = New Point3d((a.X + b.X) / 2 - u.Y * k, (a.Y + b.Y) / 2 + u.X * k, a.Z)
            q.R = c * (1 + bulge * bulge) / (4 * Math.Abs(bulge))
            q.S = Math.Atan2(a.Y - q.C.Y, a.X - q.C.X) : q.W = 4 * Math.Atan(bulge)
            Return q
        End Function
    End Structure

    Partial Public Class Curve
        ''' <summary>Chord angle whose sagitta is 1e-8 of the radius: arcs are traced at this step.</summary>
        Private Shared ReadOnly ArcStep As Double = 2 * Math.Acos(1 - 0.00000001)

        ''' <summary>Whether the curve closes on itself (field Closed; a circle always does).</summary>
        Public Overridable ReadOnly Property Closed As Boolean
            Get
                Return GetField("Closed", False)
            End Get
        End Property

        Friend Overridable Function Pieces() As List(Of CurvePiece)
            Return New List(Of CurvePiece)
        End Function

        ''' <summary>Pieces through the points in turn (back to the first when closed).</summary>
        Friend Shared Function Chain(pts As List(Of Point3d), bulges As List(Of Double), closed As Boolean) As List(Of CurvePiece)
            Dim r As New List(Of CurvePiece)
            If pts.Count = 1 Then r.Add(CurvePiece.Make(pts(0), pts(0), 0))
            Dim n = If(closed AndAlso pts.Count > 1, pts.Count, pts.Count - 1)
            For i = 0 To n - 1
                r.Add(CurvePiece.Make(pts(i), pts((i + 1) Mod pts.Count), If(i < bulges.Count, bulges(i), 0)))
            Next
            Return r
        End Function

        ''' <summary>Points along the curve, arcs traced finely; the end point only when open.</summary>
        Friend Function Outline() As List(Of Point3d)
            Dim ps = Pieces(), r As New List(Of Point3d)
            For Each q In ps
                If q.R > 0 Then
                    Dim n = Math.Max(1, CInt(Math.Ceiling(Math.Abs(q.W) / ArcStep)))
                    For k = 0 To n - 1
                        r.Add(q.At(q.S + q.W * k / n))
                    Next
                Else
                    r.Add(q.A)
                End If
            Next
            If ps.Count > 0 AndAlso Not Closed Then r.Add(ps.Last().B)
            Return r
        End Function

        Protected Friend Overrides Function ShapePoints() As IEnumerable(Of Point3d)
            Return Outline()
        End Function

        ''' <summary>The point of the curve nearest to p (in 3D). With extend, the straight first and
        ''' last pieces of an open curve run on as lines. Throws InvalidInput for an empty curve.</summary>
        Public Function GetClosestPointTo(p As Point3d, extend As Boolean) As Point3d
            Dim ps = Pieces(), best = Point3d.Origin, bestD = Double.MaxValue
            If ps.Count = 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidInput)
            Dim open = extend AndAlso Not Closed
            For i = 0 To ps.Count - 1
                Dim q = ps(i), c As Point3d
                If q.R > 0 Then
                    Dim a = Math.Atan2(p.Y - q.C.Y, p.X - q.C.X)
                    Dim off = If(q.W >= 0, a - q.S, q.S - a)
                    off -= 2 * Math.PI * Math.Floor(off / (2 * Math.PI))
                    If off <= Math.Abs(q.W) Then
                        c = q.At(a)
                    Else
                        c = If(p.DistanceTo(q.A) <= p.DistanceTo(q.B), q.A, q.B)
                    End If
                Else
                    Dim v = q.B - q.A, l2 = v.DotProduct(v)
                    Dim t = If(l2 = 0, 0, (p - q.A).DotProduct(v) / l2)
                    If Not (open AndAlso i = 0) Then t = Math.Max(t, 0)
                    If Not (open AndAlso i = ps.Count - 1) Then t = Math.Min(t, 1)
                    c = q.A + v * t
                End If
                If p.DistanceTo(c) < bestD Then best = c : bestD = p.DistanceTo(c)
            Next
            Return best
        End Function
    End Class

    Partial Public Class Line
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            Return Chain(New List(Of Point3d) From {StartPoint, EndPoint}, New List(Of Double), False)
        End Function
    End Class

    Partial Public Class Circle
        Public Overrides ReadOnly Property Closed As Boolean
            Get
                Return True
            End Get
        End Property
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            Dim c = Center, r = Radius, a = New Point3d(c.X + r, c.Y, c.Z)
            Return New List(Of CurvePiece) From {New CurvePiece With {.A = a, .B = a, .C = c, .R = r, .S = 0, .W = 2 * Math.PI}}
        End Function
    End Class

    ''' <summary>A lightweight polyline in a plane parallel to XY: fields Vertices (Point2d list),
    ''' Bulges (one per vertex, for the piece that starts there), Closed and Elevation (its Z).</summary>
    <DxfName("LWPOLYLINE")>
    Partial Public Class Polyline
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return GetList(Of Point2d)("Vertices").Count
            End Get
        End Property
        Public Shadows Property Closed As Boolean
            Get
                Return GetField("Closed", False)
            End Get
            Set(value As Boolean)
                SetField("Closed", value)
            End Set
        End Property
        ''' <summary>Throws InvalidIndex outside 0 .. NumberOfVertices - 1.</summary>
        Public Function GetPoint2dAt(index As Integer) As Point2d
            Dim v = GetList(Of Point2d)("Vertices")
            If index < 0 OrElse index >= v.Count Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
            Return v(index)
        End Function
        ''' <summary>The vertex at the polyline's elevation.</summary>
        Public Function GetPoint3dAt(index As Integer) As Point3d
            Dim p = GetPoint2dAt(index)
            Return New Point3d(p.X, p.Y, GetField("Elevation", 0.0))
        End Function
        ''' <summary>Inserts a vertex before index (NumberOfVertices appends). The bulge (tan of a
        ''' quarter of the arc's angle, counter-clockwise positive) shapes the piece to the next
        ''' vertex; widths are not kept.</summary>
        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            Dim v = GetList(Of Point2d)("Vertices"), b = GetList(Of Double)("Bulges")
            If index < 0 OrElse index > v.Count Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
            While b.Count < v.Count
                b.Add(0)
            End While
            v.Insert(index, pt) : b.Insert(index, bulge)
            SetField("Vertices", v) : SetField("Bulges", b)
        End Sub
        ''' <summary>Takes the current layer of its drawing (else the working one), colour by layer.</summary>
        Public Sub SetDatabaseDefaults()
            Dim d = If(Db, HostApplicationServices.WorkingDatabase)
            If d Is Nothing Then Return
            Layer = CType(d.Clayer.Open(False), LayerTableRecord).Name
            ColorIndex = 256
        End Sub
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            Dim z = GetField("Elevation", 0.0)
            Return Chain(GetList(Of Point2d)("Vertices").Select(Function(p) New Point3d(p.X, p.Y, z)).ToList(), GetList(Of Double)("Bulges"), Closed)
        End Function
        ''' <summary>Moves the vertices and the elevation; a mirror turns the arcs the other way.</summary>
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim z = GetField("Elevation", 0.0)
            SetField("Vertices", GetList(Of Point2d)("Vertices").Select(Function(p) New Point3d(p.X, p.Y, z).TransformBy(m)).Select(Function(p) New Point2d(p.X, p.Y)).ToList())
            SetField("Elevation", New Point3d(0, 0, z).TransformBy(m).Z)
            If Vector3d.XAxis.TransformBy(m).CrossProduct(Vector3d.YAxis.TransformBy(m)).Z < 0 Then SetField("Bulges", GetList(Of Double)("Bulges").Select(Function(b) -b).ToList())
        End Sub
    End Class

    Public Enum Poly3dType
        SimplePoly = 0
    End Enum

    ''' <summary>A 3D polyline of straight pieces: fields Vertices (Point3d list) and Closed. The
    ''' vertex objects appended to it are owned by it.</summary>
    <DxfName("POLYLINE")>
    Partial Public Class Polyline3d
        Friend Sub New()
        End Sub
        Public Sub New(type As Poly3dType, vertices As Point3dCollection, closed As Boolean)
            SetField("Vertices", vertices.ToList()) : SetField("Closed", closed)
        End Sub
        ''' <summary>Adds the vertex at the end. When the polyline is in a drawing the vertex joins it,
        ''' owned by the polyline, and its id is returned.</summary>
        Public Function AppendVertex(vertex As PolylineVertex3d) As ObjectId
            Dim pts = GetList(Of Point3d)("Vertices")
            pts.Add(vertex.GetField("Position", Point3d.Origin))
            SetField("Vertices", pts)
            Return If(Db Is Nothing, ObjectId.Null, Db.Add(vertex, ObjectId))
        End Function
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            Return Chain(GetList(Of Point3d)("Vertices"), New List(Of Double), Closed)
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            SetField("Vertices", GetList(Of Point3d)("Vertices").Select(Function(p) p.TransformBy(m)).ToList())
            If Db Is Nothing Then Return
            For Each v In Db.Objects.Values.OfType(Of PolylineVertex3d)().Where(Function(o) o.OwnerId = ObjectId).ToList()
                v.SetField("Position", v.GetField("Position", Point3d.Origin).TransformBy(m))
            Next
        End Sub
    End Class

    ''' <summary>A vertex of a 3D polyline: field Position.</summary>
    <DxfName("VERTEX")>
    Partial Public Class PolylineVertex3d
        Friend Sub New()
        End Sub
        Public Sub New(position As Point3d)
            SetField("Position", position)
        End Sub
    End Class

    Public Enum BooleanOperationType
        BoolUnite = 0
        BoolIntersect = 1
    End Enum

    ''' <summary>A flat area: field Polygons (lists of Point2d; outer loops counter-clockwise, holes
    ''' clockwise) at height Elevation.</summary>
    <DxfName("REGION")>
    Partial Public Class Region
        ''' <summary>Decimal places Clipper keeps of each coordinate.</summary>
        Private Const Digits As Integer = 8

        Private Function Paths() As PathsD
            Dim r As New PathsD()
            For Each lp In GetList(Of Object)("Polygons")
                r.Add(New PathD(CType(lp, IEnumerable).Cast(Of Object)().Select(Function(o) CType(o, Point2d)).Select(Function(p) New PointD(p.X, p.Y))))
            Next
            Return r
        End Function
        Private Sub SetPaths(paths As PathsD)
            SetField("Polygons", paths.Select(Function(pa) pa.Select(Function(p) New Point2d(p.x, p.y)).ToList()).ToList())
        End Sub

        ''' <summary>One region per closed curve of the collection, on the curve's plane; open curves
        ''' and loops without area give none.</summary>
        Public Shared Function CreateFromCurves(curveSegments As DBObjectCollection) As DBObjectCollection
            Dim r As New DBObjectCollection()
            For Each c In curveSegments.OfType(Of Curve)().Where(Function(x) x.Closed)
                Dim pts = c.Outline()
                Dim loops = Clipper.Union(New PathsD From {New PathD(pts.Select(Function(p) New PointD(p.X, p.Y)))}, New PathsD(), FillRule.NonZero, Digits)
                If loops.Count = 0 Then Continue For
                Dim g As New Region()
                g.SetPaths(loops)
                g.SetField("Elevation", pts(0).Z)
                r.Add(g)
            Next
            Return r
        End Function

        ''' <summary>Unites or intersects the other region into this one; the other is left empty.</summary>
        Public Sub BooleanOperation(operation As BooleanOperationType, otherRegion As Region)
            Dim a = Paths(), b = otherRegion.Paths()
            SetPaths(If(operation = BooleanOperationType.BoolUnite, Clipper.Union(a, b, FillRule.NonZero, Digits), Clipper.Intersect(a, b, FillRule.NonZero, Digits)))
            otherRegion.SetPaths(New PathsD())
        End Sub

        ''' <summary>In square drawing units, holes taken off.</summary>
        Public ReadOnly Property Area As Double
            Get
                Return Clipper.Area(Paths())
            End Get
        End Property

        Protected Friend Overrides Function ShapePoints() As IEnumerable(Of Point3d)
            Dim z = GetField("Elevation", 0.0)
            Return Paths().SelectMany(Function(pa) pa).Select(Function(p) New Point3d(p.x, p.y, z)).ToList()
        End Function

        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim z = GetField("Elevation", 0.0), r As New PathsD()
            For Each pa In Paths()
                r.Add(New PathD(pa.Select(Function(p) New Point3d(p.x, p.y, z).TransformBy(m)).Select(Function(p) New PointD(p.X, p.Y))))
            Next
            ' A mirror reverses the loops; uniting them again puts them back in order.
            SetPaths(Clipper.Union(r, New PathsD(), FillRule.NonZero, Digits))
            SetField("Elevation", New Point3d(0, 0, z).TransformBy(m).Z)
        End Sub
    End Class

    ''' <summary>An insert of a block: fields Position, BlockTableRecord, Rotation (radians about Z),
    ''' ScaleFactors (a vector of the x, y, z factors) and, for a reference to an anonymous copy of a
    ''' dynamic block, DynamicBlockTableRecord.</summary>
    <DxfName("INSERT")>
    Partial Public Class BlockReference
        Public Property Position As Point3d
            Get
                Return GetField("Position", Point3d.Origin)
            End Get
            Set(value As Point3d)
                SetField("Position", value)
            End Set
        End Property
        Public ReadOnly Property BlockTableRecord As ObjectId
            Get
                Return IdField("BlockTableRecord")
            End Get
        End Property
        ''' <summary>The dynamic block this reference shows, else its own block.</summary>
        Public ReadOnly Property DynamicBlockTableRecord As ObjectId
            Get
                Dim d = IdField("DynamicBlockTableRecord")
                Return If(d.IsNull, BlockTableRecord, d)
            End Get
        End Property
        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                Dim d = DynamicBlockTableRecord
                Return d.IsValid AndAlso CType(d.Open(True), Btr).IsDynamicBlock
            End Get
        End Property
        Private Function BlockTransform() As Matrix3d
            Dim r = GetField("Rotation", 0.0), s = GetField("ScaleFactors", New Vector3d(1, 1, 1))
            Return Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
                Position, New Vector3d(Math.Cos(r), Math.Sin(r), 0) * s.X, New Vector3d(-Math.Sin(r), Math.Cos(r), 0) * s.Y, Vector3d.ZAxis * s.Z)
        End Function
        ''' <summary>The corners of the block's entities' extents, placed by the reference.</summary>
        Protected Friend Overrides Function ShapePoints() As IEnumerable(Of Point3d)
            Dim pts As New List(Of Point3d)
            If Not BlockTableRecord.IsValid Then Return pts
            Dim m = BlockTransform()
            For Each eid In CType(BlockTableRecord.Open(True), Btr).EntityIds()
                Dim b = CType(eid.Open(False), Entity).Bounds
                If b.HasValue Then
                    Dim e = b.Value
                    e.TransformBy(m)
                    pts.Add(e.MinPoint) : pts.Add(e.MaxPoint)
                End If
            Next
            Return pts
        End Function
        ''' <summary>Moves the insertion point and turns and scales the block's axes (kept in plan).</summary>
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim r = GetField("Rotation", 0.0), s = GetField("ScaleFactors", New Vector3d(1, 1, 1))
            Dim x = (New Vector3d(Math.Cos(r), Math.Sin(r), 0) * s.X).TransformBy(m)
            Dim y = (New Vector3d(-Math.Sin(r), Math.Cos(r), 0) * s.Y).TransformBy(m)
            Position = Position.TransformBy(m)
            SetField("Rotation", Math.Atan2(x.Y, x.X))
            SetField("ScaleFactors", New Vector3d(x.Length, If(x.CrossProduct(y).Z < 0, -1, 1) * y.Length, (Vector3d.ZAxis * s.Z).TransformBy(m).Length))
        End Sub
    End Class

    Partial Public Class BlockTableRecord
        ''' <summary>Field IsDynamicBlock: a block with parameters that its references can change.</summary>
        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                Return GetField("IsDynamicBlock", False)
            End Get
        End Property
        ''' <summary>A block without a user's name ("*..."), such as the copy of a dynamic block made
        ''' for one reference; model and paper space are layouts, not anonymous.</summary>
        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return Name.StartsWith("*") AndAlso Not Name.StartsWith(ModelSpace, StringComparison.OrdinalIgnoreCase) AndAlso Not Name.StartsWith(PaperSpace, StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
    End Class

    ''' <summary>A dimension of the distance between two points, its line through DimLinePoint
    ''' parallel to them: fields XLine1Point, XLine2Point, DimLinePoint, DimensionText ("" shows
    ''' the measurement) and DimensionStyle.</summary>
    <DxfName("DIMENSION")>
    Partial Public Class AlignedDimension
        Friend Sub New()
        End Sub
        Public Sub New(xLine1Point As Point3d, xLine2Point As Point3d, dimLinePoint As Point3d, dimensionText As String, dimensionStyle As ObjectId)
            SetField("XLine1Point", xLine1Point) : SetField("XLine2Point", xLine2Point) : SetField("DimLinePoint", dimLinePoint)
            SetField("DimensionText", dimensionText) : SetField("DimensionStyle", dimensionStyle)
        End Sub
        ''' <summary>The two points and the ends of the dimension line.</summary>
        Protected Friend Overrides Function ShapePoints() As IEnumerable(Of Point3d)
            Dim a = GetField("XLine1Point", Point3d.Origin), b = GetField("XLine2Point", Point3d.Origin), d = GetField("DimLinePoint", Point3d.Origin)
            Dim u = (b - a).GetNormal(), off = (d - a) - u * (d - a).DotProduct(u)
            Return {a, b, a + off, b + off}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            For Each n In {"XLine1Point", "XLine2Point", "DimLinePoint"}
                SetField(n, GetField(n, Point3d.Origin).TransformBy(m))
            Next
        End Sub
    End Class

    ''' <summary>The host's services to drawings.</summary>
    Public MustInherit Class HostApplicationServices
        ''' <summary>The drawing commands work on: the active document's (Nothing without one).</summary>
        Public Shared ReadOnly Property WorkingDatabase As Database
            Get
                Dim d = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Return If(d Is Nothing, Nothing, d.Database)
            End Get
        End Property
    End Class

End Namespace
