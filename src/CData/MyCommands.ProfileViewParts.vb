' Two profile-view commands for pipe networks. SnapPipesToSelectedProfile asks for an attach mode
' (center, crown or invert, remembered in the shared lastMode), then a profile view and a profile.
' It resets the end elevations of qualifying pipes in every network: a pipe qualifies when both
' ends lie within 5 units of the view's alignment. The new elevations come from the profile at the
' ends' stations, shifted by the inner radius for crown or invert. ADD_PARTS_TO_PV adds to a
' chosen view every structure, and every pipe with both ends, inside the view's station range and
' within 5 units of offset.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Namespace CData
Partial Public Class MyCommands

    <Autodesk.AutoCAD.Runtime.CommandMethod("SnapPipesToSelectedProfile")>
    Public Sub SnapPipesToSelectedProfile()

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Dim civilDoc As CivilDocument = CivilApplication.ActiveDocument
        ' A pipe with either end farther than this from the alignment, on either side, is left
        ' untouched.
        Dim maxOffsetBetweenWayAndProfile As Double = 5.0

        ' 1. Запросим у пользователя способ привязки трубы к профилю
        Dim pko As New PromptKeywordOptions(vbLf & "Как подтянуть трубы?")
        ' Each keyword has a global name and a display name. The global name is what StringResult
        ' returns, and it is what lastMode and the Select Case below compare against.
        pko.Keywords.Add("Center", "Центр")
        pko.Keywords.Add("Crown", "Верх")
        pko.Keywords.Add("Invert", "Низ")
        ' The default comes from the shared lastMode, so the mode chosen in an earlier run is
        ' offered again. It starts as Invert.
        pko.Keywords.Default = lastMode
        pko.Message = vbLf & "Выберите метод [Центр/Верх/Низ] <" & lastMode & ">: "
        ' Чтобы позволить нажимать Enter => вернуть None (использовать default)
        pko.AllowNone = True

        Dim pkr As PromptResult = ed.GetKeywords(pko)
        ' Only Cancel ends the command. OK stores the chosen keyword, and any other status keeps
        ' lastMode as it is.
        If pkr.Status = PromptStatus.Cancel Then
            Return  ' пользователь отменил команду
        ElseIf pkr.Status = PromptStatus.OK Then
            ' Пользователь выбрал ключевое слово
            lastMode = pkr.StringResult
            ' Иначе Status может быть None => значит пользователь нажал Enter без ввода. Тогда остаётся прежний режим

        End If

        Dim mode As AttachMode
        ' lastMode starts as Invert and is set here only from a keyword result, so one of the
        ' three cases always applies.
        Select Case lastMode
            Case "Center"
                mode = AttachMode.Center
            Case "Crown"
                mode = AttachMode.Crown
            Case "Invert"
                mode = AttachMode.Invert
        End Select

        ' Открываем транзакцию
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            ' 2. Выбираем вид профиля
            Dim peo As New PromptEntityOptions(vbLf & "Выберите вид профиля: ")
            peo.SetRejectMessage("Это не вид профиля!")
            peo.AddAllowedClass(GetType(ProfileView), True)
            Dim per = ed.GetEntity(peo)
            ' Returning inside Using disposes the uncommitted transaction; nothing has been opened
            ' for write yet.
            If per.Status <> PromptStatus.OK Then
                Return
            End If
            ' Stations come from the view's alignment and are then looked up on the selected
            ' profile. The elevations line up only when that profile uses the same stationing.
            Dim selProfileView As ProfileView = tr.GetObject(per.ObjectId, OpenMode.ForRead)

            ' Получим трассу, к которой привязан вид профиля
            Dim selAlignment As Alignment = tr.GetObject(selProfileView.AlignmentId, OpenMode.ForRead)

            ' 3. Выбираем профиль для определения целевых отметок
            Dim peoProfile As New PromptEntityOptions(vbLf & "Выберите профиль: ")
            peoProfile.SetRejectMessage("Это не профиль!")
            peoProfile.AddAllowedClass(GetType(Profile), True)
            Dim perProfile = ed.GetEntity(peoProfile)
            If perProfile.Status <> PromptStatus.OK Then
                Return
            End If
            Dim selProfile As Profile = tr.GetObject(perProfile.ObjectId, OpenMode.ForRead)

            ' 4. Переберём все сети трубопроводов в проекте
            For Each netObjId As ObjectId In civilDoc.GetPipeNetworkIds()

                ' Every pipe network in the drawing is scanned, not just the parts shown in the
                ' view. The view limits the pipes only through its alignment and the offset test.
                Dim pipeNetwork As Network = tr.GetObject(netObjId, OpenMode.ForRead)

                ' 5. Перебираем все трубы в сети
                For Each pipeObjId As ObjectId In pipeNetwork.GetPipeIds()

                    ' Чтобы изменить геометрию, откроем в режиме Write
                    Dim selPipe As Pipe = tr.GetObject(pipeObjId, OpenMode.ForWrite)

                    ' Упрощение: работаем только с концевыми точками трубы
                    Dim startPt As Point3d = selPipe.StartPoint
                    ' Each pipe is opened for write before any filtering, but only pipes that pass
                    ' every test get new points.
                    Dim endPt As Point3d = selPipe.EndPoint

                    ' 6. Определим пикет и смещение концов трубы относительно трассы
                    Dim startSta As Double = 0.0
                    Dim startOff As Double = 0.0
                    Dim endSta As Double = 0.0
                    Dim endOff As Double = 0.0

                    ' StationOffset throws PointNotOnEntityException for a point outside the
                    ' alignment's extent. Continue For then skips the whole pipe, leaving it
                    ' unchanged.
                    Try
                        selAlignment.StationOffset(startPt.X, startPt.Y, startSta, startOff)
                    Catch ex As Autodesk.Civil.PointNotOnEntityException
                        Continue For
                    End Try

                    Try
                        selAlignment.StationOffset(endPt.X, endPt.Y, endSta, endOff)
                    Catch ex As Autodesk.Civil.PointNotOnEntityException
                        Continue For
                    End Try

                    ' Пропускаем трубы, удалённые от трассы больше допустимого
                    If Math.Abs(startOff) > maxOffsetBetweenWayAndProfile OrElse Math.Abs(endOff) > maxOffsetBetweenWayAndProfile Then
                    Else
                        ' 7. Найдём целевые высотные отметки => по ПРОФИЛЮ, а не по оси!
                        Dim profStartZ As Double
                        Dim profEndZ As Double
                        ' ElevationAt throws outside the profile's station range, and any
                        ' exception skips the pipe. E.g. with a profile from station 0 to 200, a
                        ' pipe with an end at 210 keeps its old elevations.
                        Try
                            profStartZ = selProfile.ElevationAt(startSta)
                            profEndZ = selProfile.ElevationAt(endSta)
                        Catch
                            ' Если за пределами диапазона профиля - пропускаем
                            Continue For
                        End Try

                        ' 8. Определяем радиус трубы (если задан), чтобы совместиться по низу/верху/центру
                        Dim pipeRadius As Double = 0.0
                        ' Half of InnerDiameterOrWidth is used as the radius. If the read fails,
                        ' the radius is 0 and crown and invert then behave like center.
                        Try
                            pipeRadius = selPipe.InnerDiameterOrWidth / 2.0
                        Catch
                            pipeRadius = 0.0
                        End Try

                        ' Center keeps the profile elevation, crown lowers both ends by the
                        ' radius, and invert raises them. E.g. with profile elevation 100.00 and
                        ' inner diameter 0.4, center gives 100.00, crown 99.80 and invert 100.20.
                        Dim finalStartZ As Double = profStartZ
                        Dim finalEndZ As Double = profEndZ

                        Select Case mode
                            Case AttachMode.Center
                                ' Трубу тянем центром = отметке профиля
                            Case AttachMode.Crown
                                ' Верх трубы = отметке профиля
                                finalStartZ = profStartZ - pipeRadius
                                finalEndZ = profEndZ - pipeRadius
                            Case AttachMode.Invert
                                ' Низ трубы = отметке профиля
                                finalStartZ = profStartZ + pipeRadius
                                finalEndZ = profEndZ + pipeRadius
                        End Select

                        ' 9. Присваиваем новые Z
                        selPipe.StartPoint = New Point3d(startPt.X, startPt.Y, finalStartZ)
                        ' Only Z changes at each end; X and Y stay, so the pipe's plan position is
                        ' unchanged.
                        selPipe.EndPoint = New Point3d(endPt.X, endPt.Y, finalEndZ)

                    End If
                Next
            Next

            ' This is the only save point. An unhandled exception earlier in the loops leaves the
            ' Using block without commit, so no pipe changes.
            tr.Commit()
            ed.WriteMessage(vbLf & "Готово: трубы подтянуты.")
        End Using

    End Sub

    <Autodesk.AutoCAD.Runtime.CommandMethod("ADD_PARTS_TO_PV")>
    Public Sub AddPartsToProfileViewCmd()
        ' The whole command runs only when MyPlugin.IsAuthorized is true.
        If Not MyPlugin.IsAuthorized Then
            System.Windows.MessageBox.Show("Приятно что знаете команды, но активировать прийдётся.", vbOKOnly + vbInformation)
        Else
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor
            ' A part qualifies when its station lies in the view's range widened by tolerance on
            ' each side and its offset is at most maxOffset. E.g. for a view from 100 to 300,
            ' stations 99.995 and 300.005 pass but 300.02 does not; an offset of −5.0 passes but
            ' 5.1 does not.
            Dim maxOffset As Double = 5.0
            Dim tolerance As Double = 0.01

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' Выбираем вид профиля
                Dim peo As New PromptEntityOptions(vbLf & "Выберите вид профиля: ")
                peo.SetRejectMessage("Это не вид профиля!")
                peo.AddAllowedClass(GetType(ProfileView), True)
                Dim per As PromptEntityResult = ed.GetEntity(peo)
                If per.Status <> PromptStatus.OK Then Return
                Dim pv As ProfileView = tr.GetObject(per.ObjectId, OpenMode.ForRead)
                Dim pvAlignment As Alignment = tr.GetObject(pv.AlignmentId, OpenMode.ForRead)
                ' The view's station limits are read once, before any network is scanned.
                Dim stationStart As Double = pv.StationStart
                Dim stationEnd As Double = pv.StationEnd
                Dim structCount As Integer = 0
                Dim pipeCount As Integer = 0

                For Each netId As ObjectId In CivilApplication.ActiveDocument.GetPipeNetworkIds()
                    Dim net As Network = tr.GetObject(netId, OpenMode.ForRead)

                    ' Колодцы в пределах вида профиля
                    For Each structId As ObjectId In net.GetStructureIds()
                        ' Structures are opened for write before AddToProfileView is called on
                        ' them. A structure whose location falls off the alignment is skipped.
                        Dim structObj As [Structure] = tr.GetObject(structId, OpenMode.ForWrite)
                        Dim loc As Point3d = structObj.Location
                        Dim sta As Double = 0.0
                        Dim offset As Double = 0.0
                        Try
                            pvAlignment.StationOffset(loc.X, loc.Y, sta, offset)
                        Catch ex As Autodesk.Civil.PointNotOnEntityException
                            Continue For
                        End Try
                        If sta >= stationStart - tolerance AndAlso sta <= stationEnd + tolerance AndAlso Math.Abs(offset) <= maxOffset Then
                            ' Any failure of AddToProfileView is ignored, so the counters count
                            ' only calls that returned normally.
                            Try
                                structObj.AddToProfileView(pv.ObjectId)
                                structCount += 1
                            Catch
                            End Try
                        End If
                    Next

                    ' Трубы, оба конца которых в пределах вида профиля
                    For Each pipeId As ObjectId In net.GetPipeIds()
                        Dim pipeObj As Pipe = tr.GetObject(pipeId, OpenMode.ForWrite)
                        Dim startPt As Point3d = pipeObj.StartPoint
                        Dim endPt As Point3d = pipeObj.EndPoint
                        Dim startSta As Double = 0.0
                        Dim startOff As Double = 0.0
                        Dim endSta As Double = 0.0
                        Dim endOff As Double = 0.0
                        ' A failed projection sets a flag instead of skipping, so both ends are
                        ' always tried. The pipe qualifies only if both ends project and both pass
                        ' the station and offset tests.
                        Dim startOk As Boolean = True
                        Dim endOk As Boolean = True
                        Try
                            pvAlignment.StationOffset(startPt.X, startPt.Y, startSta, startOff)
                        Catch ex As Autodesk.Civil.PointNotOnEntityException
                            startOk = False
                        End Try
                        Try
                            pvAlignment.StationOffset(endPt.X, endPt.Y, endSta, endOff)
                        Catch ex As Autodesk.Civil.PointNotOnEntityException
                            endOk = False
                        End Try
                        If startOk AndAlso endOk Then
                            ' Both ends must pass. E.g. a pipe from station 150 to 320 in a view
                            ' from 100 to 300 is left out, even though most of it is inside.
                            If startSta >= stationStart - tolerance AndAlso startSta <= stationEnd + tolerance AndAlso Math.Abs(startOff) <= maxOffset AndAlso
                               (endSta >= stationStart - tolerance AndAlso endSta <= stationEnd + tolerance AndAlso Math.Abs(endOff) <= maxOffset) Then
                                Try
                                    pipeObj.AddToProfileView(pv.ObjectId)
                                    pipeCount += 1
                                Catch
                                End Try
                            End If
                        End If
                    Next
                Next

                ' Commit runs first, then the message reports structCount and pipeCount, in that
                ' order.
                tr.Commit()
                ed.WriteMessage(vbLf & String.Format(">>> Добавлено {0} колодцев и {1} труб.", structCount, pipeCount) & vbLf)
            End Using
        End If
    End Sub
End Class
End Namespace
