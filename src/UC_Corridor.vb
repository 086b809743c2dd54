' Lists the corridor width of every corridor in the active Civil 3D drawing, sampled at a fixed
' station step along each baseline region, in grdCorridor. The menu click handler opens one
' transaction and walks corridors, baselines and regions. For each sampled station it calls
' GetCorridorWidthAtStation and adds a row. tsShag holds the step, and its Leave handler keeps
' that value usable before the loop uses it as the step and divisor.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class UC_Corridor
    ''' <summary>
    ''' DoubleBuffered is protected on Control, so reflection sets it; this cuts flicker while the
    ''' grid grows row by row.
    ''' </summary>
    Public Shared Sub SetDoubleBuffered(ByVal control As Control)
        GetType(Control).InvokeMember("DoubleBuffered",
           System.Reflection.BindingFlags.SetProperty _
           Or System.Reflection.BindingFlags.Instance _
           Or System.Reflection.BindingFlags.NonPublic,
           Nothing, control, New Object() {True})
    End Sub
    Private Sub UC_Corridor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetDoubleBuffered(grdCorridor)
    End Sub

    '-------------------------------------------------------------
    'определение ширины по Station
    '-------------------------------------------------------------

    Private Function GetCorridorWidthAtStation(
                corr As Corridor,
                rgn As BaselineRegion,
                station As Double,
                trans As Transaction) As Double

        ' The assembly applied nearest the station (its points' station along the baseline): its
        ' outermost left and right offsets.
        Dim aa = rgn.AppliedAssemblies.OrderBy(Function(a) Math.Abs(a.Points.First().StationOffsetElevationToBaseline.X - station)).First()
        ' Width is the spread of the nearest assembly's point offsets: offsets -3.5, 0 and 4.0
        ' give 4.0 - (-3.5) = 7.5. An empty assembly or point list makes First throw, which lands
        ' in the click handler's Catch.
        Dim offs = aa.Points.Select(Function(p) p.StationOffsetElevationToBaseline.Y).ToList()
        Return offs.Max() - offs.Min()
    End Function

    Private Sub tsShag_Leave(sender As Object, e As EventArgs) Handles tsShag.Leave
        ' Non-numeric or zero text falls back to 50; other values, negative ones included, are
        ' kept.
        If Not IsNumeric(tsShag.Text) Then
            tsShag.Text = 50
        End If
        If CDbl(tsShag.Text) = 0 Then
            tsShag.Text = 50
        End If
    End Sub

    Private Sub КоридорToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles КоридорToolStripMenuItem.Click

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        grdCorridor.Rows.Clear()
        tsProgr.Visible = True
        tsProgr.Value = 0

        ' Начинаем транзакцию
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Try
                ' Получаем активный документ Civil3D
                Dim Corridordocument = CivilApplication.ActiveDocument

                ' Получаем коллекцию коридоров
                Dim corridors = Corridordocument.CorridorCollection

                ' Перебираем все коридоры
                For Each corridorId In corridors
                    ' Открываем объект коридора
                    Dim corr = TryCast(tr.GetObject(corridorId, OpenMode.ForRead),
                Corridor)

                    If corr IsNot Nothing Then
                        ' Перебираем baselines коридора
                        For Each bln In corr.Baselines
                            ' Перебираем baselineRegions для определения изменений ширины

                            For Each rgn In bln.BaselineRegions
                                Dim startStation As Double = rgn.StartStation
                                Dim endStation As Double = rgn.EndStation
                                Dim shag As Double = CDbl(tsShag.Text)

                                ' The bar counts steps from station 0, not StartStation: a region
                                ' from 100 to 300 with step 50 gets Maximum 7, while the loop runs
                                ' 5 times.
                                tsProgr.Maximum = Math.Max(0, Int(rgn.EndStation / shag)) + 1
                                tsProgr.Value = 0

                                ' EndStation is reached only on an exact multiple: 0 to 120 with
                                ' step 50 samples 0, 50 and 100.
                                For stn = startStation To endStation Step shag
                                    Dim cW = GetCorridorWidthAtStation(corr, rgn, stn, tr)
                                    grdCorridor.Rows.Add(corr.Name, stn, cW)
                                    tsProgr.Value += 1
                                    ' Lets the grid and progress bar repaint inside this long
                                    ' loop.
                                    System.Windows.Forms.Application.DoEvents()
                                Next
                            Next
                        Next
                    End If
                Next
                tr.Commit()
            Catch ex As Exception
                ' One failure stops all remaining corridors, but rows already added stay in the
                ' grid.
                ed.WriteMessage("Ошибка: " & ex.Message & vbLf)
            End Try

            ' Runs after either success or a caught error.
            tsProgr.Visible = False
        End Using
    End Sub

End Class
