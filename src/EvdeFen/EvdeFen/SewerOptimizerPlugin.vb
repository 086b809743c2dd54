' Turns the lines and polylines on one drawing layer into a planar graph of node indices. From a
' picked start point, it searches that graph for the longest chains along which a pipe laid at a
' fixed start depth and a constant slope keeps more than a minimum cover below a Civil 3D TIN
' surface. The command opens a modeless form, and its Analyze handler parses the fields into a
' shared Settings object and calls AnalyzeAndDraw. AnalyzeAndDraw builds the graph, lets
' FindTopKRoutes repeat a depth-first search with a growing set of banned edges, and draws
' everything in one transaction. The longest routes become 3D polylines at invert elevation, all
' found routes feed a convex-hull boundary, and a circle marks the start.
Imports CData
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports System.Globalization
Namespace Global.EvdeFen.EvdeFen
Public Class SewerOptimizerPlugin
    ''' <summary>
    ''' One instance lives for the whole session, so values entered in the form survive between runs
    ''' of the command; the form writes into this same object.
    ''' </summary>
    Private Shared _settings As New Settings()
    <CommandMethod("SEWER_OPTIMIZER")>
    Public Sub SewerOptimizerCommand()
        ' The command stops with a message box when the authorization check on MyPlugin fails.
        If Not MyPlugin.IsAuthorized Then
            System.Windows.MessageBox.Show("Приятно что знаете команды, но активировать прийдётся.", 64)
            Return
        End If
        Try
            ' The form is shown modeless so the user can pick objects and points in the drawing
            ' while it stays open; its own handlers start the analysis.
            Dim form As New SewerForm(_settings)
            Application.ShowModelessDialog(form)
        Catch ex As Exception
            ' Errors while creating or showing the form are reported on the command line and not
            ' rethrown.
            Dim ed = Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vblf & "Ошибка: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens each surface in its own short transaction and returns the first TIN surface whose name
    ''' matches exactly, or ObjectId.Null when none does, which Analyze checks. With two surfaces of
    ''' the same name, the first in GetSurfaceIds order wins.
    ''' </summary>
    Private Shared Function FindSurfaceByName(name As String) As ObjectId
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim civilDoc = CivilApplication.ActiveDocument
        For Each surfId As ObjectId In civilDoc.GetSurfaceIds()
            Using tr = doc.Database.TransactionManager.StartTransaction()
                Dim tin = TryCast(tr.GetObject(surfId, OpenMode.ForRead), TinSurface)
                If tin IsNot Nothing AndAlso tin.Name = name Then
                    tr.Commit()
                    Return surfId
                End If
                tr.Commit()
            End Using
        Next
        Return ObjectId.Null
    End Function
    ''' <summary>
    ''' Restricts the pick to TinSurface and its subclasses; any status other than OK, such as a
    ''' cancel, yields ObjectId.Null.
    ''' </summary>
    Private Shared Function SelectTinSurface(ed As Editor) As ObjectId
        Dim opts As New PromptEntityOptions(vbLf & "Выберите поверхность (TinSurface):")
        opts.SetRejectMessage("Нужно выбрать поверхность Civil 3D.")
        opts.AddAllowedClass(GetType(TinSurface), True)
        Dim res = ed.GetEntity(opts)
        If res.Status <> PromptStatus.OK Then Return ObjectId.Null
        Return res.ObjectId
    End Function
    ''' <summary>
    ''' Runs the whole analysis in one transaction under a document lock, which a modeless dialog
    ''' needs before it may write to the database. Throws when the layer yields fewer than two nodes
    ''' or no edges, or when no route is found; Analyze catches the exception and shows its message.
    ''' </summary>
    Private Shared Sub AnalyzeAndDraw(surfaceId As ObjectId,
                                     trackLayerName As String,
                                     startPoint As Point3d,
                                     settings As Settings)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim nodes As New List(Of Node)
        Dim edges As New List(Of Edge)

        ed.WriteMessage(vblf & "Чтение трасс со слоя: " & trackLayerName)

        Using docLock = doc.LockDocument(),
              tr = db.TransactionManager.StartTransaction()
            Dim tin = DirectCast(tr.GetObject(surfaceId, OpenMode.ForRead), TinSurface)
            BuildGraphFromDrawing(tr, db, trackLayerName, nodes, edges, settings.MergeTolerance)

            ' Fewer than two nodes or zero edges leaves nothing to walk, and this check also
            ' guarantees that FindNearestNode below returns a real index rather than -1.
            If nodes.Count < 2 OrElse edges.Count = 0 Then
                Throw New System.Exception("Не найдено трасс на выбранном слое.")
            End If
            ed.WriteMessage(vblf & $"Nodes={nodes.Count}, Edges={edges.Count}")
            ' The start snaps to the nearest graph node, but the start elevation and the drawn
            ' circle use the picked point itself.
            Dim startNode = FindNearestNode(nodes, startPoint.X, startPoint.Y)
            ' FindElevationAtXY throws for a point outside the surface, which aborts the whole
            ' run.
            Dim startGroundZ = tin.FindElevationAtXY(startPoint.X, startPoint.Y)
            ' MaxRoutesForBorder is passed as k, so up to that many distinct routes are collected
            ' for the boundary, while only TopCount of them are drawn as pipes.
            Dim allRoutes = FindTopKRoutes(nodes, edges, tin, startNode, startGroundZ,
                                           settings.StartDepth, settings.MinDepth,
                                           settings.Slope, settings.MaxRoutesForBorder, settings.MaxAttempts)
            If allRoutes.Count = 0 Then
                Throw New System.Exception("Маршруты не найдены.")
            End If

            ' Routes are ranked by plan length in Item2; with TopCount 5 and 12 routes found, the
            ' 5 longest are drawn.
            Dim topRoutes = allRoutes.OrderByDescending(Function(r) r.Item2).
                               Take(settings.TopCount).ToList()

            ' Every node of every found route, not only of the drawn ones, goes into the hull, so
            ' the boundary covers the whole reachable area; repeated points do not change the
            ' hull.
            Dim allPoints As New List(Of Point2D)
            For Each rt In allRoutes
                Dim path = rt.Item1
                For Each nodeIndex As Integer In path
                    Dim n = nodes(nodeIndex)
                    allPoints.Add(New Point2D With {.X = n.X, .Y = n.Y})
                Next
            Next
            Dim hull = ConvexHull(allPoints)
            Dim curLayerName = GetCurrentLayerName(db, tr)
            Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

            ' The circle sits at ground level at the picked start point, on the current layer.
            Dim circle As New Circle(New Point3d(startPoint.X, startPoint.Y, startGroundZ),
                                     Vector3d.ZAxis,
                                     settings.CircleRadius)
            circle.Layer = curLayerName
            btr.AppendEntity(circle)
            tr.AddNewlyCreatedDBObject(circle, True)

            For Each rt In topRoutes
                Dim path = rt.Item1
                ' The 3D polyline has to be in model space and in the transaction before vertices
                ' can be appended to it, which is why AppendVertex comes after AppendEntity.
                Dim pl As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(), False)
                pl.Layer = curLayerName
                btr.AppendEntity(pl)
                tr.AddNewlyCreatedDBObject(pl, True)
                ' lenAccum repeats the cumulative plan length that DFS used, so each vertex sits
                ' at the same invert elevation the cover check accepted. For example, with ground
                ' 100, StartDepth 3 and Slope 0.005, the vertex after 200 units of length is at 97
                ' + 200 * 0.005 = 98.
                Dim lenAccum As Double = 0.0
                Dim startInvertZ As Double = startGroundZ - settings.StartDepth
                For i As Integer = 0 To path.Count - 1
                    If i > 0 Then
                        Dim prev = nodes(path(i - 1))
                        Dim cur = nodes(path(i))
                        Dim dx = cur.X - prev.X
                        Dim dy = cur.Y - prev.Y
                        Dim seg = Math.Sqrt(dx * dx + dy * dy)
                        lenAccum += seg
                    End If

                    Dim nCur = nodes(path(i))
                    Dim bottomZ = startInvertZ + lenAccum * settings.Slope
                    Dim vert As New PolylineVertex3d(
                        New Point3d(nCur.X, nCur.Y, bottomZ))
                    pl.AppendVertex(vert)
                    tr.AddNewlyCreatedDBObject(vert, True)
                Next
            Next
            ' A hull with fewer than three points, as when all route nodes are collinear, is not
            ' drawn.
            If hull IsNot Nothing AndAlso hull.Count >= 3 Then
                Dim pl As New Polyline()
                pl.Layer = curLayerName
                pl.Closed = True
                For i As Integer = 0 To hull.Count - 1
                    pl.AddVertexAt(i, New Autodesk.AutoCAD.Geometry.Point2d(hull(i).X, hull(i).Y), 0.0, 0.0, 0.0)
                Next
                btr.AppendEntity(pl)
                tr.AddNewlyCreatedDBObject(pl, True)
            End If

            ' Commit is reached only when no step threw; otherwise disposing the uncommitted
            ' transaction discards every entity added above.
            tr.Commit()
        End Using

        ed.WriteMessage(vbLf & "Готово.")
    End Sub
    ''' <summary>
    ''' New entities go on whichever layer is current, not on the route layer.
    ''' </summary>
    Private Shared Function GetCurrentLayerName(db As Database, tr As Transaction) As String
        Dim ltr = DirectCast(tr.GetObject(db.Clayer, OpenMode.ForRead), LayerTableRecord)
        Return ltr.Name
    End Function
    ''' <summary>
    ''' Collects raw segments from model space only, keeping Line and lightweight Polyline entities
    ''' whose layer name equals layerName; other entity types, including 3D polylines, are ignored.
    ''' A polyline contributes the segments between consecutive vertices by their 2D positions, so
    ''' an arc segment is represented by its chord and Z values are dropped.
    ''' </summary>
    Private Shared Sub BuildGraphFromDrawing(tr As Transaction,
                                            db As Database,
                                            layerName As String,
                                            ByRef nodes As List(Of Node),
                                            ByRef edges As List(Of Edge),
                                            tolerance As Double)

        Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
        Dim edgesRaw As New List(Of Double())

        For Each id As ObjectId In btr
            Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
            If ent Is Nothing Then Continue For
            If ent.Layer <> layerName Then Continue For
            If TypeOf ent Is Line Then
                Dim ln = DirectCast(ent, Line)
                edgesRaw.Add({ln.StartPoint.X, ln.StartPoint.Y,
                              ln.EndPoint.X, ln.EndPoint.Y})
            ElseIf TypeOf ent Is Polyline Then
                Dim pl = DirectCast(ent, Polyline)
                If pl.NumberOfVertices < 2 Then Continue For
                For i As Integer = 0 To pl.NumberOfVertices - 2
                    Dim p1 = pl.GetPoint2dAt(i)
                    Dim p2 = pl.GetPoint2dAt(i + 1)
                    edgesRaw.Add({p1.X, p1.Y, p2.X, p2.Y})
                Next
            End If

        Next

        ' With no segments, nodes and edges stay empty, and AnalyzeAndDraw reports that no routes
        ' were found on the layer.
        If edgesRaw.Count = 0 Then Return

        BuildGraph(edgesRaw, nodes, edges, tolerance)
    End Sub
    ''' <summary>
    ''' Snaps both ends of every segment to nodes through GetOrCreateNode and appends one Edge per
    ''' segment, measured between the snapped node positions rather than the original endpoints. The
    ''' same segment drawn twice gives two edges with the same key, and a ban on that key removes
    ''' both.
    ''' </summary>
    Private Shared Sub BuildGraph(edgesRaw As List(Of Double()),
                                  ByRef nodes As List(Of Node),
                                  ByRef edges As List(Of Edge),
                                  tolerance As Double)

        For Each seg In edgesRaw
            Dim x1 = seg(0), y1 = seg(1)
            Dim x2 = seg(2), y2 = seg(3)

            Dim idA = GetOrCreateNode(nodes, x1, y1, tolerance)
            Dim idB = GetOrCreateNode(nodes, x2, y2, tolerance)

            ' A segment no longer than the tolerance can collapse onto a single node, and that
            ' zero-length self-loop is dropped.
            If idA = idB Then Continue For

            Dim dx = nodes(idA).X - nodes(idB).X
            Dim dy = nodes(idA).Y - nodes(idB).Y

            Dim length = Math.Sqrt(dx * dx + dy * dy)
            Dim key = MakeEdgeKey(idA, idB)
            edges.Add(New Edge With {.A = idA, .B = idB, .Length = length, .Key = key})
        Next
    End Sub
    ''' <summary>
    ''' Orders the two indices so both directions give the same key; (7, 3) and (3, 7) both become
    ''' "3_7". Bans rely on this to match an edge whichever way it was walked.
    ''' </summary>
    Private Shared Function MakeEdgeKey(a As Integer, b As Integer) As String
        If a < b Then
            Return a.ToString() & "_" & b.ToString()
        Else
            Return b.ToString() & "_" & a.ToString()
        End If
    End Function
    ''' <summary>
    ''' A linear scan returns the first existing node within tolerance, so a merged point keeps the
    ''' coordinates of the node it joins. With tolerance 3, a point at (12, 11) joins a node at (10,
    ''' 10) because the distance is about 2.24, while a point 3.01 away creates a new node.
    ''' </summary>
    Private Shared Function GetOrCreateNode(nodes As List(Of Node),
                                            x As Double, y As Double,
                                            tolerance As Double) As Integer

        For i As Integer = 0 To nodes.Count - 1
            Dim dx = nodes(i).X - x
            Dim dy = nodes(i).Y - y
            If Math.Sqrt(dx * dx + dy * dy) <= tolerance Then
                Return i
            End If
        Next

        nodes.Add(New Node With {.X = x, .Y = y})
        Return nodes.Count - 1
    End Function
    ''' <summary>
    ''' Finds the nearest node by plan distance and returns -1 for an empty list; on ties the lower
    ''' index is kept because the comparison is strict.
    ''' </summary>
    Private Shared Function FindNearestNode(nodes As List(Of Node),
                                            x As Double, y As Double) As Integer
        Dim bestIdx As Integer = -1
        Dim bestDist As Double = Double.MaxValue

        For i As Integer = 0 To nodes.Count - 1
            Dim dx = nodes(i).X - x
            Dim dy = nodes(i).Y - y
            Dim d = Math.Sqrt(dx * dx + dy * dy)
            If d < bestDist Then
                bestDist = d
                bestIdx = i
            End If
        Next

        Return bestIdx
    End Function
    ''' <summary>
    ''' Repeats FindLongestValidRoute up to maxAttempts times, each time with more edges banned so
    ''' the search is pushed onto a different route. A new route is stored with its plan length, and
    ''' its longest segment is banned. A route already stored is not counted and gets a random
    ''' segment banned instead. The loop ends after k distinct routes, after maxAttempts, or when no
    ''' route of at least two nodes remains, and the bans only accumulate within one call.
    ''' </summary>
    Private Shared Function FindTopKRoutes(nodes As List(Of Node),
                                           edges As List(Of Edge),
                                           surface As TinSurface,
                                           startNode As Integer,
                                           startGroundZ As Double,
                                           startDepth As Double,
                                           minDepth As Double,
                                           slope As Double,
                                           k As Integer,
                                           maxAttempts As Integer) As List(Of Tuple(Of List(Of Integer), Double))

        Dim allRoutes As New List(Of Tuple(Of List(Of Integer), Double))
        Dim bannedEdges As New HashSet(Of String)()
        For attempt As Integer = 1 To maxAttempts

            Dim route = FindLongestValidRoute(nodes, edges, surface,
                                                     startNode, startGroundZ,
                                                     startDepth, minDepth,
                                                     slope, bannedEdges)

            If route Is Nothing OrElse route.Count < 2 Then
                Exit For
            End If

            Dim len = ComputeRouteLength(route, nodes)
            ' Routes are compared by their joined node sequence, such as "4-9-12"; every route
            ' starts at the same node, so equal strings mean the same path.
            Dim sig = String.Join("-", route)
            If allRoutes.Any(Function(r) String.Join("-", r.Item1) = sig) Then
                BanRandomEdgeFromRoute(route, bannedEdges)
                Continue For
            End If
            allRoutes.Add(New Tuple(Of List(Of Integer), Double)(route, len))

            If allRoutes.Count >= k Then Exit For
            BanBestEdgeFromRoute(route, nodes, bannedEdges)
        Next

        Return allRoutes
    End Function
    ''' <summary>
    ''' r.Next(0, Count - 1) yields an index from 0 to Count - 2, so idx + 1 stays inside the route.
    ''' Routes shorter than three nodes leave the banned set unchanged, and the Static Random is
    ''' created once and reused across calls.
    ''' </summary>
    Private Shared Sub BanRandomEdgeFromRoute(route As List(Of Integer),
                                              bannedEdges As HashSet(Of String))
        If route.Count < 3 Then Return
        Static r As New Random()
        Dim idx = r.Next(0, route.Count - 1)
        Dim a = route(idx)
        Dim b = route(idx + 1)
        bannedEdges.Add(MakeEdgeKey(a, b))
    End Sub
    ''' <summary>
    ''' Bans the segment with the greatest plan length; among equal lengths the first one along the
    ''' route wins because the comparison is strict. A route of a single node leaves bestA at -1 and
    ''' bans nothing.
    ''' </summary>
    Private Shared Sub BanBestEdgeFromRoute(route As List(Of Integer),
                                            nodes As List(Of Node),
                                            bannedEdges As HashSet(Of String))
        Dim bestLen As Double = -1.0
        Dim bestA As Integer = -1
        Dim bestB As Integer = -1

        For i As Integer = 0 To route.Count - 2
            Dim a = route(i)
            Dim b = route(i + 1)

            Dim dx = nodes(a).X - nodes(b).X
            Dim dy = nodes(a).Y - nodes(b).Y
            Dim l = Math.Sqrt(dx * dx + dy * dy)

            If l > bestLen Then
                bestLen = l
                bestA = a
                bestB = b
            End If
        Next

        If bestA = -1 Then Return

        bannedEdges.Add(MakeEdgeKey(bestA, bestB))
    End Sub
    ''' <summary>
    ''' Sums the plan distances between consecutive nodes, with elevation and slope playing no part;
    ''' a one-node route gives 0.
    ''' </summary>
    Private Shared Function ComputeRouteLength(route As List(Of Integer), nodes As List(Of Node)) As Double
        Dim total As Double = 0.0
        For i As Integer = 0 To route.Count - 2
            Dim a = nodes(route(i))
            Dim b = nodes(route(i + 1))
            Dim dx = b.X - a.X
            Dim dy = b.Y - a.Y
            total += Math.Sqrt(dx * dx + dy * dy)
        Next
        Return total
    End Function
    ''' <summary>
    ''' Builds a fresh adjacency list that leaves out banned edges, then runs an exhaustive
    ''' depth-first search from startNode. Returns Nothing when no neighbour of the start passes the
    ''' cover check, because the start alone has length 0 and bestLen also starts at 0.
    ''' </summary>
    Private Shared Function FindLongestValidRoute(nodes As List(Of Node),
                                                  edges As List(Of Edge),
                                                  surface As TinSurface,
                                                  startNode As Integer,
                                                  startGroundZ As Double,
                                                  startDepth As Double,
                                                  minDepth As Double,
                                                  slope As Double,
                                                  bannedEdges As HashSet(Of String)) As List(Of Integer)

        Dim adj(nodes.Count - 1) As List(Of Edge)
        For i As Integer = 0 To nodes.Count - 1
            adj(i) = New List(Of Edge)()
        Next
        For Each e In edges
            If bannedEdges.Contains(e.Key) Then Continue For
            adj(e.A).Add(e)
            ' Each undirected edge is stored twice, with the copy reversed so that B is always the
            ' far node when walking from adj(node).
            adj(e.B).Add(New Edge With {.A = e.B, .B = e.A, .Length = e.Length, .Key = e.Key})
        Next

        Dim bestPath As New List(Of Integer)()
        Dim bestLen As Double = 0.0
        Dim visited As New HashSet(Of Integer)()
        Dim currentPath As New List(Of Integer)()

        currentPath.Add(startNode)
        DFS(startNode, 0.0, startGroundZ, startDepth, minDepth, slope,
            nodes, adj, surface,
            visited, currentPath, bestPath, bestLen)

        If bestPath.Count = 0 Then Return Nothing
        Return bestPath
    End Function
    ''' <summary>
    ''' Backtracks over simple paths: a node is marked visited on entry and unmarked on exit, so it
    ''' can appear on other branches but never twice in one path. Whenever the running length
    ''' exceeds bestLen, a copy of currentPath is taken as the best path. bestPath and bestLen are
    ''' passed ByRef so the result survives the recursion.
    ''' </summary>
    Private Shared Sub DFS(node As Integer,
                           currentLen As Double,
                           startGroundZ As Double,
                           startDepth As Double,
                           minDepth As Double,
                           slope As Double,
                           nodes As List(Of Node),
                           adj() As List(Of Edge),
                           surface As TinSurface,
                           visited As HashSet(Of Integer),
                           currentPath As List(Of Integer),
                           ByRef bestPath As List(Of Integer),
                           ByRef bestLen As Double)

        visited.Add(node)
        If currentLen > bestLen Then
            bestLen = currentLen
            bestPath = New List(Of Integer)(currentPath)
        End If
        For Each e In adj(node)
            If visited.Contains(e.B) Then Continue For
            Dim newLen = currentLen + e.Length
            Dim xB = nodes(e.B).X
            Dim yB = nodes(e.B).Y
            Dim groundZ As Double
            ' A node outside the surface makes FindElevationAtXY throw, and that neighbour is
            ' skipped.
            Try
                groundZ = surface.FindElevationAtXY(xB, yB)
            Catch
                Continue For
            End Try
            ' The invert comes from the start elevation and the path length so far, not from the
            ' parent node. For example, with startGroundZ 100, startDepth 3, slope 0.005 and
            ' newLen 100, bottomZ is 97.5. Ground at 99.5 then gives a cover of 2.0, above
            ' minDepth 1.5, so the walk continues, while ground at 98.9 gives a cover of 1.4 and
            ' rejects the neighbour.
            Dim startInvertZ = startGroundZ - startDepth
            Dim bottomZ = startInvertZ + newLen * slope
            Dim cover = groundZ - bottomZ
            ' A cover exactly equal to minDepth is rejected as well.
            If cover <= minDepth Then Continue For
            currentPath.Add(e.B)
            DFS(e.B, newLen, startGroundZ, startDepth, minDepth, slope,
                nodes, adj, surface,
                visited, currentPath, bestPath, bestLen)
            ' Removing the node after the recursive call keeps currentPath matching the walked
            ' path for the next neighbour.
            currentPath.RemoveAt(currentPath.Count - 1)
        Next

        visited.Remove(node)
    End Sub
    ''' <summary>
    ''' The result is positive for a counter-clockwise turn o→a→b, negative for a clockwise turn and
    ''' zero when the points are collinear.
    ''' </summary>
    Private Shared Function Cross(o As Point2D, a As Point2D, b As Point2D) As Double
        Return (a.X - o.X) * (b.Y - o.Y) - (a.Y - o.Y) * (b.X - o.X)
    End Function
    ''' <summary>
    ''' Sorts the points by X then Y and builds a lower chain left to right and an upper chain right
    ''' to left. Each chain pops any point that does not make a strict left turn, so collinear and
    ''' repeated points are dropped. The last point of each chain is the first of the other and is
    ''' removed before joining, which gives a counter-clockwise ring with no repeated closing point.
    ''' Fewer than three input points return an empty list.
    ''' </summary>
    Private Shared Function ConvexHull(points As List(Of Point2D)) As List(Of Point2D)
        If points Is Nothing OrElse points.Count < 3 Then
            Return New List(Of Point2D)()
        End If
        Dim pts = points.OrderBy(Function(p) p.X).ThenBy(Function(p) p.Y).ToList()

        Dim lower As New List(Of Point2D)()
        For Each p In pts
            While lower.Count >= 2 AndAlso
                  Cross(lower(lower.Count - 2), lower(lower.Count - 1), p) <= 0
                lower.RemoveAt(lower.Count - 1)
            End While
            lower.Add(p)
        Next
        Dim upper As New List(Of Point2D)()
        For i As Integer = pts.Count - 1 To 0 Step -1
            Dim p = pts(i)
            While upper.Count >= 2 AndAlso
                  Cross(upper(upper.Count - 2), upper(upper.Count - 1), p) <= 0
                upper.RemoveAt(upper.Count - 1)
            End While
            upper.Add(p)
        Next
        lower.RemoveAt(lower.Count - 1)
        upper.RemoveAt(upper.Count - 1)
        lower.AddRange(upper)
        Return lower
    End Function

    ''' <summary>
    ''' Holds the values shared between the form and the analysis; the form edits only the first
    ''' six, so MaxRoutesForBorder and MaxAttempts keep these defaults.
    ''' </summary>
    Public Class Settings
        Public StartDepth As Double = 3.0
        Public MinDepth As Double = 1.5
        ''' <summary>
        ''' The invert rises by this much per unit of plan length, so 0.005 is 5 per thousand.
        ''' </summary>
        Public Slope As Double = 0.0050
        Public TopCount As Integer = 5
        ''' <summary>
        ''' Segment endpoints within this plan distance are merged into one node.
        ''' </summary>
        Public MergeTolerance As Double = 3.0
        Public CircleRadius As Double = 25.0
        Public MaxRoutesForBorder As Integer = 200
        Public MaxAttempts As Integer = 3000
    End Class

    Public Class Node
        Public X As Double
        Public Y As Double
    End Class

    ''' <summary>
    ''' Links two node indices without direction; Key is the ordered pair built by MakeEdgeKey, and
    ''' bans match on it.
    ''' </summary>
    Public Class Edge
        Public A As Integer
        Public B As Integer
        Public Length As Double
        Public Key As String
    End Class

    Public Class Point2D
        Public X As Double
        Public Y As Double
    End Class

    ''' <summary>
    ''' Builds its controls in code, and the Analyze button writes the parsed values back into the
    ''' shared Settings before starting a run.
    ''' </summary>
    Public Class SewerForm
        Inherits System.Windows.Forms.Form

        Private _settings As Settings

        Private txtStartDepth As TextBox
        Private txtMinDepth As TextBox
        Private txtSlope As TextBox
        Private txtTopCount As TextBox
        Private txtMergeTol As TextBox
        Private txtRadius As TextBox
        Private cmbLayer As ComboBox
        Private cmbSurface As ComboBox
        Private btnRefresh As Button
        Private btnAnalyze As Button

        Public Sub New(settings As Settings)
            _settings = settings
            Me.Text = "Sewer Optimizer (Civil 3D)"
            Me.Width = 420
            Me.Height = 260
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            ' Each row moves down by 23 pixels, and AddLabel nudges labels 4 pixels lower to line
            ' up with the text boxes.
            Dim y = 10
            AddLabel("Начальная глубина:", 15, y)
            txtStartDepth = AddTextBox(settings.StartDepth.ToString(CultureInfo.InvariantCulture), 190, y) : y += 23

            AddLabel("Конечная глубина:", 15, y)
            txtMinDepth = AddTextBox(settings.MinDepth.ToString(CultureInfo.InvariantCulture), 190, y) : y += 23

            AddLabel("Уклон (например 0.007):", 15, y)
            txtSlope = AddTextBox(settings.Slope.ToString(CultureInfo.InvariantCulture), 190, y) : y += 23

            AddLabel("TOP вариантов трасс:", 15, y)
            txtTopCount = AddTextBox(settings.TopCount.ToString(), 190, y) : y += 23

            AddLabel("Допуск соединения:", 15, y)
            txtMergeTol = AddTextBox(settings.MergeTolerance.ToString(CultureInfo.InvariantCulture), 190, y) : y += 23

            AddLabel("Радиус круга:", 15, y)
            txtRadius = AddTextBox(settings.CircleRadius.ToString(CultureInfo.InvariantCulture), 190, y) : y += 23

            AddLabel("Слой трасс:", 15, y)
            cmbLayer = New ComboBox
            cmbLayer.Left = 190
            cmbLayer.Top = y
            cmbLayer.Width = 170
            cmbLayer.DropDownStyle = ComboBoxStyle.DropDownList
            Me.Controls.Add(cmbLayer)
            ' This small button lets the user pick a drawing object and selects that object's
            ' layer in the list.
            Dim btnPickLayer As New Button
            btnPickLayer.Text = "V"
            btnPickLayer.Left = 363
            btnPickLayer.Top = y - 3
            btnPickLayer.Width = 28
            btnPickLayer.Height = 26
            AddHandler btnPickLayer.Click, AddressOf PickLayerFromEntity
            Me.Controls.Add(btnPickLayer)
            y += 23
            AddLabel("Поверхность:", 15, y)

            cmbSurface = New ComboBox
            cmbSurface.Left = 190
            cmbSurface.Top = y
            cmbSurface.Width = 200
            cmbSurface.DropDownStyle = ComboBoxStyle.DropDownList
            Me.Controls.Add(cmbSurface)
            y += 23

            btnRefresh = New Button
            btnRefresh.Text = "Обновить"
            btnRefresh.Left = 15
            btnRefresh.Top = y
            btnRefresh.Width = 150
            AddHandler btnRefresh.Click, AddressOf RefreshLayers
            Me.Controls.Add(btnRefresh)

            btnAnalyze = New Button
            btnAnalyze.Text = "Проанализировать"
            btnAnalyze.Left = 190
            btnAnalyze.Top = y
            btnAnalyze.Width = 200
            AddHandler btnAnalyze.Click, AddressOf Analyze
            Me.Controls.Add(btnAnalyze)
            y += 40
            ' Both lists are filled here and again only through the refresh button, so layers or
            ' surfaces created later appear only after a refresh.
            LoadLayers()
            LoadSurfaces()
        End Sub
        ''' <summary>
        ''' Uses one transaction per surface id, leaves out non-TIN surfaces, sorts the names and
        ''' selects the first one.
        ''' </summary>
        Private Sub LoadSurfaces()
            cmbSurface.Items.Clear()

            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim civilDoc = CivilApplication.ActiveDocument

            Dim list As New List(Of String)

            For Each surfId As ObjectId In civilDoc.GetSurfaceIds()
                Using tr = doc.Database.TransactionManager.StartTransaction()
                    Dim tin = TryCast(tr.GetObject(surfId, OpenMode.ForRead), TinSurface)
                    If tin IsNot Nothing Then
                        list.Add(tin.Name)
                    End If
                    tr.Commit()
                End Using
            Next

            list.Sort()
            For Each name As String In list
                cmbSurface.Items.Add(name)
            Next

            If cmbSurface.Items.Count > 0 Then cmbSurface.SelectedIndex = 0
        End Sub
        Private Sub PickLayerFromEntity(sender As Object, e As EventArgs)
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim ed = doc.Editor
            Dim db = doc.Database

            ' The form is hidden while the user picks in the drawing and shown again on every way
            ' out, including a cancel and an error.
            Me.Hide()

            Try
                Dim pe = New PromptEntityOptions(vbLf & "Выберите объект трассы:")
                Dim pr = ed.GetEntity(pe)
                If pr.Status <> PromptStatus.OK Then
                    Me.Show()
                    Return
                End If

                Using tr = db.TransactionManager.StartTransaction()
                    Dim ent = TryCast(tr.GetObject(pr.ObjectId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                    ' If the picked object's layer is not in the list, for example a layer created
                    ' after loading, the current selection stays unchanged.
                    If ent IsNot Nothing Then
                        Dim layerName As String = ent.Layer
                        For i As Integer = 0 To cmbLayer.Items.Count - 1
                            If cmbLayer.Items(i).ToString() = layerName Then
                                cmbLayer.SelectedIndex = i
                                Exit For
                            End If
                        Next
                    End If

                    tr.Commit()
                End Using

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Ошибка")
            End Try

            Me.Show()
        End Sub
        Private Sub AddLabel(text As String, x As Integer, y As Integer)
            Dim lbl As New Label
            lbl.Text = text
            lbl.Left = x
            lbl.Top = y + 4
            lbl.Width = 170
            Me.Controls.Add(lbl)
        End Sub

        Private Function AddTextBox(value As String, x As Integer, y As Integer) As TextBox
            Dim tb As New TextBox
            tb.Text = value
            tb.Left = x
            tb.Top = y
            tb.Width = 200
            Me.Controls.Add(tb)
            Return tb
        End Function

        ''' <summary>
        ''' Commas become dots before parsing with the invariant culture, so both "0,007" and
        ''' "0.007" read as 0.007, while "1,000.5" turns into "1.000.5" and is rejected.
        ''' </summary>
        Private Function ParseDouble(tb As TextBox, name As String) As Double
            Dim culture = CultureInfo.InvariantCulture
            Dim s = tb.Text.Trim().Replace(",", ".")
            Dim d As Double
            If Not Double.TryParse(s, System.Globalization.NumberStyles.Float, culture, d) Then
                Throw New System.Exception("Неверное значение: " & name)
            End If
            Return d
        End Function

        ''' <summary>
        ''' Parses with the current culture and the default integer style, unlike ParseDouble.
        ''' </summary>
        Private Function ParseInt(tb As TextBox, name As String) As Integer
            Dim i As Integer
            If Not Integer.TryParse(tb.Text.Trim(), i) Then
                Throw New System.Exception("Неверное значение: " & name)
            End If
            Return i
        End Function
        ''' <summary>
        ''' Lists every layer in the layer table, sorted by name, and selects the first one.
        ''' </summary>
        Private Sub LoadLayers()
            cmbLayer.Items.Clear()
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim db = doc.Database

            Using tr = db.TransactionManager.StartTransaction()
                Dim lt = DirectCast(
                tr.GetObject(db.LayerTableId, OpenMode.ForRead),
                LayerTable)

                Dim names As New List(Of String)

                For Each id In lt
                    Dim ltr = DirectCast(
                    tr.GetObject(id, OpenMode.ForRead),
                    LayerTableRecord)
                    names.Add(ltr.Name)
                Next

                names.Sort()

                For Each s In names
                    cmbLayer.Items.Add(s)
                Next

                tr.Commit()
            End Using

            If cmbLayer.Items.Count > 0 Then
                cmbLayer.SelectedIndex = 0
            End If
        End Sub
        Private Sub RefreshLayers(sender As Object, e As EventArgs)
            LoadLayers()
            LoadSurfaces()
        End Sub
        ''' <summary>
        ''' Parses each field in turn, so an unparsable field stops the run with a message while the
        ''' fields parsed before it are already stored in the shared Settings. Then it checks the
        ''' depth order, the TopCount range of 1 to 50, and the layer and surface choice, and asks
        ''' for the start point, where a cancel returns silently. Any exception from parsing or from
        ''' AnalyzeAndDraw is shown in a message box.
        ''' </summary>
        Private Sub Analyze(sender As Object, e As EventArgs)

            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim ed = doc.Editor

            Try
                _settings.StartDepth = ParseDouble(txtStartDepth, "StartDepth")
                _settings.MinDepth = ParseDouble(txtMinDepth, "MinDepth")
                _settings.Slope = ParseDouble(txtSlope, "Slope")
                _settings.TopCount = ParseInt(txtTopCount, "TopCount")
                _settings.MergeTolerance = ParseDouble(txtMergeTol, "MergeTolerance")
                _settings.CircleRadius = ParseDouble(txtRadius, "CircleRadius")

                ' StartDepth must exceed MinDepth, and equal values are refused too.
                If _settings.StartDepth <= _settings.MinDepth Then
                    MessageBox.Show("StartDepth должен быть больше MinDepth.", "Ошибка")
                    Return
                End If
                If _settings.TopCount < 1 OrElse _settings.TopCount > 50 Then
                    MessageBox.Show("TopCount должен быть от 1 до 50.", "Ошибка")
                    Return
                End If
                Dim layerName As String = cmbLayer.Text
                If String.IsNullOrWhiteSpace(layerName) Then
                    MessageBox.Show("Выберите слой трасс.", "Ошибка")
                    Return
                End If
                Dim surfName As String = cmbSurface.Text
                If String.IsNullOrWhiteSpace(surfName) Then
                    MessageBox.Show("Выберите поверхность.", "Ошибка")
                    Return
                End If

                Dim surfId = FindSurfaceByName(surfName)
                If surfId = ObjectId.Null Then
                    MessageBox.Show("Поверхность не найдена.", "Ошибка")
                    Return
                End If

                Dim ptOpts = New PromptPointOptions(vbLf & "Укажите стартовую точку:")
                Dim ptRes = ed.GetPoint(ptOpts)
                If ptRes.Status <> PromptStatus.OK Then Return
                Dim startPoint = ptRes.Value

                AnalyzeAndDraw(surfId, layerName, startPoint, _settings)

            Catch ex As System.Exception
                MessageBox.Show(ex.Message, "Ошибка")
            End Try

        End Sub
    End Class
End Class
End Namespace
