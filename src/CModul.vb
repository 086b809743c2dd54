Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Windows.Media.Imaging
Imports ACAP = Autodesk.AutoCAD.ApplicationServices.Core.Application

Module CModul

    ''' <summary>
    ''' Encodes the bitmap as PNG in memory and loads it as a WPF image. The stream is left open and
    ''' attached as StreamSource.
    ''' </summary>
    Public Function BitmapToImage(btm As Bitmap) As BitmapImage
        Dim ms As New MemoryStream

        btm.Save(ms, ImageFormat.Png)

        Dim bk As New BitmapImage

        bk.BeginInit()

        ' Save leaves the stream positioned at its end, so it must be rewound or the decoder would
        ' find no data.
        ms.Seek(0, SeekOrigin.Begin)
        bk.StreamSource = ms
        bk.EndInit()

        Return bk
    End Function


    Public Sub adCircle(pt As Point3d, radius As Double)

        ' Get the current database and start a transaction

        Dim acDoc As Document = ACAP.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Writing to the drawing from outside a command, such as from a WPF window, needs the
        ' document locked.
        Using docLock = ACAP.DocumentManager.MdiActiveDocument.LockDocument(),
              trans As Transaction = acCurDb.TransactionManager.StartTransaction

            Dim blkTbl As BlockTable
            blkTbl = trans.GetObject(acCurDb.BlockTableId,
                                         OpenMode.ForRead)

            Dim blkTblRec As BlockTableRecord
            blkTblRec = trans.GetObject(blkTbl(BlockTableRecord.ModelSpace),
                                            OpenMode.ForWrite)

            Using acCirc As New Circle
                acCirc.Center = pt
                acCirc.Radius = radius
                acCirc.ColorIndex = 50
                ' Defpoints is the layer AutoCAD never plots, so these markers appear on screen
                ' only.
                acCirc.Layer = "Defpoints"

                ' The circle must be appended to model space before the transaction is told about
                ' it.
                blkTblRec.AppendEntity(acCirc)
                trans.AddNewlyCreatedDBObject(acCirc, True)
            End Using

            trans.Commit()

        End Using

    End Sub

    Public Sub adPoint(pt As Point3d, pName As String, pDescript As String, gp As String)

        Dim acDb As Database = ACAP.DocumentManager.MdiActiveDocument.Database

        ' The same document lock is needed here before the CogoPoint collection is changed.
        Using docLock = ACAP.DocumentManager.MdiActiveDocument.LockDocument(),
              acTrans As Transaction = acDb.TransactionManager.StartTransaction()
            ' Get the current drawing's CogoPoints collection
            Dim acCpc As CogoPointCollection = CivilApplication.ActiveDocument.CogoPoints

            ' Add a new CogoPoint to the current drawing with a certain name and description

            Dim acObjIdNewPt As ObjectId = acCpc.Add(pt, True)

            ' Open the CogoPoint for write
            Dim acCgPnt As CogoPoint = acObjIdNewPt.GetObject(OpenMode.ForWrite)
            ' Set the name of the new CogoPoint
            acCgPnt.PointName = pName
            ' Set the raw description of the new CogoPoint
            acCgPnt.RawDescription = pDescript

            ' An empty group name adds the point without touching any group.
            If gp <> "" Then
                Dim acPtQuery As New StandardPointGroupQuery()

                ' gp must name an existing point group, because gpid is set only when a name
                ' matches.
                Dim gpid As ObjectId = Nothing
                With CivilApplication.ActiveDocument
                    For i = 0 To .PointGroups.Count - 1
                        Dim g As PointGroup = acTrans.GetObject(.PointGroups.Item(i), OpenMode.ForRead)
                        If g.Name = gp Then
                            gpid = .PointGroups.Item(i)
                            Exit For
                        End If
                    Next

                    Dim gr As PointGroup = acTrans.GetObject(gpid, OpenMode.ForWrite)
                    Dim incNumbers As String = ""
                    ' The loop runs Length + 1 times so the final pass appends the new point
                    ' number without a trailing separator. For example, a group holding 3 and 7
                    ' plus new point 12 gives "3, 7, 12".
                    For i = 0 To gr.GetPointNumbers.Length
                        If i = gr.GetPointNumbers.Length Then
                            incNumbers &= acCgPnt.PointNumber
                        Else
                            incNumbers = incNumbers & gr.GetPointNumbers.GetValue(i) & ", "
                        End If
                    Next

                    ' The group gets a new query holding only this number list. The old numbers
                    ' stay in the group only because the loop above copied them in.
                    acPtQuery.IncludeNumbers = incNumbers
                    gr.SetQuery(acPtQuery)
                End With

            End If
            ' Commit the changes and dispose of the transaction
            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Any failure, such as a bad id or an object that is not a pipe, returns 0.0. A caller cannot
    ''' tell that apart from a real zero coordinate.
    ''' </summary>
    Public Function PipeStartZ(pid As ObjectId) As Double
        ' Получаем объект Pipe
        Using acTrans As Transaction = ACAP.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Try
                ' openErased is True, so an erased pipe is still read.
                Dim acActPipe As Pipe = acTrans.GetObject(pid, OpenMode.ForRead, False, True)
                Return acActPipe.StartPoint.Z
            Catch ex As System.Exception
                Return 0.0
            End Try
        End Using
    End Function

    Public Function PipeEndZ(pid As ObjectId) As Double
        ' Получаем объект Pipe
        Using acTrans As Transaction = ACAP.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Try
                Dim acActPipe As Pipe = acTrans.GetObject(pid, OpenMode.ForRead, False, True)
                Return acActPipe.EndPoint.Z
            Catch ex As System.Exception
                Return 0.0
            End Try
        End Using
    End Function

    Public Function PipeStartX(pid As ObjectId) As Double
        ' Получаем объект Pipe
        Using acTrans As Transaction = ACAP.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Try
                Dim acActPipe As Pipe = acTrans.GetObject(pid, OpenMode.ForRead, False, True)
                Return acActPipe.StartPoint.X
            Catch ex As System.Exception
                Return 0.0
            End Try
        End Using
    End Function

    Public Function PipeStartY(pid As ObjectId) As Double
        ' Получаем объект Pipe
        Using acTrans As Transaction = ACAP.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Try
                Dim acActPipe As Pipe = acTrans.GetObject(pid, OpenMode.ForRead, False, True)
                Return acActPipe.StartPoint.Y
            Catch ex As System.Exception
                Return 0.0
            End Try
        End Using
    End Function

    Public Function PipeEndX(pid As ObjectId) As Double
        ' Получаем объект Pipe
        Using acTrans As Transaction = ACAP.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Try
                Dim acActPipe As Pipe = acTrans.GetObject(pid, OpenMode.ForRead, False, True)
                Return acActPipe.EndPoint.X
            Catch ex As System.Exception
                Return 0.0
            End Try
        End Using
    End Function

    Public Function PipeEndY(pid As ObjectId) As Double
        ' Получаем объект Pipe
        Using acTrans As Transaction = ACAP.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Try
                Dim acActPipe As Pipe = acTrans.GetObject(pid, OpenMode.ForRead, False, True)
                Return acActPipe.EndPoint.Y
            Catch ex As System.Exception
                Return 0.0
            End Try
        End Using
    End Function

    Public Function PipeDiametr(pid As ObjectId) As Double
        ' Получаем объект Pipe
        Using acTrans As Transaction = ACAP.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Try
                Dim acActPipe As Pipe = acTrans.GetObject(pid, OpenMode.ForRead, False, True)
                ' The inner diameter or width is multiplied by 1000. For example, 0.3 becomes 300,
                ' which is millimetres when the drawing is in metres.
                Return acActPipe.InnerDiameterOrWidth * 1000
            Catch ex As System.Exception
                Return 0.0
            End Try
        End Using
    End Function

    '******************************************************
    ' Zoom - масштабирует чертеж в соответствии с заданными
    ' параметрами.
    '******************************************************
    Public Sub Zoom(ByVal pMin As Point3d, ByVal pMax As Point3d,
                    ByVal pCenter As Point3d, ByVal dFactor As Double)

        ' Документ и БД чертежа
        Dim adoc As Document = ACAP.DocumentManager.MdiActiveDocument
        Dim adb As Database = adoc.Database

        ' Номер текущей видимой области
        Dim iCurVPort As Int32 = Convert.ToInt32(ACAP.GetSystemVariable("CVPORT"))

        ' Если для обоих углов задана нулевая точка,
        ' вычислим минимальную и максимальную точки рисунка.
        If adb.TileMode = True Then
            ' В пространстве модели
            If pMin.Equals(New Point3d(0, 0, 0)) And
               pMax.Equals(New Point3d(0, 0, 0)) Then
                ' With both corners at the origin, model space zooms to the drawing extents.
                pMin = adb.Extmin
                pMax = adb.Extmax
            End If
        Else
            ' В пространстве листов
            If iCurVPort = 1 Then
                ' Если активна область листа, то меняем
                ' пространство модели на 2
                If pMin.Equals(New Point3d(0, 0, 0)) And
                   pMax.Equals(New Point3d(0, 0, 0)) Then
                    ' CVPORT 1 is the paper space view itself, so paper space extents are used.
                    pMin = adb.Pextmin
                    pMax = adb.Pextmax
                End If
            Else
                ' Находимся в видимой области, пространство листов
                If pMin.Equals(New Point3d(0, 0, 0)) And
                   pMax.Equals(New Point3d(0, 0, 0)) Then
                    ' Меняем координаты на минимальную и
                    ' максимальную точки в пространстве листов
                    pMin = adb.Extmin
                    ' Inside a layout viewport, the zoom applies to model space, so model space
                    ' extents are used.
                    pMax = adb.Extmax
                End If
            End If
        End If
        ' ==================================================
        ' В этом месте переменные pMin и pMax содержат
        ' минимальную и максимальную точки, ограничивающие
        ' объекты или рисунок. Они также могут содержать
        ' координаты углов, переданные пользователем.
        ' ==================================================
        Using tr As Transaction = adb.TransactionManager.StartTransaction

            Using curView As ViewTableRecord = adoc.Editor.GetCurrentView()

                ' This matrix maps view coordinates to world coordinates using the view direction,
                ' target and twist. Its inverse, taken below, maps world points into the view.
                Dim extMatrix As Matrix3d = Matrix3d.PlaneToWorld(curView.ViewDirection)

                ' Добавляем сдвиг с помощью вычитания вектора
                extMatrix = Matrix3d.Displacement(curView.Target -
                                Point3d.Origin) * extMatrix

                ' Вращение с помощью угла между осью X и "экранной"
                ' стороной проекции.
                extMatrix = Matrix3d.Rotation(-curView.ViewTwist,
                                curView.ViewDirection, curView.Target) * extMatrix

                ' Выполняемые ниже манипуляции с матрицами «отменяют» два
                ' «отрицательных» манипуляции матриц, применяемых к точкам
                ' угла, чтобы выровнять их с мировой системой координат.
                ' Существующий функционал является численно идентичным более
                ' интуитивному подходу, который заключается в применении к
                ' «экрану» алгоритма нормализации перед преобразованием в
                ' мировую систему координат.

                ' Поскольку количество перемещений невелико (обычно
                ' не более двух), пошаговый подход используется для
                ' большей ясности понимания, нежели для простоты
                ' создания кода. Первый шаг заключается во временном
                ' перемещении углов и подготовке для отображения
                ' экстентов.
                If Not pCenter.DistanceTo(Point3d.Origin) = 0 Then

                    ' A non-origin centre overrides both corners with a box the size of the
                    ' current view around that centre.
                    pMin = New Point3d(pCenter.X - (curView.Width / 2),
                                       pCenter.Y - (curView.Height / 2), 0)

                    pMax = New Point3d((curView.Width / 2) + pCenter.X,
                                       (curView.Height / 2) + pCenter.Y, 0)

                End If

                ' Создаем активную MS текущую видимую область
                Dim newExtents As Extents3d = New Extents3d()

                ' Создаем линию на пару точек, чтобы
                ' использовать метод GeometricExtents
                Using ln As Line = New Line(pMin, pMax)

                    ' The bounds of a line between the two corners give an ordered min/max pair
                    ' whichever way round the corners were passed.
                    newExtents = New Extents3d(ln.Bounds.Value.MinPoint,
                                               ln.Bounds.Value.MaxPoint)

                End Using

                ' Вычисляем коэффициент заполнения экрана
                Dim dPeyOB As Double =
                        Convert.ToDouble(curView.Width / curView.Height)

                ' Получение шага назад, который выведет
                ' объекты в правильную ориентацию.
                ' Второй шаг (применяемый позже) переводит точки назад в
                ' контекст в соответствии с ориентацией текущего представления
                extMatrix = extMatrix.Inverse()

                ' Преобразуем точки сетки матрицей
                newExtents.TransformBy(extMatrix)

                ' Если точка центра не задана, то сохраняем
                ' ширину и высоту.
                Dim vWidth As Double
                Dim vHeight As Double
                Dim center As Point2d

                If Not pCenter.DistanceTo(Point3d.Origin) = 0 Then
                    ' Сохраняем ширину и высоту текущего представления
                    vWidth = curView.Width
                    vHeight = curView.Height

                    ' Зафиксируем применение только для точки центра.
                    If dFactor = 0 Then
                        ' The centre is mapped into view coordinates only when no scale factor is
                        ' given.
                        pCenter = pCenter.TransformBy(extMatrix)
                    End If

                    center =
                        New Point2d(pCenter.X, pCenter.Y) ' Вычисляеm центральную точку
                Else
                    ' Вычисляем и сохраняем ширину и высоту
                    ' текущего представления
                    vWidth = newExtents.MaxPoint.X - newExtents.MinPoint.X
                    vHeight = newExtents.MaxPoint.Y - newExtents.MinPoint.Y

                    ' Вычисляем и сохраняем новую центральную точку
                    center =
                        New Point2d(((newExtents.MaxPoint.X +
                                      newExtents.MinPoint.X) * 0.5),
                                    ((newExtents.MaxPoint.Y +
                                      newExtents.MinPoint.Y) * 0.5))
                End If

                ' Проверяем, соответствует ли ширина объекта ширине
                ' экрана
                If vWidth > (vHeight * dPeyOB) Then vHeight = vWidth / dPeyOB

                ' вычисляем новую высоту, если требуется промасштабировать рисунок
                If Not dFactor = 0 Then
                    ' vHeight has already been raised to match the screen ratio. For example,
                    ' extents of 100 by 20 at ratio 2 give a height of 50, so the view becomes 50
                    ' × dFactor by 100 × dFactor.
                    curView.Height = vHeight * dFactor
                    curView.Width = vWidth * dFactor
                End If

                ' Устанавливаем центр представления
                curView.CenterPoint = center

                ' Устанавливаем новый вид активным
                adoc.Editor.SetCurrentView(curView)

            End Using

            ' Фиксируем изменения в БД
            tr.Commit()

        End Using

    End Sub


    ''' <summary>
    ''' Returns the turn angle between P1→P2 and P2→P3 in degrees, from 0 to 180, not the interior
    ''' angle at P2. For example, (0,0), (1,0), (1,1) gives 90, and three collinear points going
    ''' forward give 0. The direction of the turn is not distinguished.
    ''' </summary>
    Public Function CalculateAngle(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double) As Double
        Dim vector1 As Double() = {x2 - x1, y2 - y1} ' Вектор P1P2
        Dim vector2 As Double() = {x3 - x2, y3 - y2} ' Вектор P2P3

        Dim magnitude1 As Double = Math.Sqrt(vector1(0) * vector1(0) + vector1(1) * vector1(1))
        Dim magnitude2 As Double = Math.Sqrt(vector2(0) * vector2(0) + vector2(1) * vector2(1))

        Dim dotProduct As Double = vector1(0) * vector2(0) + vector1(1) * vector2(1)

        ' Coincident points make a magnitude zero, which gives NaN here. Rounding can also push
        ' the cosine just past ±1, and then Acos returns NaN.
        Dim cosAngle As Double = dotProduct / (magnitude1 * magnitude2)

        Dim angleRadians As Double = Math.Acos(cosAngle)
        Dim angleDegrees As Double = angleRadians * (180 / Math.PI)

        Return angleDegrees
    End Function

    ''' <summary>
    ''' Shows green circles of radius 0.75 drawing units at each point as short-term transients.
    ''' They never enter the database and show only while registered with the transient manager.
    ''' </summary>
    Public Sub DrawTransientCircles(points As List(Of Point3d))
        Dim doc As Document = ACAP.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim drawables As New List(Of Drawable)

        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Try
                Dim db As Database = doc.Database
                ' Создаем круг и добавляем его в коллекцию

                For Each p As Point3d In points
                    ' These circles are never added to a block table record, so the transaction
                    ' does not own them.
                    Dim circle As New Circle(p, Vector3d.ZAxis, 0.75)
                    circle.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 3)
                    drawables.Add(circle)
                Next

                ' Определяем набор вьюпортов
                Dim viewports As New IntegerCollection()

                For Each drawable As Drawable In drawables
                    TransientManager.CurrentTransientManager.AddTransient(
                    drawable,
                    TransientDrawingMode.DirectShortTerm,
                    128,
                    viewports
                )
                Next

                tr.Commit()
            Catch ex As System.Exception
                ' Errors are written to the command line and not rethrown.
                ed.WriteMessage(vbCrLf + "Ошибка: " + ex.Message)
            End Try
        End Using
    End Sub

End Module
