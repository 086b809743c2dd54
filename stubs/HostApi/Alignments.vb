' Stand-in of the civil add-on's alignments, profiles, profile views and corridors
' (Autodesk.Civil.DatabaseServices): an alignment is a chain of lines and arcs stationed from its
' start, with station/offset both ways; a profile is elevations at stations along an alignment.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

Namespace Autodesk.Civil.ApplicationServices

    Partial Public Class CivilDocument
        Public Function GetAlignmentIds() As ObjectIdCollection
            Return New ObjectIdCollection(Db.IdsOf(Of Alignment)())
        End Function
        Public ReadOnly Property CorridorCollection As ObjectIdCollection
            Get
                Return New ObjectIdCollection(Db.IdsOf(Of Corridor)())
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.Civil.DatabaseServices

    Public Enum AlignmentEntityType
        Line = 1
        Arc = 2
    End Enum

    ''' <summary>An alignment. Its segments are the Entities field, each
    ''' [Id; StartPoint Q(x,y); EndPoint Q(x,y); Bulge; CurveGroupIndex; CurveGroupSubEntityIndex]:
    ''' Bulge 0 is a line, else an arc of bulge tan(sweep/4), positive counter-clockwise. Segments
    ''' are chained end to start whatever their stored order and stationed from StartingStation.
    ''' Offsets are positive to the right of the direction of travel.</summary>
    <DxfName("AECC_ALIGNMENT")>
    Partial Public Class Alignment

        Friend Class Seg
            Friend Id As Integer, A As Point2d, B As Point2d, Bulge As Double, Label As String, Group As String, Start As Double
            Friend Shared Function FromList(o As Object) As Seg
                Dim v = CType(o, IEnumerable).Cast(Of Object)().ToArray()
                Return New Seg With {.Id = Convert.ToInt32(v(0)), .A = CType(v(1), Point2d), .B = CType(v(2), Point2d),
                                     .Bulge = Convert.ToDouble(v(3)), .Label = CStr(v(4)), .Group = CStr(v(5))}
            End Function
            Friend Function ToList() As List(Of Object)
                Return New List(Of Object) From {Id, A, B, Bulge, If(Label, ""), If(Group, "")}
            End Function
            Private ReadOnly Property Sweep As Double
                Get
                    Return 4 * Math.Atan(Bulge)
                End Get
            End Property
            Private ReadOnly Property Radius As Double
                Get
                    Return A.GetDistanceTo(B) / (2 * Math.Abs(Math.Sin(Sweep / 2)))
                End Get
            End Property
            Private ReadOnly Property Center As Point2d
                Get
                    Dim c = A.GetDistanceTo(B), k = c * (1 - Bulge * Bulge) / (4 * Bulge) / c
                    Return New Point2d((A.X + B.X) / 2 - (B.Y - A.Y) * k, (A.Y + B.Y) / 2 + (B.X - A.X) * k)
                End Get
            End Property
            Friend ReadOnly Property Length As Double
                Get
                    Return If(Bulge = 0, A.GetDistanceTo(B), Radius * Math.Abs(Sweep))
                End Get
            End Property
            ''' <summary>The point at distance s from the segment start, offset o to the right.</summary>
            Friend Function PointAt(s As Double, o As Double) As Point2d
                If Bulge = 0 Then
                    Dim c = A.GetDistanceTo(B), ux = (B.X - A.X) / c, uy = (B.Y - A.Y) / c
                    Return New Point2d(A.X + ux * s + uy * o, A.Y + uy * s - ux * o)
                End If
                Dim cc = Center, sg = Math.Sign(Bulge), r = Radius
                Dim ang = Math.Atan2(A.Y - cc.Y, A.X - cc.X) + sg * s / r
                Return New Point2d(cc.X + (r + sg * o) * Math.Cos(ang), cc.Y + (r + sg * o) * Math.Sin(ang))
            End Function
            ''' <summary>Distance s along the segment of the foot of (x, y), below 0 or past Length
            ''' when it falls before the start or after the end, and the offset o to the right.</summary>
            Friend Sub Project(x As Double, y As Double, ByRef s As Double, ByRef o As Double)
                If Bulge = 0 Then
                    Dim c = A.GetDistanceTo(B), ux = (B.X - A.X) / c, uy = (B.Y - A.Y) / c
                    s = (x - A.X) * ux + (y - A.Y) * uy
                    o = (x - A.X) * uy - (y - A.Y) * ux
                    Return
                End If
                Dim cc = Center, sg = Math.Sign(Bulge), r = Radius, sw = Math.Abs(Sweep)
                Dim d = sg * (Math.Atan2(y - cc.Y, x - cc.X) - Math.Atan2(A.Y - cc.Y, A.X - cc.X))
                d -= 2 * Math.PI * Math.Floor(d / (2 * Math.PI))
                If d > sw AndAlso 2 * Math.PI - d < d - sw Then d -= 2 * Math.PI
                s = d * r
                o = sg * (Math.Sqrt((x - cc.X) ^ 2 + (y - cc.Y) ^ 2) - r)
            End Sub
        End Class

        Private Shared Function Near(p As Point2d, q As Point2d) As Boolean
            Return p.GetDistanceTo(q) < 0.000001
        End Function

        ''' <summary>The segments in chain order, each with its start station.</summary>
        Friend Function Segs() As List(Of Seg)
            Dim rest = GetList(Of Object)("Entities").Select(Function(o) Seg.FromList(o)).ToList()
            Dim res As New List(Of Seg)
            While rest.Count > 0
                ' A piece starts where no other segment ends; after a removal the first piece stays first.
                Dim cur = rest.FirstOrDefault(Function(g) Not rest.Any(Function(h) h IsNot g AndAlso Near(h.B, g.A)))
                If cur Is Nothing Then cur = rest(0)
                Do
                    rest.Remove(cur) : res.Add(cur)
                    Dim e = cur.B
                    cur = rest.FirstOrDefault(Function(g) Near(g.A, e))
                Loop While cur IsNot Nothing
            End While
            Dim st = StartingStation
            For Each g In res
                g.Start = st : st += g.Length
            Next
            Return res
        End Function
        Friend Sub SaveSegs(s As List(Of Seg))
            SetField("Entities", s.Select(Function(g) g.ToList()).ToList())
        End Sub
        Friend Sub Change(id As Integer, edit As Action(Of Seg))
            Dim s = Segs()
            edit(s.First(Function(g) g.Id = id))
            SaveSegs(s)
        End Sub

        Public ReadOnly Property Entities As AlignmentEntityCollection
            Get
                Return New AlignmentEntityCollection(Me)
            End Get
        End Property
        Public ReadOnly Property StartingStation As Double
            Get
                Return GetField("StartingStation", 0.0)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Segs().Sum(Function(g) g.Length)
            End Get
        End Property
        Public ReadOnly Property EndingStation As Double
            Get
                Return StartingStation + Length
            End Get
        End Property
        Public ReadOnly Property StartPoint As Point3d
            Get
                Return Segs()(0).A.Convert3d()
            End Get
        End Property

        ''' <summary>Station and offset of (easting, northing): the nearest foot on a segment, or the
        ''' vertex when the point lies outside a bend. Throws PointNotOnEntityException when the
        ''' point lies before the start or past the end.</summary>
        Public Sub StationOffset(easting As Double, northing As Double, ByRef station As Double, ByRef offset As Double)
            Const eps = 0.000001
            Dim s = Segs(), best = Double.MaxValue, prevD = 0.0, prevO = 0.0
            For i = 0 To s.Count - 1
                Dim d, o As Double, g = s(i)
                g.Project(easting, northing, d, o)
                If d >= -eps AndAlso d <= g.Length + eps AndAlso Math.Abs(o) < best Then
                    best = Math.Abs(o) : station = g.Start + Math.Max(0, Math.Min(g.Length, d)) : offset = o
                End If
                If i > 0 AndAlso prevD > s(i - 1).Length AndAlso d < 0 AndAlso Near(s(i - 1).B, g.A) Then
                    Dim r = g.A.GetDistanceTo(New Point2d(easting, northing))
                    If r < best Then best = r : station = g.Start : offset = If(prevO < 0, -r, r)
                End If
                prevD = d : prevO = o
            Next
            If best = Double.MaxValue Then Throw New PointNotOnEntityException("The point does not project onto the alignment.")
        End Sub

        ''' <summary>Easting and northing at a station and offset; throws outside the station range.</summary>
        Public Sub PointLocation(station As Double, offset As Double, ByRef easting As Double, ByRef northing As Double)
            Const tol = 0.0001
            Dim s = Segs()
            If s.Count = 0 OrElse station < s(0).Start - tol OrElse station > s.Last().Start + s.Last().Length + tol Then
                Throw New ArgumentOutOfRangeException("station", "The station is outside the alignment.")
            End If
            Dim g = If(s.LastOrDefault(Function(x) x.Start <= station), s(0))
            Dim p = g.PointAt(Math.Max(0, Math.Min(g.Length, station - g.Start)), offset)
            easting = p.X : northing = p.Y
        End Sub

        ''' <summary>Redraws the alignment; the stand-in draws nothing and its segments are already stored.</summary>
        Public Sub Update()
        End Sub

        Protected Friend Overrides Function ShapePoints() As IEnumerable(Of Point3d)
            Return Segs().SelectMany(Function(g) Enumerable.Range(0, 9).Select(Function(k) g.PointAt(g.Length * k / 8, 0).Convert3d()))
        End Function
    End Class

    ''' <summary>The segments of an alignment, in station order.</summary>
    Public Class AlignmentEntityCollection
        Implements IEnumerable
        Private ReadOnly align As Alignment
        Friend Sub New(a As Alignment)
            align = a
        End Sub
        Private Shared Function View(a As Alignment, g As Alignment.Seg) As AlignmentEntity
            Dim e As AlignmentEntity = If(g.Bulge = 0, New AlignmentLine(), New AlignmentArc())
            e.Align = a : e.SegId = g.Id
            Return e
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return align.Segs().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As AlignmentEntity
            Get
                Return View(align, align.Segs()(index))
            End Get
        End Property
        Public Sub RemoveAt(index As Integer)
            Dim s = align.Segs()
            s.RemoveAt(index)
            align.SaveSegs(s)
        End Sub
        ''' <summary>Adds a line from startPoint to endPoint (Z dropped); it joins the chain where its ends meet it.</summary>
        Public Function AddFixedLine(startPoint As Point3d, endPoint As Point3d) As AlignmentLine
            Dim s = align.Segs()
            Dim g As New Alignment.Seg With {.Id = s.Select(Function(x) x.Id).DefaultIfEmpty(0).Max() + 1,
                .A = startPoint.Convert2d(), .B = endPoint.Convert2d(), .Label = "", .Group = ""}
            s.Add(g)
            align.SaveSegs(s)
            Return View(align, g)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return align.Segs().Select(Function(g) View(align, g)).GetEnumerator()
        End Function
    End Class

    ''' <summary>A segment of an alignment, read from and written to the alignment's Entities field.
    ''' CurveGroupIndex and CurveGroupSubEntityIndex hold the segment's label and group label.</summary>
    Partial Public Class AlignmentEntity
        Friend Align As Alignment, SegId As Integer
        Private Function Seg() As Alignment.Seg
            Return Align.Segs().First(Function(g) g.Id = SegId)
        End Function
        Public ReadOnly Property EntityType As AlignmentEntityType
            Get
                Return If(Seg().Bulge = 0, AlignmentEntityType.Line, AlignmentEntityType.Arc)
            End Get
        End Property
        Public ReadOnly Property StartStation As Double
            Get
                Return Seg().Start
            End Get
        End Property
        Public ReadOnly Property EndStation As Double
            Get
                Dim g = Seg()
                Return g.Start + g.Length
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Seg().Length
            End Get
        End Property
        Public ReadOnly Property StartPoint As Point2d
            Get
                Return Seg().A
            End Get
        End Property
        Public ReadOnly Property EndPoint As Point2d
            Get
                Return Seg().B
            End Get
        End Property
        Public Property CurveGroupIndex As String
            Get
                Return Seg().Label
            End Get
            Set(value As String)
                Align.Change(SegId, Sub(g) g.Label = If(value, ""))
            End Set
        End Property
        Public Property CurveGroupSubEntityIndex As String
            Get
                Return Seg().Group
            End Get
            Set(value As String)
                Align.Change(SegId, Sub(g) g.Group = If(value, ""))
            End Set
        End Property
    End Class

    ''' <summary>A profile: PVIs is a list of Q(station, elevation), linear between them.</summary>
    <DxfName("AECC_PROFILE")>
    Partial Public Class Profile

        ''' <summary>The elevation at a station; throws outside the profile's stations.</summary>
        Public Function ElevationAt(station As Double) As Double
            Dim p = GetList(Of Point2d)("PVIs").OrderBy(Function(q) q.X).ToList()
            If p.Count = 0 OrElse station < p(0).X - 0.000000001 OrElse station > p.Last().X + 0.000000001 Then
                Throw New ArgumentOutOfRangeException("station", "The station is outside the profile.")
            End If
            For i = 1 To p.Count - 1
                If station <= p(i).X Then
                    Dim t = If(p(i).X = p(i - 1).X, 1, (station - p(i - 1).X) / (p(i).X - p(i - 1).X))
                    Return p(i - 1).Y + t * (p(i).Y - p(i - 1).Y)
                End If
            Next
            Return p(0).Y
        End Function

        ''' <summary>A profile of the surface along the alignment, in model space: a PVI at every
        ''' segment end, every 1/64 of an arc and wherever the alignment crosses a triangle edge
        ''' (exact along lines); stretches off the surface get no PVI.</summary>
        Public Shared Function CreateFromSurface(profileName As String, alignmentId As ObjectId, surfaceId As ObjectId, layerId As ObjectId, styleId As ObjectId, labelSetId As ObjectId) As ObjectId
            Dim al = CType(alignmentId.GetObject(OpenMode.ForRead), Alignment)
            Dim sf = CType(surfaceId.GetObject(OpenMode.ForRead), Surface)
            Dim pts = sf.Points(), tris = sf.Triangles(), stations As New SortedSet(Of Double)
            For Each g In al.Segs()
                For k = 0 To If(g.Bulge = 0, 1, 64)
                    stations.Add(g.Start + g.Length * k / If(g.Bulge = 0, 1, 64))
                Next
                For Each t In tris
                    For k = 0 To 2
                        Dim p = pts(t(k)), q = pts(t((k + 1) Mod 3))
                        For Each c In EdgeCrossings(g, p, q)
                            stations.Add(g.Start + c)
                        Next
                    Next
                Next
            Next
            Dim pvis As New List(Of Point2d)
            For Each st In stations
                Dim x, y As Double
                al.PointLocation(st, 0, x, y)
                Try
                    pvis.Add(New Point2d(st, sf.FindElevationAtXY(x, y)))
                Catch ex As SurfaceException
                End Try
            Next
            Dim pr As New Profile()
            CType(alignmentId.Database.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord).AppendEntity(pr)
            pr.Name = profileName : pr.StyleId = styleId
            If Not layerId.IsNull Then pr.Layer = CType(layerId.GetObject(OpenMode.ForRead), LayerTableRecord).Name
            pr.SetField("AlignmentId", alignmentId)
            pr.SetField("PVIs", pvis)
            Return pr.ObjectId
        End Function

        ''' <summary>Distances along segment g where it crosses the edge p-q (in plan).</summary>
        Private Shared Function EdgeCrossings(g As Alignment.Seg, p As Point3d, q As Point3d) As List(Of Double)
            Dim res As New List(Of Double)
            ' The signed distance to the edge's line along the segment changes sign at a crossing:
            ' bracketed over the line (over 64 pieces of an arc) and bisected.
            Dim ex = q.X - p.X, ey = q.Y - p.Y, el = Math.Sqrt(ex * ex + ey * ey)
            If el = 0 Then Return res
            Dim side = Function(s As Double) As Double
                           Dim m = g.PointAt(s, 0)
                           Return (ex * (m.Y - p.Y) - ey * (m.X - p.X)) / el
                       End Function
            Dim n = If(g.Bulge = 0, 1, 64), L = g.Length
            For i = 0 To n - 1
                Dim a = L * i / n, b = L * (i + 1) / n, fa = side(a), fb = side(b)
                If fa = 0 Then res.Add(a) : Continue For
                If Math.Sign(fa) = Math.Sign(fb) Then Continue For
                For it = 1 To 60
                    Dim m = (a + b) / 2, fm = side(m)
                    If Math.Sign(fm) = Math.Sign(fa) Then a = m : fa = fm Else b = m
                Next
                res.Add((a + b) / 2)
            Next
            ' Keep crossings that lie within the edge itself.
            Return res.Where(Function(s)
                                 Dim m = g.PointAt(s, 0)
                                 Dim t = ((m.X - p.X) * ex + (m.Y - p.Y) * ey) / (el * el)
                                 Return t >= -0.000000001 AndAlso t <= 1.000000001
                             End Function).ToList()
        End Function
    End Class

    ''' <summary>A profile view of an alignment: its station and elevation window. A start set at or
    ''' past the end (or an end at or before the start), or a station outside the alignment, throws;
    ''' so does a minimum at or above the maximum.</summary>
    <DxfName("AECC_PROFILE_VIEW")>
    Partial Public Class ProfileView
        Public ReadOnly Property AlignmentId As ObjectId
            Get
                Return IdField("AlignmentId")
            End Get
        End Property
        Private Sub CheckStation(value As Double)
            If Not AlignmentId.IsValid Then Return
            Dim al = CType(AlignmentId.GetObject(OpenMode.ForRead), Alignment)
            If value < al.StartingStation - 0.000001 OrElse value > al.EndingStation + 0.000001 Then Throw New ArgumentException("The station is outside the alignment.")
        End Sub
        Public Property StationStart As Double
            Get
                Return GetField("StationStart", 0.0)
            End Get
            Set(value As Double)
                If value >= StationEnd Then Throw New ArgumentException("The start station must be below the end station.")
                CheckStation(value)
                SetField("StationStart", value)
            End Set
        End Property
        Public Property StationEnd As Double
            Get
                Return GetField("StationEnd", 0.0)
            End Get
            Set(value As Double)
                If value <= StationStart Then Throw New ArgumentException("The end station must be above the start station.")
                CheckStation(value)
                SetField("StationEnd", value)
            End Set
        End Property
        Public Property ElevationMin As Double
            Get
                Return GetField("ElevationMin", 0.0)
            End Get
            Set(value As Double)
                If value >= ElevationMax Then Throw New ArgumentException("The minimum elevation must be below the maximum.")
                SetField("ElevationMin", value)
            End Set
        End Property
        Public Property ElevationMax As Double
            Get
                Return GetField("ElevationMax", 0.0)
            End Get
            Set(value As Double)
                If value <= ElevationMin Then Throw New ArgumentException("The maximum elevation must be above the minimum.")
                SetField("ElevationMax", value)
            End Set
        End Property
    End Class

    ''' <summary>A network part drawn in a profile view: fields ModelPartId and ProfileViewId.</summary>
    <DxfName("AECC_GRAPH_PROFILE_NETWORK_PART")>
    Partial Public Class ProfileViewPart
        Public ReadOnly Property ModelPartId As ObjectId
            Get
                Return IdField("ModelPartId")
            End Get
        End Property
    End Class

    Partial Public Class Part
        Private Function ViewParts() As IEnumerable(Of ProfileViewPart)
            Return Db.IdsOf(Of ProfileViewPart)().Select(Function(i) CType(i.GetObject(OpenMode.ForRead), ProfileViewPart)).
                Where(Function(v) v.ModelPartId = ObjectId AndAlso v.IdField("ProfileViewId").IsValid AndAlso Not v.IdField("ProfileViewId").IsErased)
        End Function
        ''' <summary>The profile views this part is drawn in.</summary>
        Public Function GetProfileViewsDisplayingMe() As ObjectIdCollection
            Return New ObjectIdCollection(ViewParts().Select(Function(v) v.IdField("ProfileViewId")).Distinct())
        End Function
        ''' <summary>The first of this part's profile view parts; Null when it is in no profile view.</summary>
        Public ReadOnly Property ProfileViewPartId As ObjectId
            Get
                Return ViewParts().Select(Function(v) v.ObjectId).FirstOrDefault()
            End Get
        End Property
        ''' <summary>Draws the part in the profile view (a ProfileViewPart in model space); a part
        ''' already in that view is left as it is.</summary>
        Public Sub AddToProfileView(profileViewId As ObjectId)
            If Not TypeOf profileViewId.GetObject(OpenMode.ForRead) Is ProfileView Then Throw New ArgumentException("Not a profile view.")
            If GetProfileViewsDisplayingMe().Contains(profileViewId) Then Return
            Dim v As New ProfileViewPart()
            CType(Db.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord).AppendEntity(v)
            v.SetField("ModelPartId", ObjectId)
            v.SetField("ProfileViewId", profileViewId)
        End Sub
    End Class

    ''' <summary>A corridor. Baselines field: per baseline the list of its regions, each
    ''' [StartStation; EndStation; AppliedAssemblies], AppliedAssemblies a list of
    ''' [Station; [Q(offset, elevation); ...]]: the assembly's calculated points at that station,
    ''' offsets from the baseline positive to the right.</summary>
    <DxfName("AECC_CORRIDOR")>
    Partial Public Class Corridor
        Public ReadOnly Property Baselines As List(Of Baseline)
            Get
                Return GetList(Of Object)("Baselines").Select(Function(b) New Baseline With {
                    .Regions = CType(b, IEnumerable).Cast(Of Object)().Select(Function(r) CType(r, IEnumerable).Cast(Of Object)().ToArray()).ToList()}).ToList()
            End Get
        End Property
    End Class

    Partial Public Class Baseline
        Friend Regions As List(Of Object())
        Public ReadOnly Property BaselineRegions As List(Of BaselineRegion)
            Get
                Return Regions.Select(Function(r) New BaselineRegion With {.S = Convert.ToDouble(r(0)), .E = Convert.ToDouble(r(1)),
                    .Applied = If(r.Length > 2, CType(r(2), IEnumerable).Cast(Of Object)(), Enumerable.Empty(Of Object)())}).ToList()
            End Get
        End Property
    End Class

    Partial Public Class BaselineRegion
        Friend S, E As Double, Applied As IEnumerable(Of Object)
        Public ReadOnly Property StartStation As Double
            Get
                Return S
            End Get
        End Property
        Public ReadOnly Property EndStation As Double
            Get
                Return E
            End Get
        End Property
        ''' <summary>The assemblies applied along the region, in stored order.</summary>
        Public ReadOnly Property AppliedAssemblies As List(Of AppliedAssembly)
            Get
                Return Applied.Select(Function(a) CType(a, IEnumerable).Cast(Of Object)().ToArray()).Select(Function(a) New AppliedAssembly With {
                    .St = Convert.ToDouble(a(0)), .Pts = CType(a(1), IEnumerable).Cast(Of Point2d)().ToList()}).ToList()
            End Get
        End Property
    End Class

    ''' <summary>An assembly applied at a station of a baseline region, with its calculated points.</summary>
    Public Class AppliedAssembly
        Friend St As Double, Pts As List(Of Point2d)
        Public ReadOnly Property Points As List(Of CalculatedPoint)
            Get
                Return Pts.Select(Function(q) New CalculatedPoint With {.StationOffsetElevationToBaseline = New Point3d(St, q.X, q.Y)}).ToList()
            End Get
        End Property
    End Class

    ''' <summary>A point of an applied assembly: X its station, Y its offset, Z its elevation.</summary>
    Public Class CalculatedPoint
        Public Property StationOffsetElevationToBaseline As Point3d
    End Class

End Namespace
