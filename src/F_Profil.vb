' A Civil 3D form that lets the user pick a profile view, shows its station and elevation ranges,
' and writes edited ranges back to it. Picking a view stores its id in a field, fills the station
' text boxes, and fills two combo boxes with the alignment's entity boundary stations in "ПК n+m"
' form. Choosing a combo item parses that label back into a plain station and puts it in the
' matching text box. Apply reads the text boxes and numeric boxes and writes them to the stored
' view under a document lock, so a view must be picked first.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Linq

Public Class F_Profil
    ''' <summary>
    ''' Set only by the selection handler; Apply refuses to run while this is still Null.
    ''' </summary>
    Private selectedProfileViewId As ObjectId = ObjectId.Null
    Private selectedAlignmentId As ObjectId = ObjectId.Null

    Private Sub btnSelectProfileView_Click(sender As Object, e As EventArgs) Handles btnSelectProfileView.Click
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' Запрос пользователя на выбор вида профиля
        Dim promptOptions As New PromptEntityOptions(vbLf & "Выберите вид профиля:")
        promptOptions.SetRejectMessage(vbLf & "Это не вид профиля.")
        ' With True the match must be exact, so classes derived from ProfileView are rejected as
        ' well.
        promptOptions.AddAllowedClass(GetType(ProfileView), True) ' Указываем, что допускаем только вид профиля

        Dim result As PromptEntityResult = ed.GetEntity(promptOptions)

        If result.Status = PromptStatus.OK Then
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim selectedProfileView As ProfileView = TryCast(tr.GetObject(result.ObjectId, OpenMode.ForRead), ProfileView)
                If selectedProfileView IsNot Nothing Then
                    selectedProfileViewId = result.ObjectId ' Сохраняем выбранный вид профиля
                    lblProfileView.Text = $"Вид профиля: {selectedProfileView.Name}"
                    ' The text boxes hold raw numeric stations, while the combo boxes below show
                    ' the formatted ПК labels.
                    txtStartStation.Text = selectedProfileView.StationStart
                    txtEndStation.Text = selectedProfileView.StationEnd

                    selectedAlignmentId = selectedProfileView.AlignmentId
                    Dim selectedAlignment As Alignment = TryCast(tr.GetObject(selectedAlignmentId, OpenMode.ForRead), Alignment)
                    lblProfileView.Text = $"{lblProfileView.Text & vbNewLine}трасса {selectedAlignment.Name}"

                    If selectedAlignment IsNot Nothing Then
                        cmbStart.Items.Clear()
                        cmbEnd.Items.Clear()

                        ' A SortedSet keeps the stations ascending and drops duplicates, so a
                        ' point shared by two adjacent entities is listed once. For example, a
                        ' line from 0 to 120 followed by a curve from 120 to 250 gives {0, 120,
                        ' 250}.
                        Dim stations As New SortedSet(Of Double)()

                        For Each entity As AlignmentEntity In selectedAlignment.Entities
                            If TypeOf entity Is AlignmentLine Then
                                Dim line As AlignmentLine = CType(entity, AlignmentLine)
                                stations.Add(line.StartStation)
                                stations.Add(line.EndStation)
                            ElseIf TypeOf entity Is AlignmentCurve Then
                                Dim curve As AlignmentCurve = CType(entity, AlignmentCurve)
                                stations.Add(curve.StartStation)
                                stations.Add(curve.EndStation)
                            ElseIf TypeOf entity Is AlignmentSpiral Then
                                Dim spiral As AlignmentSpiral = CType(entity, AlignmentSpiral)
                                stations.Add(spiral.StartStation)
                                stations.Add(spiral.EndStation)
                            Else
                                ' Можно обрабатывать другие типы, если необходимо
                            End If
                        Next

                        ' Adding the alignment's own start and end makes sure both limits are
                        ' offered; if an entity already supplied them, the set ignores the repeat.
                        stations.Add(selectedAlignment.StartingStation)
                        stations.Add(selectedAlignment.EndingStation)

                        ' The last station is left out of the start list and the first out of the
                        ' end list, so every start choice has a later station to end at. With {0,
                        ' 120, 250}, start gets 0 and 120, and end gets 120 and 250. A single
                        ' station leaves both lists empty.
                        Dim counter As Integer = 0
                        For Each station As Double In stations
                            If counter <> stations.Count - 1 Then
                                cmbStart.Items.Add(FormatStation(station)) ' Форматируем станцию перед добавлением
                            End If
                            If counter > 0 Then
                                cmbEnd.Items.Add(FormatStation(station)) ' Форматируем станцию перед добавлением
                            End If
                            counter += 1
                        Next

                        numMin.Value = selectedProfileView.ElevationMin
                        numMax.Value = selectedProfileView.ElevationMax

                    End If
                Else
                    System.Windows.MessageBox.Show("Выбранный объект не является видом профиля.")
                    Return
                End If
                tr.Commit()
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Rounding to 5 places removes floating noise before the split into hundreds and remainder.
    ''' For example, 1234.5 gives Floor(12.345) = 12 and a remainder of 34.5, so "ПК 12+34.5". For
    ''' 1200 the result is "ПК 12+0". For -50, Floor(-0.5) = -1 and the remainder is 50, so "ПК
    ''' -1+50".
    ''' </summary>
    Private Function FormatStation(station As Double) As String
        ' Округляем до 5 знаков после запятой
        station = Math.Round(station, 5)

        ' Вычисляем целую часть (ПК номер) и дробную часть (оставшиеся сотки и т.д.)
        Dim pkPart As Integer = CInt(Math.Floor(station / 100))
        Dim unitsPart As Double = station - (pkPart * 100)

        ' Форматируем дробную часть, убирая лишние нули и знаки после запятой
        Dim unitsStr As String = unitsPart.ToString("0.#####")

        ' Возвращаем отформатированную строку с ПК, целой и дробной частью
        Return $"ПК {pkPart}+{unitsStr}"
    End Function

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        If selectedProfileViewId.IsNull Then
            System.Windows.MessageBox.Show("Сначала выберите вид профиля.")
            Return ' Выходим из обработчика, если вид профиля не выбран
        End If

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' The document has to be locked before the database is written from a form event.
        ' Начало транзакции
        Using docLock = doc.LockDocument(),
              tr As Transaction = db.TransactionManager.StartTransaction()
            ' Получаем объект вида профиля по ID
            Dim profileView As ProfileView = TryCast(tr.GetObject(selectedProfileViewId, OpenMode.ForWrite), ProfileView)
            ' If the stored id no longer opens as a ProfileView, nothing is written, but the
            ' transaction is still committed below.
            If profileView IsNot Nothing Then
                Dim startStation As Double
                Dim endStation As Double
                ' Пробуем преобразовать текст в double
                If Double.TryParse(txtStartStation.Text, startStation) AndAlso Double.TryParse(txtEndStation.Text, endStation) Then
                    ' Together these tests reduce to start < end. An invalid pair only shows a
                    ' message, and elevation handling still runs.
                    If startStation <> endStation AndAlso startStation < endStation Then
                        ' Start is written before end. If the view refuses that order against its
                        ' current range, the catch writes end first. For example, moving from
                        ' 0–100 to 200–300 may fail on start = 200, but end = 300 followed by
                        ' start = 200 can succeed.
                        Try
                            profileView.StationStart = startStation
                            profileView.StationEnd = endStation
                        Catch ex As Exception
                            ' This retry has no handler of its own. An exception here leaves the
                            ' Using block, which disposes the transaction without committing it.
                            profileView.StationEnd = endStation
                            profileView.StationStart = startStation
                        End Try
                    Else
                        System.Windows.MessageBox.Show("Значения не могут быть равны и значение начального пикета должно быть меньше значения конечного пикета.")
                    End If
                Else
                    System.Windows.MessageBox.Show("Введите корректные значения станций.")
                End If

                ' Обработка изменения отметок
                If numMin.Value <> numMax.Value AndAlso numMax.Value > numMin.Value Then
                    ' The maximum is written before the minimum. If the current range refuses
                    ' that order, the minimum is set first and then the maximum, as for stations.
                    Try
                        ' The elevation step does not depend on whether the station input was
                        ' accepted.
                        profileView.ElevationMax = Convert.ToDouble(numMax.Value)
                        profileView.ElevationMin = Convert.ToDouble(numMin.Value)
                    Catch ex As Exception
                        Try
                            ' For example, moving from 100–200 to 10–50 may refuse max = 50
                            ' because it is below the current min, so min = 10 is written first
                            ' and then max = 50.
                            profileView.ElevationMin = Convert.ToDouble(numMin.Value)
                            profileView.ElevationMax = Convert.ToDouble(numMax.Value)
                        Catch ex1 As Exception
                            System.Windows.MessageBox.Show("Не удалось назначить отметки.")
                        End Try
                    End Try
                Else
                    System.Windows.MessageBox.Show("Значения не могут быть равны и минимальная отметка должна быть меньше максимальной отметки.")
                End If
            End If
            ' Everything set above is kept, even when part of the input was rejected with a
            ' message.
            tr.Commit() ' Фиксация транзакции
        End Using
    End Sub

    ''' <summary>
    ''' Reverses FormatStation by stripping "ПК ", splitting on '+', and returning whole * 100 +
    ''' remainder. For example, "ПК 12+34.5" becomes 1234.5 and "ПК -1+50" becomes -50. A label
    ''' without exactly one '+', or with an unparsable part, yields 0.
    ''' </summary>
    Private Function StationStringToDouble(stationStr As String) As Double
        ' Удаляем "ПК" и лишние пробелы
        Dim cleanedStationStr As String = stationStr.Replace("ПК ", "").Trim()

        ' Разделяем строку на целые и дробные части
        Dim parts() As String = cleanedStationStr.Split("+"c)

        If parts.Length <> 2 Then
            Return 0
        End If

        Dim wholePart As Double
        Dim fractionPart As Double

        ' Пробуем преобразовать строки в числа
        If Double.TryParse(parts(0), wholePart) AndAlso Double.TryParse(parts(1), fractionPart) Then
            Return wholePart * 100.0 + fractionPart
        Else
            Return 0
        End If
    End Function

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub cmbStart_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbStart.SelectedValueChanged
        ' The Double result becomes the box text, which Apply parses again, since Apply reads the
        ' text boxes and not the combos.
        txtStartStation.Text = StationStringToDouble(cmbStart.Text)
    End Sub

    Private Sub cmbEnd_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbEnd.SelectedValueChanged
        txtEndStation.Text = StationStringToDouble(cmbEnd.Text)
    End Sub
End Class
