' ScaleAndMaybeRotate picks one object and asks for a scale factor (default 2500, positive only)
' and a rotation in degrees (default 180). It scales the object about its center. If the angle is
' positive, it then rotates the object about that same point around the Z axis. The center is the
' middle of the geometric extents. For an object with no usable extents, a block reference uses
' its insertion point and anything else uses the origin.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace CData
Partial Public Class MyCommands

    ''' <summary>
    ''' Команда: выделяет ОДИН объект, даёт ввести масштаб и угол, масштабирует объект вокруг его центра,
    ''' 'опционально' поворачивает его на заданное количество градусов.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("ScaleAndMaybeRotate")>
    Public Sub ScaleAndMaybeRotate()

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Try
            ' --- Шаг 1: Выбираем ОДИН объект ---
            Dim pso As New PromptSelectionOptions()
            pso.MessageForAdding = "Выберите один объект: "
            ' SingleOnly ends selection after one pick or window. A window can still catch several
            ' objects, and only the first id is used.
            pso.SingleOnly = True
            Dim psr As PromptSelectionResult = ed.GetSelection(pso)

            If psr.Status <> PromptStatus.OK Then
                ed.WriteMessage(vbCrLf & "Выбор отменён или объект не выбран.")
                Return
            End If

            Dim ss As SelectionSet = psr.Value
            If ss.Count = 0 Then
                ed.WriteMessage(vbCrLf & "Не выбран ни один объект.")
                Return
            End If

            Dim selId As ObjectId = ss.GetObjectIds()(0)

            ' --- Шаг 2: Запрашиваем у пользователя фактор масштаба ---
            Dim pdo As New PromptDoubleOptions(vbCrLf & "Введите фактор масштаба <2500>: ")
            pdo.DefaultValue = 2500
            pdo.AllowNone = True
            pdo.AllowZero = False
            pdo.AllowNegative = False
            Dim pdr As PromptDoubleResult = ed.GetDouble(pdo)

            ' None means Enter on an empty prompt and selects the default. Any other non-OK
            ' status, such as Cancel, stops the command.
            If pdr.Status <> PromptStatus.OK AndAlso pdr.Status <> PromptStatus.None Then
                ed.WriteMessage(vbCrLf & "Ввод масштаба отменён.")
                Return
            End If

            ' E.g. Enter gives 2500 and typing 0.5 gives 0.5; the prompt itself rejects zero and
            ' negative values.
            Dim scaleFactor As Double = If(pdr.Status = PromptStatus.None, pdo.DefaultValue, pdr.Value)

            ' --- Шаг 3: Запрашиваем у пользователя угол поворота в градусах ---
            Dim pdo2 As New PromptDoubleOptions(vbCrLf & "Введите угол поворота в градусах <180>: ")
            ' Zero and negative angles are accepted here, but only a positive angle rotates. E.g.
            ' −90 scales without rotating.
            pdo2.DefaultValue = 180
            pdo2.AllowNone = True
            Dim pdr2 As PromptDoubleResult = ed.GetDouble(pdo2)

            If pdr2.Status <> PromptStatus.OK AndAlso pdr2.Status <> PromptStatus.None Then
                ed.WriteMessage(vbCrLf & "Ввод угла отменён.")
                Return
            End If

            Dim rotationAngleDeg As Double = If(pdr2.Status = PromptStatus.None, pdo2.DefaultValue, pdr2.Value)

            ' --- Шаг 4: Трансформируем объект (масштаб + поворот) ---
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim ent As Entity = TryCast(tr.GetObject(selId, OpenMode.ForWrite), Entity)
                If ent Is Nothing Then
                    ed.WriteMessage(vbCrLf & "Выбранный объект нельзя открыть как Entity.")
                    ' Committing the untouched transaction simply ends it.
                    tr.Commit()
                    Return
                End If

                ' Определяем геометрический центр объекта
                Dim bbMin As Point3d
                Dim bbMax As Point3d
                ' GeometricExtents can throw for objects without geometry. Both corners then fall
                ' back to the origin, which the equality test below catches.
                Try
                    Dim ext As Extents3d = ent.GeometricExtents
                    bbMin = ext.MinPoint
                    bbMax = ext.MaxPoint
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Например, может выбросить исключение, если объект без геометрии
                    bbMin = Point3d.Origin
                    bbMax = Point3d.Origin
                End Try
                ' The center of the bounding box, e.g. extents (0,0,0)-(10,4,0) give (5,2,0).
                Dim centerPt As Point3d = New Point3d(
                    (bbMin.X + bbMax.X) / 2.0,
                    (bbMin.Y + bbMax.Y) / 2.0,
                    (bbMin.Z + bbMax.Z) / 2.0)

                ' Если у объекта нет габаритов, для блока берём точку вставки
                If bbMin.Equals(bbMax) Then
                    ' Equal corners occur both for point-like extents and for the fallback above.
                    Dim br As BlockReference = TryCast(ent, BlockReference)
                    If br IsNot Nothing Then
                        centerPt = br.Position
                    Else
                        centerPt = Point3d.Origin
                    End If
                End If

                ' --- Сначала Масштаб ---
                Dim scaleMat As Matrix3d = Matrix3d.Scaling(scaleFactor, centerPt)
                ' The center is fixed under both transforms, so scaling then rotating about it
                ' gives the same result as the reverse order.
                ent.TransformBy(scaleMat)

                ' --- Затем Поворот (если угол больше 0) ---
                If rotationAngleDeg > 0 Then
                    ' Degrees are converted to radians, e.g. 180 gives π. The rotation turns
                    ' counterclockwise about the Z axis through the center.
                    Dim angleRad As Double = rotationAngleDeg * Math.PI / 180.0
                    Dim rotMat As Matrix3d = Matrix3d.Rotation(angleRad, Vector3d.ZAxis, centerPt)
                    ent.TransformBy(rotMat)
                End If

                tr.Commit()
            End Using

            ed.WriteMessage(vbCrLf & String.Format(
                "Операция завершена. Масштаб: {0}, Поворот (°): {1}",
                scaleFactor, rotationAngleDeg))

        Catch ex As System.Exception
            ed.WriteMessage(vbCrLf & "Ошибка: " & ex.Message)
        End Try
    End Sub
End Class
End Namespace
