' Four commands that edit single objects through prompts and input boxes, each gated by
' MyPlugin.IsAuthorized. PMArk draws marks of a given radius at every vertex of a chosen polyline
' through adCircle. RenStrPlan replaces the Description of a structure picked in plan. RenStrProf
' takes a part picked in a profile view. A structure gets a new Description; a pipe gets a slope
' applied by moving one end's elevation, and that slope is remembered in the shared slope field.
' RenPipeProf shows PipeEditForm with a pipe's end elevations and depths and writes back the
' edited elevations.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Namespace CData
Partial Public Class MyCommands


    <CommandMethod("PMArk")>
    Public Sub PMArk()
        ' Начало основного кода после проверки активности
        If MyPlugin.IsAuthorized Then
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim opt As New PromptEntityOptions(vbLf & "Выберите полилинию")
            opt.SetRejectMessage(vbLf & "Должна быть полилиния")
            ' Only Polyline objects, or classes derived from it, can be picked.
            opt.AddAllowedClass(GetType(Polyline), True)
            Dim res As PromptEntityResult = ed.GetEntity(opt)
            If res.Status <> PromptStatus.OK Then Exit Sub 'User cancelled selection, so do nothing

            Dim id As ObjectId = res.ObjectId 'Get the selection

            Dim pline As Polyline
            Using docLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  acTrans As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                ' The polyline is opened with forceOpenOnLockedLayer True, so polylines on locked
                ' layers are accepted too.
                pline = acTrans.GetObject(id, OpenMode.ForWrite, False, True)

                ' InputBox returns an empty string on Cancel. That fails IsNumeric, so no marks are
                ' drawn. The polyline stays open in this transaction while its vertices are read.
                Dim rad = InputBox("Укажите радиус окружности", "Пометить вершины полилинии", "")
                If IsNumeric(rad) Then
                    Dim Pkt As Point3d
                    ' Vertices run from 0 to NumberOfVertices−1, and each 3D vertex point is
                    ' passed to adCircle with rad. E.g. a four-vertex rectangle gets four marks,
                    ' with no extra mark for the closing segment.
                    For i = 0 To pline.NumberOfVertices - 1
                        Pkt = pline.GetPoint3dAt(i)
                        adCircle(Pkt, rad)
                    Next i
                End If
                ' Commit also runs when the radius is not numeric; the polyline's own geometry is
                ' never changed.
                acTrans.Commit()
            End Using
        Else
            System.Windows.MessageBox.Show("Приятно что знаете команды, но активировать прийдётся.", vbOKOnly + vbInformation)
        End If
    End Sub

    <CommandMethod("RenStrPlan")>
    Public Sub RenStrPlan()
        ' Начало основного кода после проверки активности
        If MyPlugin.IsAuthorized Then
            ' Переименовать структуру на плане
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim opt As New PromptEntityOptions(vbLf & "Выберите колодец")
            opt.SetRejectMessage(vbLf & "Должен быть колодец")
            opt.AddAllowedClass(GetType([Structure]), True)
            Dim res As PromptEntityResult = ed.GetEntity(opt)
            ' Cancelling the pick ends the command before the document is locked.
            If res.Status <> PromptStatus.OK Then Exit Sub 'User cancelled selection, so do nothing

            Dim id As ObjectId = res.ObjectId 'Get the selection

            Using docLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  acTrans As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                ' The structure is opened for read and upgraded only when a new name is entered. A
                ' blank or cancelled input box leaves the object untouched.
                Dim pst As [Structure] = acTrans.GetObject(id, OpenMode.ForRead, False, True)
                ' The current Description is shown in the prompt and is also the default text, so
                ' confirming without edits writes back the same name.
                Dim S = InputBox("Укажите новое имя '" & pst.Description & "'", "Переименовать колодец", pst.Description)
                If S <> "" Then
                    ' The upgrade and downgrade bracket the single write, so the structure is open
                    ' for write only while Description is set.
                    pst.UpgradeOpen()
                    pst.Description = S
                    pst.DowngradeOpen()
                End If
                acTrans.Commit()
            End Using
        Else
            System.Windows.MessageBox.Show("Приятно что знаете команды, но активировать прийдётся.", vbOKOnly + vbInformation)
        End If
    End Sub

    <CommandMethod("RenStrProf")>
    Public Sub RenStrProf()
        ' Начало основного кода после проверки активности
        If MyPlugin.IsAuthorized Then
            ' Переименовать структуру на виде профиля
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim opt As New PromptEntityOptions(vbLf & "Выберите часть сети на виде профиля: ")
            opt.SetRejectMessage(vbLf & "Только части сети на виде профиля!")
            opt.AddAllowedClass(GetType(ProfileViewPart), True)
            Dim res As PromptEntityResult = ed.GetEntity(opt)
            If res.Status <> PromptStatus.OK Then Exit Sub 'User cancelled selection, so do nothing

            Using docLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  acTrans As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                ' The picked object is the profile-view graphic; ModelPartId leads to the network
                ' part it displays.
                Dim pvPart As ProfileViewPart = acTrans.GetObject(res.ObjectId, OpenMode.ForRead)
                Dim model As Part = acTrans.GetObject(pvPart.ModelPartId, OpenMode.ForRead)
                Dim idsOfProfileViewsDisplayingMe = model.GetProfileViewsDisplayingMe()
                Try
                    ' Assigning the Part to a Structure variable is a conversion that throws for a
                    ' pipe. That exception sends pipes into the Catch below.
                    Dim st As [Structure] = model

                    Dim S = InputBox("Укажите новое имя '" & st.Description & "'", "Переименовать колодец", st.Description)
                    If S <> "" Then
                        st.UpgradeOpen()
                        st.Description = S
                        st.DowngradeOpen()
                    End If
                Catch ex As System.Exception
                    ' Have a pipe
                    Try
                        Dim pt As Pipe = model
                        ' The entered text is stored back into the shared slope field, so it
                        ' becomes the default next time. An empty result from Cancel fails
                        ' IsNumeric and gives the "not a number" message.
                        slope = InputBox("Уклон трубы от начала к концу." & vbCrLf & "Отрицательное значение - обратный уклон", "Уклон трубы", slope)
                        If IsNumeric(slope) Then
                            Try
                                ' L is the plan length in XY only; the elevations are ignored.
                                Dim L = ((pt.StartPoint.X - pt.EndPoint.X) ^ 2 + (pt.StartPoint.Y - pt.EndPoint.Y) ^ 2) ^ 0.5
                                pt.UpgradeOpen()
                                Dim r As Autodesk.AutoCAD.Geometry.Point3d
                                ' slope is a per-thousand rate. A positive value keeps the start
                                ' elevation and lowers the end by slope×L/1000. Zero or a negative
                                ' value keeps the end and sets the start to end Z + slope×L/1000.
                                ' E.g. with L = 50, slope 4 gives end Z = start Z − 0.2, and slope
                                ' −4 gives start Z = end Z − 0.2.
                                If slope > 0 Then
                                    r = New Autodesk.AutoCAD.Geometry.Point3d(pt.EndPoint.X, pt.EndPoint.Y, pt.StartPoint.Z - slope * L / 1000)
                                    pt.EndPoint = r
                                Else
                                    r = New Autodesk.AutoCAD.Geometry.Point3d(pt.StartPoint.X, pt.StartPoint.Y, pt.EndPoint.Z + slope * L / 1000)
                                    pt.StartPoint = r
                                End If

                                pt.DowngradeOpen()
                            Catch ex1 As System.Exception
                                ' Errors while moving the end are shown in a message box, and the
                                ' transaction is still committed afterwards.
                                MsgBox(ex1.Message)
                            End Try
                        Else
                            MsgBox("Не число")
                        End If
                    Catch e As System.Exception
                        ' A part that is neither a structure nor a pipe ends the command here. The
                        ' transaction is never committed, so nothing changes.
                        Exit Sub
                    End Try
                End Try

                acTrans.Commit()
            End Using
        Else
            System.Windows.MessageBox.Show("Приятно что знаете команды, но активировать прийдётся.", vbOKOnly + vbInformation)
        End If
    End Sub

    <CommandMethod("RenPipeProf")>
    Public Sub RenPipeProf()
        ' Проверка лицензии
        If Not MyPlugin.IsAuthorized Then
            System.Windows.MessageBox.Show("Приятно что знаете команды, но активировать прийдётся.", vbOKOnly + vbInformation)
            Exit Sub
        End If

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' Запрашиваем выбор элемента (ожидается, что это труба, отображаемая на виде профиля)
        Dim peo As New PromptEntityOptions(vbLf & "Выберите ТРУБУ на виде профиля: ")
        peo.SetRejectMessage(vbLf & "Ошибка: выберите именно трубу на профиле!")
        ' ProfileViewPart – объект вида, через который можно получить трубу из чертежа
        peo.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.ProfileViewPart), True)
        Dim per As PromptEntityResult = ed.GetEntity(peo)
        ' Only ProfileViewPart objects can be picked, so any part shown in a view passes. Whether
        ' it is a pipe is checked after the model part is opened.
        If per.Status <> PromptStatus.OK Then Exit Sub

        ' Используем транзакцию для открытия объекта
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim pPartPV As Autodesk.Civil.DatabaseServices.ProfileViewPart = tr.GetObject(per.ObjectId, OpenMode.ForRead)
            ' Получаем ссылку на модельную деталь, что является «настоящей» трубой
            Dim modelPart As Autodesk.Civil.DatabaseServices.Part = tr.GetObject(pPartPV.ModelPartId, OpenMode.ForRead)

            ' Пробуем получить трубу. Если элемент не является трубой – выводим сообщение.
            If TypeOf modelPart Is Autodesk.Civil.DatabaseServices.Pipe Then
                Dim pipeObj As Autodesk.Civil.DatabaseServices.Pipe = DirectCast(modelPart, Autodesk.Civil.DatabaseServices.Pipe)

                ' Открываем диалоговое окно для редактирования геометрии
                Using editForm As New PipeEditForm()
                    ' Начальные данные: отметки лотка
                    Dim startElev As Double = pipeObj.StartPoint.Z
                    Dim endElev As Double = pipeObj.EndPoint.Z
                    ' Elevations are shown with three decimals, e.g. 101.2 as 101.200. The same
                    ' boxes are parsed back with Double.Parse after OK.
                    editForm.TxtStartInv.Text = startElev.ToString("F3")
                    editForm.TxtEndInv.Text = endElev.ToString("F3")
                    ' Заголовок окна: Dвн, Dнар и толщина стенки (половина разницы диаметров, округлённая до целого мм)
                    editForm.Text = " Dвн=" & CStr(pipeObj.InnerDiameterOrWidth * 1000) & " Dнар=" & CStr(pipeObj.OuterDiameterOrWidth * 1000) & " t=" & CStr(Math.Abs(Math.Round((pipeObj.InnerDiameterOrWidth - pipeObj.OuterDiameterOrWidth) * 1000 / 2)))
                    ' The title above converts diameters to millimetres, e.g. inner 0.3 and outer
                    ' 0.35 give 300, 350 and a wall of 25. Client size, minimum, maximum and outer
                    ' size are all set to 470×100, which fixes the window at that size.
                    editForm.ClientSize = New System.Drawing.Size(470, 100)
                    editForm.MinimumSize = New System.Drawing.Size(470, 100)
                    editForm.MaximumSize = New System.Drawing.Size(470, 100)
                    editForm.Size = New System.Drawing.Size(470, 100)
                    ' Проверяем наличие поверхности для расчета глубин
                    Dim surfaceId As ObjectId = pipeObj.RefSurfaceId
                    ' Depth needs a surface elevation, so without a reference surface both depth
                    ' boxes are disabled.
                    If surfaceId.IsNull Then
                        ' Поверхность не назначена – отключаем возможность редактирования вводов
                        editForm.TxtStartDepth.Enabled = False
                        editForm.TxtEndDepth.Enabled = False
                    Else
                        Try
                            Dim surf As Autodesk.Civil.DatabaseServices.Surface = tr.GetObject(surfaceId, OpenMode.ForRead)
                            ' Depth is surface elevation minus end elevation, e.g. a surface at
                            ' 105.40 over an end at 102.90 shows 2.500. The surface elevations are
                            ' also stored in each box's Tag.
                            Dim surfElevStart As Double = surf.FindElevationAtXY(pipeObj.StartPoint.X, pipeObj.StartPoint.Y)
                            Dim surfElevEnd As Double = surf.FindElevationAtXY(pipeObj.EndPoint.X, pipeObj.EndPoint.Y)

                            editForm.TxtStartDepth.Text = (surfElevStart - startElev).ToString("F3")
                            editForm.TxtEndDepth.Text = (surfElevEnd - endElev).ToString("F3")
                            editForm.TxtStartDepth.Tag = surfElevStart
                            editForm.TxtEndDepth.Tag = surfElevEnd
                        Catch
                            editForm.TxtStartDepth.Enabled = False
                            editForm.TxtEndDepth.Enabled = False
                        End Try
                    End If

                    ' Модальное окно выполняется через ShowModalDialog AutoCAD
                    If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(editForm) = DialogResult.OK Then
                        Try
                            pipeObj.UpgradeOpen()
                            ' Обновляем отметки концов трубы
                            Dim newStartPoint As New Point3d(pipeObj.StartPoint.X, pipeObj.StartPoint.Y, Double.Parse(editForm.TxtStartInv.Text))
                            Dim newEndPoint As New Point3d(pipeObj.EndPoint.X, pipeObj.EndPoint.Y, Double.Parse(editForm.TxtEndInv.Text))
                            pipeObj.StartPoint = newStartPoint
                            pipeObj.EndPoint = newEndPoint
                            pipeObj.DowngradeOpen()

                            tr.Commit()
                            ed.WriteMessage(vbLf & "Геометрия трубы успешно изменена.")
                        Catch ex As System.Exception
                            MsgBox("Ошибка применения данных: " & ex.Message)
                        End Try
                    End If
                End Using
            Else
                ed.WriteMessage(vbLf & "Выбранный объект не является трубой.")
            End If
        End Using
    End Sub


End Class
End Namespace
