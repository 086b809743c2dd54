' Adds three Civil 3D commands that insert extra vertices into an alignment. Each vertex is made
' by cutting one straight segment into two fixed lines at a chosen point. SPLITALIGN takes a
' cutting line from two picked points. SPLITALIGN_STEP cuts at evenly spaced stations, and
' SPLIT_BY_STRUCT cuts at the centerline points nearest to selected structures. All three end in
' SplitAlignmentCore, which intersects the cutting segment with a sampled trace of the alignment,
' finds the segment at that station and rebuilds it. HasNodeNearPoint is used beforehand so that
' no new vertex lands close to an existing segment end.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports System.Reflection

Namespace CData
    ''' <summary>
    ''' Keeps no state between commands: every method reads the active document and reopens the
    ''' alignment by ObjectId in its own transactions.
    ''' </summary>
    Public Class AlignmentSplitCommands
        ''' <summary>
        ''' Interactive split: the user picks an alignment, then two points that form the cutting
        ''' segment passed to SplitAlignmentCore.
        ''' </summary>
        <CommandMethod("SPLITALIGN")>
        Public Sub SplitAlignmentInteractive()
            ' Without authorization, the command shows a message and exits before any prompt.
            If Not MyPlugin.IsAuthorized Then
                MsgBox("Приятно что знаете команды, но активировать прийдётся.", MsgBoxStyle.Information)
                Return
            End If

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor

            Try
                Dim alignOpt As New PromptEntityOptions(vbLf & "Выберите трассу (Alignment): ")
                alignOpt.SetRejectMessage(vbLf & "Это не трасса!")
                ' Passing True also accepts classes derived from Alignment.
                alignOpt.AddAllowedClass(GetType(Alignment), True)
                Dim alignRes As PromptEntityResult = ed.GetEntity(alignOpt)
                If alignRes.Status <> PromptStatus.OK Then Return

                Dim p1opt As New PromptPointOptions(vbLf & "Укажите первую точку: ")
                Dim p1res As PromptPointResult = ed.GetPoint(p1opt)
                If p1res.Status <> PromptStatus.OK Then Return
                Dim pt1 As Point3d = p1res.Value

                Dim p2opt As New PromptPointOptions(vbLf & "Укажите вторую точку: ")
                ' Rubber-bands a dashed line from the first point, so the user sees the cutting
                ' segment while picking its other end.
                p2opt.BasePoint = pt1
                p2opt.UseBasePoint = True
                p2opt.UseDashedLine = True
                Dim p2res As PromptPointResult = ed.GetPoint(p2opt)
                If p2res.Status <> PromptStatus.OK Then Return
                Dim pt2 As Point3d = p2res.Value

                ' The two points are used as given, in world X and Y. If the segment they form
                ' crosses the alignment nowhere, or crosses it on a non-line segment or at an
                ' existing vertex, the core returns False and only the failure message is shown.
                Dim ok = SplitAlignmentCore(alignRes.ObjectId, pt1, pt2)
                If ok Then
                    ed.WriteMessage(vbLf & "Разрез выполнен успешно.")
                Else
                    ed.WriteMessage(vbLf & "Разрез не выполнен.")
                End If
            Catch ex As Exception
                ed.WriteMessage(vbLf & "Ошибка: " & ex.ToString())
            End Try
        End Sub
        ''' <summary>
        ''' Splits at every multiple of a step, measured from the starting station. The points can
        ''' optionally be marked with circles first. Splits are then done from the last station back
        ''' to the first.
        ''' </summary>
        <CommandMethod("SPLITALIGN_STEP")>
        Public Sub SplitAlignmentByStep()
            If Not MyPlugin.IsAuthorized Then
                MsgBox("Приятно что знаете команды, но активировать прийдётся.", MsgBoxStyle.Information)
                Return
            End If

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor
            Dim db As Database = doc.Database

            Try
                ' Выбор трассы
                Dim alignOpt As New PromptEntityOptions(vbLf & "Выберите трассу (Alignment): ")
                alignOpt.SetRejectMessage(vbLf & "Это не трасса!")
                alignOpt.AddAllowedClass(GetType(Alignment), True)
                Dim alignRes As PromptEntityResult = ed.GetEntity(alignOpt)
                If alignRes.Status <> PromptStatus.OK Then Return

                ' Шаг разбиения
                Dim stepOpt As New PromptDoubleOptions(vbLf & "Введите шаг разбиения (станция): ")
                stepOpt.AllowNegative = False
                stepOpt.AllowZero = False
                ' Pressing Enter accepts 160 as the step. Zero and negative values are rejected by
                ' the prompt itself, so the station loop below always advances.
                stepOpt.DefaultValue = 160.0
                Dim stepRes As PromptDoubleResult = ed.GetDouble(stepOpt)
                If stepRes.Status <> PromptStatus.OK Then Return
                Dim stepSize As Double = stepRes.Value

                ' Спросить, размечать ли узлы
                Dim markOpt As New PromptKeywordOptions(vbLf & "Отметить узлы? [Да/Нет] ", "Да Нет")
                ' AllowNone lets Enter pass with status OK and an empty StringResult. The test
                ' below counts that as a yes, like the default keyword.
                markOpt.AllowNone = True
                markOpt.Keywords.Default = "Да"
                Dim markRes = ed.GetKeywords(markOpt)
                If markRes.Status <> PromptStatus.OK Then Return
                Dim doMark As Boolean = (markRes.StringResult = "Да" OrElse markRes.StringResult = "")

                ' Радиус кружка при необходимости
                Dim circleRadius As Double = 1.0
                If doMark Then
                    Dim rOpt As New PromptDoubleOptions(vbLf & "Радиус кружка: ")
                    rOpt.AllowNegative = False
                    rOpt.AllowZero = False
                    rOpt.DefaultValue = 1.0
                    Dim rRes As PromptDoubleResult = ed.GetDouble(rOpt)
                    If rRes.Status <> PromptStatus.OK Then Return
                    circleRadius = rRes.Value
                End If

                ' Only the station range is read in this first short transaction; the alignment is
                ' opened again for each later step.
                Dim startSta As Double
                Dim endSta As Double

                ' Диапазон трассы
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim align As Alignment = TryCast(tr.GetObject(alignRes.ObjectId, OpenMode.ForRead), Alignment)
                    If align Is Nothing Then Return
                    startSta = align.StartingStation
                    endSta = align.EndingStation
                    tr.Commit()
                End Using

                ' Список станций
                Dim stations As New List(Of Double)()
                ' Start and end are both excluded. Example: start 0, end 500, step 160 gives 160,
                ' 320 and 480. With end 480, the last value fails the 0.0001 margin, so only 160
                ' and 320 remain.
                Dim s As Double = startSta + stepSize
                While s < endSta - 0.0001
                    stations.Add(s)
                    s += stepSize
                End While
                ' An alignment no longer than one step yields no stations, and nothing is drawn or
                ' split.
                If stations.Count = 0 Then
                    ed.WriteMessage(vbLf & "Нет станций для разбиения.")
                    Return
                End If
                ' All circles are drawn before any split, in a transaction of their own, so they
                ' mark the stations as computed on the unsplit alignment.
                If doMark Then
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        Dim align As Alignment = TryCast(tr.GetObject(alignRes.ObjectId, OpenMode.ForRead), Alignment)
                        If align Is Nothing Then Return
                        ' Circles go into the current space, whether that is model space or a
                        ' paper space layout.
                        Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                        ' Размечаем все станции одним проходом
                        For Each st In stations
                            Dim x As Double = 0.0, y As Double = 0.0
                            ' Offset 0 gives the point on the centerline itself. The ByRef x and y
                            ' receive its coordinates.
                            align.PointLocation(st, 0, x, y)

                            Dim centerPt As New Point3d(x, y, 0.0)
                            Dim c As New Circle(centerPt, Vector3d.ZAxis, circleRadius)
                            btr.AppendEntity(c)
                            tr.AddNewlyCreatedDBObject(c, True)
                        Next

                        tr.Commit()
                    End Using
                End If
                ' Радиус проверки дублирующего узла
                Dim nodeCheckRadius As Double = 1.5

                Dim splitCount As Integer = 0

                ' Разбиваем от последних станций к первым, чтобы не сдвигать координаты предыдущих
                For i As Integer = stations.Count - 1 To 0 Step -1
                    ' Running from the highest station down means each cut changes only the part
                    ' of the alignment at or after a station already handled.
                    Dim st1 As Double = stations(i)

                    ' Узнаём координаты станции
                    Dim x As Double = 0.0, y As Double = 0.0
                    ' The point is looked up again for each station, in a fresh transaction,
                    ' because the previous iteration's split has already been committed.
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        Dim align As Alignment = TryCast(tr.GetObject(alignRes.ObjectId, OpenMode.ForRead), Alignment)
                        If align Is Nothing Then Return
                        align.PointLocation(st1, 0, x, y)
                        tr.Commit()
                    End Using

                    Dim centerPt As New Point3d(x, y, 0.0)

                    ' Builds a 45-degree cutting segment about 14.1 units long, centred on the
                    ' station point. Example: for the point (100,200), it runs from (95,195) to
                    ' (105,205). Its crossing with the sampled centerline gives the split point to
                    ' SplitAlignmentCore.
                    Dim p1 As New Point3d(centerPt.X - 5.0, centerPt.Y - 5.0, 0.0)
                    Dim p2 As New Point3d(centerPt.X + 5.0, centerPt.Y + 5.0, 0.0)

                    ' Если рядом уже есть узел — разбиение прекращается
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        ' A segment end within 1.5 units of the station point stops the whole
                        ' command, not just this station. Splits made at higher stations stay
                        ' committed.
                        Dim align As Alignment = TryCast(tr.GetObject(alignRes.ObjectId, OpenMode.ForRead), Alignment)
                        If align Is Nothing Then Return
                        If HasNodeNearPoint(align, centerPt, nodeCheckRadius) Then
                            ed.WriteMessage(vbLf & $"Разбиение отменено. Вблизи пикета {st1:F3} уже существует узел (радиус {nodeCheckRadius}м).")
                            Return
                        End If
                        tr.Commit()
                    End Using

                    ' A False result is counted as no cut, and the loop goes on to the next lower
                    ' station.
                    If SplitAlignmentCore(alignRes.ObjectId, p1, p2) Then
                        splitCount += 1
                    End If
                Next

                ed.WriteMessage(vbLf & $"Разбиение завершено. Разрезов: {splitCount}")

            Catch ex As Exception
                ed.WriteMessage(vbLf & "Ошибка: " & ex.ToString())
            End Try
        End Sub
        ''' <summary>
        ''' Adds a vertex on the alignment opposite each selected structure. Structures that project
        ''' off the alignment, or that lie near an existing vertex, are skipped. No authorization
        ''' check is made before the prompts.
        ''' </summary>
        <CommandMethod("SPLIT_BY_STRUCT")>
        Public Sub SplitAlignmentByStructure()

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor
            Dim db As Database = doc.Database

            Try
                ' ------------------------------------------------------------
                ' 1. Выбор трассы
                ' ------------------------------------------------------------
                Dim alignOpt As New PromptEntityOptions(vbLf & "Выберите трассу (Alignment): ")
                alignOpt.SetRejectMessage(vbLf & "Это не трасса!")
                alignOpt.AddAllowedClass(GetType(Alignment), True)
                Dim alignRes As PromptEntityResult = ed.GetEntity(alignOpt)
                If alignRes.Status <> PromptStatus.OK Then Return

                ' ------------------------------------------------------------
                ' 2. Пользователь выбирает колодцы (структуры)
                ' ------------------------------------------------------------
                Dim selOpt As New PromptSelectionOptions()
                ' The filter matches the DXF entity name of pipe network structures, so only those
                ' can be selected.
                selOpt.MessageForAdding = vbLf & "Выберите колодцы (Structures) для добавления узлов: "

                ' Фильтр: только Structures
                Dim filter As New SelectionFilter(
                New TypedValue() {New TypedValue(CInt(DxfCode.Start), "AECC_STRUCTURE")}
            )
                Dim selRes As PromptSelectionResult = ed.GetSelection(selOpt, filter)
                If selRes.Status <> PromptStatus.OK Then Return

                Dim splitCount As Integer = 0
                ' This is a distance from existing segment ends only. It does not apply between
                ' points collected in this same loop, so two close structures can both be queued.
                Dim minDist As Double = 1.0   ' мин. расстояние между существующими узлами и новым, в метрах

                ' This outer transaction stays open while the split loop runs, so each
                ' SplitAlignmentCore transaction starts inside it.
                Using tr As Transaction = db.TransactionManager.StartTransaction()

                    Dim align As Alignment = TryCast(tr.GetObject(alignRes.ObjectId, OpenMode.ForRead), Alignment)
                    If align Is Nothing Then Return

                    ' Список точек узлов для добавления
                    Dim nodePoints As New List(Of Point3d)

                    ' ------------------------------------------------------------
                    ' 3. Обрабатываем каждый колодец: находим его станцию и координаты на оси
                    ' ------------------------------------------------------------
                    For Each oid In selRes.Value.GetObjectIds()
                        ' The filter should keep other objects out; the TryCast guard skips any
                        ' selected object that is not a Structure.
                        Dim st = TryCast(tr.GetObject(oid, OpenMode.ForRead), [Structure])
                        If st Is Nothing Then Continue For

                        ' Координаты колодца
                        Dim wpt As Point3d = st.Location

                        ' ------------------------------------------------------------
                        ' 4. Проецируем точку колодца на ось, получая станцию
                        ' ------------------------------------------------------------
                        Dim sta As Double = 0
                        Dim off As Double = 0
                        ' The structure is projected onto the axis. PointLocation with offset 0
                        ' then gives the foot point on the centerline, which becomes the split
                        ' point. A structure beyond either end of the alignment is skipped.
                        Try
                            ' Only the station is used. The perpendicular offset is read into off
                            ' and ignored, so distance from the centerline does not affect the
                            ' result.
                            align.StationOffset(wpt.X, wpt.Y, sta, off)
                        Catch ex As System.Exception
                            ed.WriteMessage(vbLf & $"Колодец {st.Name} пропущен: вне трассы.")
                            Continue For
                        End Try

                        ' ------------------------------------------------------------
                        ' 5. Находим точку на оси для этой станции (PointLocation)
                        ' ------------------------------------------------------------
                        Dim xOnAlign As Double = 0
                        Dim yOnAlign As Double = 0
                        ' Converts the projected station back to a centerline point. This becomes
                        ' both the duplicate-check centre and the centre of the cutting segment.
                        align.PointLocation(sta, 0, xOnAlign, yOnAlign)
                        Dim nodePt As New Point3d(xOnAlign, yOnAlign, 0)

                        ' ------------------------------------------------------------
                        ' 6. Проверяем: если рядом уже есть узел трассы — пропускаем
                        ' ------------------------------------------------------------
                        If HasNodeNearPoint(align, nodePt, minDist) Then
                            ' A skipped structure is reported by name, and the remaining
                            ' structures are still processed.
                            ed.WriteMessage(vbLf & $"Колодец {st.Name} пропущен: узел уже есть в радиусе {minDist}м.")
                            Continue For
                        End If

                        nodePoints.Add(nodePt)
                    Next

                    ' ------------------------------------------------------------
                    ' 7. Сортировка по станции по убыванию (чтобы не сдвигать следующие разрезы)
                    ' ------------------------------------------------------------
                    Dim ordered = nodePoints.OrderByDescending(Function(p)
                                                                   ' The station is recomputed from each stored point,
                                                                   ' because the list keeps only coordinates and not
                                                                   ' the station found earlier.
                                                                   Dim s As Double = 0
                                                                   Dim o As Double = 0
                                                                   align.StationOffset(p.X, p.Y, s, o)
                                                                   Return s
                                                               End Function).ToList()

                    ' Committing here saves nothing new, since this transaction only read objects.
                    ' It comes before the splits open their own transactions.
                    tr.Commit()

                    ' ------------------------------------------------------------
                    ' 8. Для каждой точки вставляем узел через две точки (используем SplitAlignmentCore)
                    ' ------------------------------------------------------------
                    For Each pt In ordered
                        ' The same 45-degree, ±5 cutting segment as in SPLITALIGN_STEP, centred on
                        ' the point projected from the structure.
                        Dim p1 As New Point3d(pt.X - 5.0, pt.Y - 5.0, 0)
                        Dim p2 As New Point3d(pt.X + 5.0, pt.Y + 5.0, 0)

                        If SplitAlignmentCore(alignRes.ObjectId, p1, p2) Then
                            splitCount += 1
                        End If
                    Next

                End Using

                ' ------------------------------------------------------------
                ' 9. Выводим количество успешных вставок
                ' ------------------------------------------------------------
                ed.WriteMessage(vbLf & $"Обработка завершена. Добавлено узлов: {splitCount}")
                ' Regenerates the drawing, so the rebuilt alignment geometry is shown once all
                ' splits are finished.
                ed.Regen()
            Catch ex As Exception
                ' Only the message is printed here, while the other two commands print the full
                ' exception text.
                ed.WriteMessage(vbLf & "Ошибка: " & ex.Message)
            End Try
        End Sub
        '=======================================================================
        '   Вставка узла (SplitAlignmentCore)
        '=======================================================================
        Public Function SplitAlignmentCore(alignmentId As ObjectId,
                                       p1 As Point3d,
                                       p2 As Point3d) As Boolean

            ' Works on the active document, so the alignmentId must belong to that drawing's
            ' database.
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor
            Dim db As Database = doc.Database

            Try
                ' Everything below runs in one transaction. Any early Return False leaves the
                ' Using block without Commit, so the transaction is aborted. A segment already
                ' removed by RemoveAt is then restored.
                Using tr As Transaction = db.TransactionManager.StartTransaction()

                    ' Opened ForWrite because its Entities collection is modified further down.
                    Dim align As Alignment = TryCast(tr.GetObject(alignmentId, OpenMode.ForWrite), Alignment)
                    If align Is Nothing Then Return False

                    Dim startSta As Double = align.StartingStation
                    Dim endSta As Double = align.EndingStation

                    ' --- поиск точки пересечения оси с отрезком p1-p2 ---
                    Dim PointAt = Function(st1 As Double) As Point3d
                                      ' Finds a station's centerline point through reflection. It
                                      ' calls the first public four-parameter PointLocation found,
                                      ' with offset 0.
                                      Dim x As Double = 0.0
                                      Dim y As Double = 0.0

                                      ' Находим подходящую перегрузку PointLocation (ищем метод с 4 параметрами)
                                      Dim methods = align.GetType().GetMethods(BindingFlags.Instance Or BindingFlags.Public)
                                      Dim m1 = methods.Where(Function(m) m.Name = "PointLocation" AndAlso m.GetParameters().Length = 4).ToArray()
                                      If m1.Length = 0 Then
                                          Throw New Exception("Не найдена перегрузка Alignment.PointLocation.")
                                      End If

                                      Dim method0 = m1(0)
                                      ' The ByRef outputs of a reflected call come back in the
                                      ' argument array, so x and y are read from slots 2 and 3
                                      ' after Invoke.
                                      Dim args0 As Object() = {st1, 0.0, x, y}
                                      method0.Invoke(align, args0)
                                      x = CDbl(args0(2))
                                      y = CDbl(args0(3))

                                      Return New Point3d(x, y, 0.0)
                                  End Function

                    ' Below 1000 units of length, the trace is sampled every unit. From 1000 on,
                    ' the step is length/2000 with a floor of 1: a 5000-unit alignment is sampled
                    ' every 2.5, while 1500 still gives 1 because 0.75 is raised to 1.
                    Dim sampleStep As Double = 1.0
                    If endSta - startSta >= 1000.0 Then
                        sampleStep = Math.Max(1.0, (endSta - startSta) / 2000.0)
                    End If

                    Dim st0 As Double = startSta
                    ' The first sample is taken at the starting station itself. An exception here
                    ' is not caught by the loop's handler and ends the call through the outer
                    ' Catch.
                    Dim prev As Point3d = PointAt(st0)

                    Dim found As Boolean = False
                    Dim interWorld As Point3d = Point3d.Origin
                    Dim interStation As Double = 0.0

                    Dim stNext As Double = st0 + sampleStep
                    ' The 1e-9 margin keeps a sample that lands on EndingStation despite rounding
                    ' in the repeated additions.
                    While stNext <= endSta + 1.0E-9

                        Dim curr As Point3d
                        Try
                            ' If a station cannot be located, that sample is skipped and prev is
                            ' kept. The next chord then spans two steps.
                            curr = PointAt(stNext)
                        Catch
                            stNext += sampleStep
                            Continue While
                        End Try

                        Dim inter2d As Point2d
                        ' Each chord between neighbouring samples is tested against the cutting
                        ' segment. The first crossing found, walking up from the start, is the one
                        ' used.
                        If SegmentIntersect2D(
                        New Point2d(prev.X, prev.Y),
                        New Point2d(curr.X, curr.Y),
                        New Point2d(p1.X, p1.Y),
                        New Point2d(p2.X, p2.Y),
                        inter2d) Then

                            interWorld = New Point3d(inter2d.X, inter2d.Y, 0.0)

                            Dim s As Double = 0.0, off As Double = 0.0
                            ' The station is taken by projecting the crossing point back onto the
                            ' alignment, not by interpolating between the two samples.
                            align.StationOffset(interWorld.X, interWorld.Y, s, off)
                            interStation = s

                            found = True
                            Exit While
                        End If

                        st0 = stNext
                        prev = curr
                        stNext += sampleStep
                    End While

                    ' No chord crossed the cutting segment, so nothing was changed.
                    If Not found Then
                        Return False
                    End If

                    '---------------------------------------------------------------
                    '  Разрезаем сегмент Entities
                    '---------------------------------------------------------------

                    Dim entitiesCol = align.Entities
                    Dim colType = entitiesCol.GetType()
                    ' Count, the indexer, RemoveAt and AddFixedLine are all found through
                    ' reflection on the collection's runtime type, not called directly.
                    Dim count As Integer = CInt(colType.GetProperty("Count").GetValue(entitiesCol, Nothing))

                    Dim getItemM = colType.GetMethod("get_Item", BindingFlags.Instance Or BindingFlags.Public)
                    If getItemM Is Nothing Then
                        Return False
                    End If

                    Dim segObj As Object = Nothing
                    ' Holds the position of the matching segment, which is later handed to
                    ' RemoveAt.
                    Dim segIndex As Integer = -1

                    '--------------------------------------------
                    '  ПОИСК СЕГМЕНТА ПО СТАНЦИИ
                    '--------------------------------------------
                    For i As Integer = 0 To count - 1

                        Dim e = getItemM.Invoke(entitiesCol, New Object() {i})
                        If e Is Nothing Then Continue For

                        Dim tt = e.GetType()

                        ' Entities that lack StartStation or EndStation are passed over in the
                        ' search.
                        Dim startStationProp As PropertyInfo = tt.GetProperty("StartStation")
                        Dim endStationProp As PropertyInfo = tt.GetProperty("EndStation")

                        If startStationProp Is Nothing OrElse endStationProp Is Nothing Then
                            Continue For
                        End If

                        Dim sSta As Double = CDbl(startStationProp.GetValue(e, Nothing))
                        Dim eSta As Double = CDbl(endStationProp.GetValue(e, Nothing))

                        ' Ищем сегмент, который точно перекрывает станцию interStation
                        If interStation > sSta + 1.0E-9 AndAlso interStation < eSta - 1.0E-9 Then
                            ' The test is strict on both ends, so a station within 1e-9 of an
                            ' existing vertex matches no segment and the split is refused.
                            segObj = e
                            segIndex = i
                            Exit For
                        End If
                    Next

                    ' No segment contains the crossing station strictly inside it, so there is
                    ' nothing to cut.
                    If segObj Is Nothing Then
                        Return False
                    End If
                    ' Only a straight segment is cut into two fixed lines. An arc or a spiral would
                    ' lose its shape, so the alignment is left as it was.
                    If Not TypeOf segObj Is AlignmentLine Then Return False

                    ' --- читаем StartPoint/EndPoint
                    Dim tItem As Type = segObj.GetType()
                    ' Read through reflection; only the X and Y of these points are used below.
                    Dim spProp As PropertyInfo = tItem.GetProperty("StartPoint")
                    Dim epProp As PropertyInfo = tItem.GetProperty("EndPoint")

                    If spProp Is Nothing OrElse epProp Is Nothing Then
                        Return False
                    End If

                    ' Only the segment's end points are kept. The line is rebuilt as two straight
                    ' fixed lines.
                    Dim segStartPt As Object = spProp.GetValue(segObj, Nothing)
                    Dim segEndPt As Object = epProp.GetValue(segObj, Nothing)

                    ' Z is dropped: both new lines are built at elevation 0.
                    Dim s_x As Double = CDbl(segStartPt.GetType().GetProperty("X").GetValue(segStartPt, Nothing))
                    Dim s_y As Double = CDbl(segStartPt.GetType().GetProperty("Y").GetValue(segStartPt, Nothing))
                    Dim e_x As Double = CDbl(segEndPt.GetType().GetProperty("X").GetValue(segEndPt, Nothing))
                    Dim e_y As Double = CDbl(segEndPt.GetType().GetProperty("Y").GetValue(segEndPt, Nothing))

                    ' --- удаляем сегмент
                    Dim removeAt = colType.GetMethod("RemoveAt", BindingFlags.Instance Or BindingFlags.Public)
                    If removeAt Is Nothing Then
                        Return False
                    End If
                    ' The old segment is removed before the two replacements are added. A failure
                    ' after this point relies on the transaction abort to restore it.
                    removeAt.Invoke(entitiesCol, New Object() {segIndex})

                    '--------------------------------------------
                    '  ДОБАВЛЯЕМ ДВА СЕГМЕНТА ЧЕРЕЗ AddFixedLine
                    '--------------------------------------------

                    Dim added As Boolean = False

                    ' All public AddFixedLine overloads are gathered. The first pass below tries
                    ' only two-argument ones that take Point3d.
                    Dim addFixed = colType.GetMethods(BindingFlags.Instance Or BindingFlags.Public) _
                                      .Where(Function(m) m.Name = "AddFixedLine") _
                                      .ToArray()

                    For Each add In addFixed
                        Dim ps = add.GetParameters()

                        If ps.Length = 2 AndAlso ps(0).ParameterType Is GetType(Point3d) Then
                            ' The first line runs from the old start to the split point, and the
                            ' second from the split point to the old end. Together they cover the
                            ' original line.
                            add.Invoke(entitiesCol, New Object() {
                                New Point3d(s_x, s_y, 0),
                                New Point3d(interWorld.X, interWorld.Y, 0)
                            })
                            add.Invoke(entitiesCol, New Object() {
                                New Point3d(interWorld.X, interWorld.Y, 0),
                                New Point3d(e_x, e_y, 0)
                            })
                            added = True
                            Exit For
                        End If
                    Next

                    ' The fallback pass accepts a two-argument overload whose first parameter type
                    ' name contains Point2d. It passes the same three points without Z.
                    If Not added Then
                        For Each add In addFixed
                            Dim ps = add.GetParameters()
                            If ps.Length = 2 AndAlso ps(0).ParameterType.Name.Contains("Point2d") Then
                                Dim p_s2 As New Point2d(s_x, s_y)
                                Dim p_i2 As New Point2d(interWorld.X, interWorld.Y)
                                Dim p_e2 As New Point2d(e_x, e_y)

                                add.Invoke(entitiesCol, New Object() {p_s2, p_i2})
                                add.Invoke(entitiesCol, New Object() {p_i2, p_e2})
                                added = True
                                Exit For
                            End If
                        Next
                    End If

                    ' No usable overload was found, so the removal is rolled back by leaving
                    ' without Commit.
                    If Not added Then
                        Return False
                    End If

                    ' The cut becomes permanent only here, once both new lines have been added.
                    tr.Commit()
                    Return True
                End Using

            Catch ex As Exception
                ' Errors are reported and turned into False, so the step and structure loops carry
                ' on with the next point.
                ed.WriteMessage(vbLf & "Ошибка SplitAlignmentCore: " & ex.Message)
                Return False
            End Try

        End Function

        '=======================================================================
        '   Вспомогательный метод пересечения 2D-сегментов
        '=======================================================================
        Private Function SegmentIntersect2D(a1 As Point2d, a2 As Point2d,
                                        b1 As Point2d, b2 As Point2d,
                                        ByRef inter As Point2d) As Boolean
            ' Starts from a default point, so inter holds a defined value when the function
            ' returns False.
            inter = New Point2d()

            Dim ax As Double = a2.X - a1.X
            Dim ay As Double = a2.Y - a1.Y
            Dim bx As Double = b2.X - b1.X
            Dim by As Double = b2.Y - b1.Y

            ' den is the 2D cross product of the two direction vectors. Near zero, the segments
            ' are parallel or collinear and no single crossing exists.
            Dim den As Double = ax * by - ay * bx
            If Math.Abs(den) < 0.000000000001 Then Return False

            Dim cx As Double = b1.X - a1.X
            Dim cy As Double = b1.Y - a1.Y

            ' t is the position along a1-a2 and u the position along b1-b2, each from 0 to 1
            ' within its segment. Example: a from (0,0) to (20,0) and b from (5,-5) to (15,5) give
            ' den=200 and t=u=0.5. The crossing is then (10,0).
            Dim t As Double = (cx * by - cy * bx) / den
            Dim u As Double = (cx * ay - cy * ax) / den

            ' Both ends are included, so touching at an endpoint counts as a crossing.
            If t >= 0.0 AndAlso t <= 1.0 AndAlso u >= 0.0 AndAlso u <= 1.0 Then
                inter = New Point2d(a1.X + t * ax, a1.Y + t * ay)
                Return True
            End If

            ' The infinite lines cross, but outside at least one of the two segments.
            Return False
        End Function

        '---------------------------------------------------------------
        Private Function HasNodeNearPoint(align As Alignment, pt As Point3d, tol As Double) As Boolean
            ' Reports whether any alignment entity has its start or end point within tol of pt. It
            ' reads each entity through reflection, the same way SplitAlignmentCore does.
            Dim entities = align.Entities

            Dim colType = entities.GetType()

            ' количество сегментов
            Dim count As Integer = CInt(colType.GetProperty("Count").GetValue(entities, Nothing))

            ' индексатор
            Dim getItem = colType.GetMethod("get_Item", BindingFlags.Instance Or BindingFlags.Public)
            ' Without an indexer the collection cannot be read, so no nearby vertex is reported.
            If getItem Is Nothing Then
                Return False
            End If

            For i As Integer = 0 To count - 1
                Dim seg = getItem.Invoke(entities, New Object() {i})
                If seg Is Nothing Then
                    Continue For
                End If

                Dim tt = seg.GetType()

                Dim spProp = tt.GetProperty("StartPoint")
                Dim epProp = tt.GetProperty("EndPoint")
                ' Entities that lack StartPoint or EndPoint are skipped, so they can never block a
                ' split.
                If spProp Is Nothing OrElse epProp Is Nothing Then
                    Continue For
                End If

                Dim stPoint = spProp.GetValue(seg, Nothing)
                Dim enPoint = epProp.GetValue(seg, Nothing)

                Dim sx As Double = CDbl(stPoint.GetType().GetProperty("X").GetValue(stPoint, Nothing))
                Dim sy As Double = CDbl(stPoint.GetType().GetProperty("Y").GetValue(stPoint, Nothing))

                Dim ex As Double = CDbl(enPoint.GetType().GetProperty("X").GetValue(enPoint, Nothing))
                Dim ey As Double = CDbl(enPoint.GetType().GetProperty("Y").GetValue(enPoint, Nothing))

                ' Both ends get Z 0. The callers also pass points with Z 0, so DistanceTo measures
                ' plan distance only.
                Dim st2d As New Point3d(sx, sy, 0)
                Dim en2d As New Point3d(ex, ey, 0)

                ' The test includes the boundary, so a vertex exactly tol away counts as near.
                If pt.DistanceTo(st2d) <= tol Then
                    Return True
                End If
                If pt.DistanceTo(en2d) <= tol Then
                    Return True
                End If
            Next

            ' Reached only when every readable segment end lies farther than tol from pt.
            Return False
        End Function
    End Class
End Namespace
