' Finds drawing entities that lie within a per-layer distance of a Civil 3D alignment. Analyze
' samples the alignment centreline into a temporary polyline and selects the entities on each
' rule's layer. It measures each entity against that polyline through TryGetDistance2D and records
' a CollisionResult with station and offset when the distance is at or below the rule's value.
' AnalyzeGrouped filters the rules, groups them by rounded distance and runs Analyze once per
' group.
Imports Alignment = Autodesk.Civil.DatabaseServices.Alignment
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core

Public Class CollisionAnalyzer

    ''' <summary>
    ''' Uses the active document's database and editor for every lookup; progress gets (rule number,
    ''' rule count) before a rule's checks, so skipped rules still advance it.
    ''' </summary>
    Public Shared Function Analyze(alignmentId As ObjectId,
                                   rules As List(Of CollisionRule),
                                   stepMeters As Double,
                                   progress As Action(Of Integer, Integer)) As List(Of CollisionResult)

        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database
        Dim res As New List(Of CollisionResult)()

        Using tr = db.TransactionManager.StartTransaction()
            Dim align = DirectCast(tr.GetObject(alignmentId, OpenMode.ForRead), Alignment)
            Dim alignLine = BuildAlignmentPolyline(align, stepMeters)

            ' تقدم
            Dim total = rules.Count

            Dim i = 0
            For Each rule In rules
                i += 1
                If progress IsNot Nothing Then progress(i, total)

                If String.IsNullOrWhiteSpace(rule.LayerName) Then Continue For
                If rule.Distance <= 0 Then Continue For

                Dim oids = GetObjectsOnLayer(rule.LayerName, ed)

                For Each oid As ObjectId In oids
                    Dim ent = TryCast(tr.GetObject(oid, OpenMode.ForRead), Entity)
                    If ent Is Nothing Then Continue For

                    Dim dist As Double
                    Dim ptOnLine As Point3d
                    If Not TryGetDistance2D(alignLine, ent, dist, ptOnLine) Then Continue For

                    ' The test is inclusive: a rule of 5 flags an entity measured at exactly 5.
                    If dist <= rule.Distance Then
                        ' احسب المحطة/الأوفست من خطّ المحور
                        Dim st As Double = 0, off As Double = 0
                        ' For curves the point lies on the entity, otherwise on the sampled
                        ' centreline; if StationOffset throws, the hit is still kept with station
                        ' and offset 0.
                        Try
                            align.StationOffset(ptOnLine.X, ptOnLine.Y, st, off)
                        Catch
                        End Try

                        res.Add(New CollisionResult With {
                        .LayerName = rule.LayerName,
                        .RequiredDistance = rule.Distance,
                        .ActualDistance = dist,
                        .Note = rule.Note,
                        .Station = st,
                        .Offset = off,
                        .Point = ptOnLine,
                        .ObjectId = oid
                    })
                    End If
                Next
            Next

            ' The sampled polyline was never added to the database, so nothing else disposes it.
            alignLine.Dispose()
            tr.Commit()
        End Using

        Return res
    End Function

    ''' <summary>
    ''' Samples the centreline (offset 0) every stepMeters. The tolerance lets float drift still
    ''' reach the end station: start 0, end 100, step 25 gives 5 vertices. With step 30 the last
    ''' step vertex is at 90, and the end station is added as a last vertex.
    ''' </summary>
    Private Shared Function BuildAlignmentPolyline(align As Alignment, stepMeters As Double) As Polyline
        Dim startSta = align.StartingStation
        Dim endSta = align.EndingStation
        Dim pl As New Polyline()
        pl.SetDatabaseDefaults()
        Dim i = 0
        Dim s = startSta
        ' stepMeters must be positive, since s only ever grows by it.
        While s <= endSta + 0.0001
            Dim x = 0.0, y = 0.0
            align.PointLocation(s, 0.0, x, y)
            pl.AddVertexAt(i, New Point2d(x, y), 0, 0, 0)
            i += 1
            s += stepMeters
        End While
        ' s - stepMeters is the last sampled station, and i already equals the vertex count, so
        ' the end vertex is appended last.
        If s - stepMeters < endSta - 0.0001 Then
            Dim x = 0.0, y = 0.0
            align.PointLocation(endSta, 0.0, x, y)
            pl.AddVertexAt(i, New Point2d(x, y), 0, 0, 0)
        End If
        Return pl
    End Function

    ''' <summary>
    ''' A selection that matches nothing or fails gives an empty collection, so that rule yields no
    ''' results.
    ''' </summary>
    Private Shared Function GetObjectsOnLayer(layerName As String, ed As Editor) As ObjectIdCollection
        Dim oids As New ObjectIdCollection
        Dim tv() = {New TypedValue(DxfCode.LayerName, layerName)}
        Dim filter As New SelectionFilter(tv)
        Dim r = ed.SelectAll(filter)
        If r.Status = PromptStatus.OK Then
            For Each id In r.Value.GetObjectIds()
                oids.Add(id)
            Next
        End If
        Return oids
    End Function

    ''' <summary>
    ''' Returns False only when an exception is thrown, for example by GeometricExtents or
    ''' GetClosestPointTo; the caller then skips the entity.
    ''' </summary>
    Private Shared Function TryGetDistance2D(pl As Polyline, ent As Entity, ByRef dist As Double, ByRef nearPt As Point3d) As Boolean
        dist = Double.MaxValue : nearPt = Point3d.Origin
        Try
            Dim curve = TryCast(ent, Curve)
            If curve IsNot Nothing Then
                ' طريقة مبسطة عبر أقرب نقطة
                Dim bestD = Double.MaxValue, bestP As Point3d = Point3d.Origin, i = 0

                ' Only alignment vertices are tested, so the result is only as fine as stepMeters:
                ' a straight line crossing at right angles at station 12.5, between vertices 0 and
                ' 25, measures 12.5, not 0.
                For i = 0 To pl.NumberOfVertices - 1
                    Dim v2 = pl.GetPoint2dAt(i)
                    Dim p1 = New Point3d(v2.X, v2.Y, 0)
                    Dim p2 = curve.GetClosestPointTo(p1, False)
                    ' p1 sits at Z 0 but p2 keeps the curve's elevation, so the distance includes
                    ' any height difference.
                    Dim d = p1.DistanceTo(p2)
                    If d < bestD Then
                        bestD = d
                        bestP = p2
                    End If
                Next
                dist = bestD
                nearPt = bestP
                Return True
            Else
                ' نقطة/بلوك: نفترض نقطة
                Dim ext = ent.GeometricExtents
                ' The extents centre at Z 0 picks the nearest centreline point, and the distance
                ' is measured from that point to the extents rectangle, 0 when it falls inside;
                ' box X 10 to 14, Y 0 to 2 with p2 at (16,5) gives dx 2, dy 3, about 3.61.
                Dim p1 As New Point3d((ext.MinPoint.X + ext.MaxPoint.X) / 2, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2, 0)
                Dim p2 = pl.GetClosestPointTo(p1, False)
                Dim dx = 0.0, dy = 0.0
                If p2.X < ext.MinPoint.X Then dx = ext.MinPoint.X - p2.X
                If p2.X > ext.MaxPoint.X Then dx = p2.X - ext.MaxPoint.X
                If p2.Y < ext.MinPoint.Y Then dy = ext.MinPoint.Y - p2.Y
                If p2.Y > ext.MaxPoint.Y Then dy = p2.Y - ext.MaxPoint.Y
                dist = Math.Sqrt(dx * dx + dy * dy)
                nearPt = p2
                Return True
            End If
        Catch
            Return False
        End Try
    End Function

    '--- تحليل مُجمّع حسب قيمة المسافة ثم LINQ ---
    Public Shared Function AnalyzeGrouped(alignmentId As ObjectId,
                                          rules As List(Of CollisionRule),
                                          stepMeters As Double,
                                          progress As Action(Of Integer, Integer)) As List(Of CollisionResult)
        ' Drops nulls, blank layers and non-positive distances; distances that round alike to 3
        ' decimals, such as 2.0004 and 2.0, share a group, yet each rule is still searched
        ' separately and keeps its own Distance.
        Dim groups = rules _
            .Where(Function(r) r IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(r.LayerName) AndAlso r.Distance > 0) _
            .GroupBy(Function(r) Math.Round(r.Distance, 3)) _
            .ToList()

        Dim allRes As New List(Of CollisionResult)
        Dim total = groups.Count, done = 0

        For Each g In groups
            done += 1
            If progress IsNot Nothing Then progress(done, total) ' تقدم على مستوى المجموعات
            Dim grpRules = g.ToList()
            ' Each call opens a new transaction and rebuilds the centreline polyline; inner
            ' progress is suppressed, so progress counts groups.
            Dim res = Analyze(alignmentId, grpRules, stepMeters, Nothing)
            allRes.AddRange(res)
        Next

        Return allRes
    End Function

End Class
