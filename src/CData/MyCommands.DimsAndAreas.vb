' Provides two model-space drawing commands. CreateTwoDims asks for three points and adds two
' aligned dimensions, first-to-second and second-to-third, in the database's current dimension
' style. OverlapAreasAndOutline takes two selections and keeps only the closed curves from each.
' It turns each group into regions, merges each group into one region with MergeRegions,
' intersects the two, adds the result to model space and reports its area. IsClosedCurve filters
' the selected objects, and MergeRegions performs the successive unions; both run inside the
' calling command's transaction.
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Namespace CData

Partial Public Class MyCommands

    <CommandMethod("CreateTwoDims")>
    Public Sub CreateTwoAlignedDimensions()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' Any exception from prompting or from the transaction is written to the command line
        ' instead of leaving the command.
        Try
            Dim pp As New PromptPointOptions(vbCrLf & "Укажите первую точку: ")
            Dim p1 As PromptPointResult = ed.GetPoint(pp)
            ' Each prompt returns on any status but OK, such as Esc. Nothing is created until all
            ' three points are given.
            If p1.Status <> PromptStatus.OK Then Return


            Dim pp2 As New PromptPointOptions(vbCrLf & "Укажите вторую точку: ")
            Dim p2 As PromptPointResult = ed.GetPoint(pp2)
            If p2.Status <> PromptStatus.OK Then Return

            Dim pp3 As New PromptPointOptions(vbCrLf & "Укажите третью точку: ")
            Dim p3 As PromptPointResult = ed.GetPoint(pp3)
            If p3.Status <> PromptStatus.OK Then Return

            Dim firstPoint As Point3d = p1.Value
            Dim secondPoint As Point3d = p2.Value
            Dim thirdPoint As Point3d = p3.Value

            ' Both dimensions go into one transaction. An exception before Commit leaves the Using
            ' block uncommitted, so either both dimensions are saved or neither is.
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Создаем первый размер между первой и второй точками
                Dim dimension1 As New AlignedDimension(firstPoint, secondPoint, MidPoint(firstPoint, secondPoint), "", db.Dimstyle)
                ' A new entity must be appended to its owning block record and then registered
                ' with the transaction, in that order, before it belongs to the drawing.
                btr.AppendEntity(dimension1)
                tr.AddNewlyCreatedDBObject(dimension1, True)

                ' Создаем второй размер между второй и третьей точками
                Dim dimension2 As New AlignedDimension(secondPoint, thirdPoint, MidPoint(secondPoint, thirdPoint), "", db.Dimstyle)
                btr.AppendEntity(dimension2)
                tr.AddNewlyCreatedDBObject(dimension2, True)

                tr.Commit()
            End Using
            ed.WriteMessage(vbCrLf & "Созданы два размера с текущим стилем (аннотативный стиль применяется автоматически).")
        Catch ex As System.Exception
            ed.WriteMessage(vbCrLf & "Ошибка: " & ex.Message)
        End Try
    End Sub

    ' Вспомогательный метод для вычисления средней точки
    Private Function MidPoint(p1 As Point3d, p2 As Point3d) As Point3d
        ' Component-wise average, e.g. (0,0,0) and (10,4,2) give (5,2,1). It is passed as the
        ' dimension line point, so each dimension line runs through the midpoint of its own
        ' measured pair.
        Return New Point3d((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2, (p1.Z + p2.Z) / 2)
    End Function

    <CommandMethod("OverlapAreasAndOutline")>
    Public Sub OverlapAreasAndOutline()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim ed = doc.Editor

        Try
            ' 1. Выбираем первую группу замкнутых полилиний
            Dim pso1 As New PromptSelectionOptions()
            pso1.MessageForAdding = "Выделите замкнутые полилинии первой группы: "
            Dim sel1 = ed.GetSelection(pso1)
            ' Cancelling either selection ends the command before any transaction is opened.
            If sel1.Status <> PromptStatus.OK Then
                ed.WriteMessage(vbLf & "Выбор первой группы отменён.")
                Return
            End If

            ' 2. Выбираем вторую группу замкнутых полилиний
            Dim pso2 As New PromptSelectionOptions()
            pso2.MessageForAdding = "Выделите замкнутые полилинии второй группы: "
            Dim sel2 = ed.GetSelection(pso2)
            If sel2.Status <> PromptStatus.OK Then
                ed.WriteMessage(vbLf & "Выбор второй группы отменён.")
                Return
            End If

            Using tr = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                '
                ' 3. Преобразуем выбранные полилинии в регионы
                '
                Dim curves1 = New DBObjectCollection()
                ' Objects that are not curves are ignored without a message, and open curves are
                ' skipped with one. The kept curves are only read and stay open in the transaction
                ' until CreateFromCurves uses them.
                For Each objId As ObjectId In sel1.Value.GetObjectIds()
                    Dim pl As Entity = tr.GetObject(objId, OpenMode.ForRead)
                    If TypeOf pl Is Curve Then ' Проверка, является ли объект Curve (полилиния/кривая)
                        If IsClosedCurve(pl) Then
                            curves1.Add(pl)
                        Else
                            ed.WriteMessage(vbLf & "Одна из выбранных в A полилиний не замкнута. Пропускаю.")
                        End If
                    End If
                Next

                Dim curves2 = New DBObjectCollection()
                For Each objId As ObjectId In sel2.Value.GetObjectIds()
                    Dim pl As Entity = tr.GetObject(objId, OpenMode.ForRead)
                    If TypeOf pl Is Curve Then ' Проверка, является ли объект Curve (полилиния/кривая)
                        If IsClosedCurve(pl) Then
                            curves2.Add(pl)
                        Else
                            ed.WriteMessage(vbLf & "Одна из выбранных в B полилиний не замкнута. Пропускаю.")
                        End If
                    End If
                Next


                ' If one group ends up with no closed curves, there is nothing to intersect.
                ' Returning inside Using disposes the transaction without committing it.
                If curves1.Count = 0 Or curves2.Count = 0 Then
                    ed.WriteMessage(vbLf & "Нет замкнутых полилиний в одной из групп. Прервано.")
                    Return
                End If
                ' CreateFromCurves returns new regions that are not yet in the database. An
                ' exception here, for example from curves that cannot form a region, goes to the
                ' outer Catch and is reported.
                Dim regs1 = Region.CreateFromCurves(curves1)
                Dim regs2 = Region.CreateFromCurves(curves2)

                ' Объединяем все регионы группы 1 в один (Union)
                Dim region1 = MergeRegions(regs1)

                ' Объединяем все регионы группы 2 в один (Union)
                Dim region2 = MergeRegions(regs2)

                ' MergeRegions returns Nothing only for an empty collection. Any region that does
                ' exist was never added to the drawing, so it is disposed here by hand.
                If (region1 Is Nothing Or region2 Is Nothing) Then
                    ed.WriteMessage(vbLf & "Не удалось создать регионы для одной из групп.")
                    If region1 IsNot Nothing Then region1.Dispose()
                    If region2 IsNot Nothing Then region2.Dispose()
                    Return
                End If

                ' 4. Найдём пересечение (Intersect)
                Try
                    ' The intersection changes region1 in place to the area it shares with
                    ' region2. On failure both regions are disposed, because neither has been
                    ' added to the database.
                    region1.BooleanOperation(BooleanOperationType.BoolIntersect, region2)
                Catch ex As System.Exception
                    ed.WriteMessage(vbLf & "Ошибка BooleanOperation (Intersect): " & ex.Message)
                    region1.Dispose()
                    region2.Dispose()
                    Return
                End Try
                ' Only the intersection is added to model space. From here the transaction owns
                ' region1, so it is not disposed.
                btr.AppendEntity(region1)
                tr.AddNewlyCreatedDBObject(region1, True)
                ' 5. Узнаём площадь результата
                Dim areaOverlap As Double = region1.Area

                ' Освобождаем region2, он больше не используется
                region2.Dispose()

                tr.Commit()

                ' The area is printed with at most three decimals, e.g. 12.34567 prints as 12.346
                ' and 12.5 as 12.5.
                ed.WriteMessage(vbLf & "Готово. Общая площадь областей наложения: " & areaOverlap.ToString("0.###") & " (ед.²)")
            End Using

        Catch ex As System.Exception
            doc.Editor.WriteMessage(vbLf & "Ошибка: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the curve's Closed flag. It returns False for a non-curve entity or when reading
    ''' Closed throws, so callers may pass any entity.
    ''' </summary>
    Private Function IsClosedCurve(ent As Entity) As Boolean
        Dim crv = TryCast(ent, Autodesk.AutoCAD.DatabaseServices.Curve)
        If crv Is Nothing Then
            Return False
        End If

        Try
            Return crv.Closed
        Catch
            Return False
        End Try
    End Function

    ' Объединяет коллекцию регионов в один (последовательно выполняя BooleanOperation.Union).
    Private Function MergeRegions(regs As DBObjectCollection) As Region
        ' An empty or null collection yields Nothing, which OverlapAreasAndOutline treats as a
        ' failed group.
        If regs Is Nothing OrElse regs.Count = 0 Then
            Return Nothing
        End If

        ' Берём первый регион в качестве "базового"
        Dim accum = DirectCast(regs(0), Region)

        ' A single region is returned as it is, and nothing is disposed.
        If regs.Count = 1 Then
            ' Единственный region
            Return accum
        End If

        ' Объединяем последовательно
        For i As Integer = 1 To regs.Count - 1
            ' Each further region is united into the first one and then disposed, because only
            ' accum is kept. E.g. with r0, r1 and r2, accum becomes r0 ∪ r1 ∪ r2 and r1 and r2 are
            ' disposed. The caller owns the returned region.
            Dim nextReg = DirectCast(regs(i), Region)
            accum.BooleanOperation(BooleanOperationType.BoolUnite, nextReg)
            nextReg.Dispose()
        Next

        Return accum
    End Function

End Class
End Namespace
