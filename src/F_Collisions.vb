' A Windows Forms dialog that runs inside AutoCAD. It lets the user keep a table of rules, each a
' layer name and a minimum distance, store those rules in the drawing or load them back through
' CollisionStorage, and check them against a picked alignment with CollisionAnalyzer. Rules pass
' from the grid through GetRulesFromGrid into both saving and analysis. The analysis results are
' written to the log one entry per line and kept in _lastResults, which double-click, show-marker
' and hide-marker actions then read. Every red transient circle drawn is tracked in _tempEntities,
' so ClearTempGraphics can erase it before new markers appear and when the form closes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.ComponentModel
Imports System.Globalization

Public Class F_Collisions

    ''' <summary>
    ''' Passed unchanged to CollisionAnalyzer.AnalyzeGrouped on every analysis.
    ''' </summary>
    Private Const ALIGN_STEP As Double = 1.0
    ''' <summary>
    ''' Entry i of this list matches the log line beginning "[i]". It starts empty, so the
    ''' double-click and show-markers handlers do nothing before the first analysis, and it is
    ''' replaced only after an analysis finishes without an exception.
    ''' </summary>
    Private _lastResults As New List(Of CollisionResult)()

    ' временные Transient-объекты
    Private _tempEntities As New List(Of Autodesk.AutoCAD.DatabaseServices.Entity)()

    Private Sub F_Collisions_Load(sender As Object, e As EventArgs) _
    Handles MyBase.Load
        ' Any exception is swallowed, so the form still opens, with the layer list left empty.
        Try
            ReloadLayers()
        Catch
        End Try
    End Sub

    Private Sub btnReloadLayers_Click(sender As Object, e As EventArgs) _
    Handles btnReloadLayers.Click
        Try
            ReloadLayers()
            lblStatus.Text = "Слои обновлены."
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Reads every layer name of the active drawing in one read-only transaction, then sorts the
    ''' names and makes them the items of colLayer.
    ''' </summary>
    Private Sub ReloadLayers()

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' список имён слоёв
        Dim layerNames As New List(Of String)

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim lt As LayerTable = CType(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)

            For Each layerId As ObjectId In lt
                Dim ltr As LayerTableRecord = CType(tr.GetObject(layerId, OpenMode.ForRead), LayerTableRecord)
                layerNames.Add(ltr.Name)
            Next

            tr.Commit()
        End Using

        layerNames.Sort()

        ' Clearing before AddRange keeps repeated reloads from duplicating names.
        colLayer.Items.Clear()
        colLayer.Items.AddRange(layerNames.ToArray())
    End Sub

    ''' <summary>
    ''' Writes the layer of an entity picked in the drawing into the colLayer cell of the single
    ''' selected grid row.
    ''' </summary>
    Private Sub btnPickLayer_Click(sender As Object, e As EventArgs) _
      Handles btnPickLayer.Click

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' Нужно выбрать ровно одну строку
        If dgvRules.SelectedRows.Count <> 1 Then
            MessageBox.Show("Выберите одну строку в таблице.")
            Return
        End If

        ' The row index is taken before the form is hidden, so the pick still targets the row the
        ' user chose.
        Dim rowIndex As Integer = dgvRules.SelectedRows(0).Index
        If rowIndex < 0 Then Return

        Try
            ' чтобы форма не мешала
            Me.Hide()

            Dim pEnt As New PromptEntityOptions(vbLf & "Выберите объект, чтобы взять его слой: ")
            pEnt.SetRejectMessage(vbLf & "Нужно выбрать объект.")
            Dim res As PromptEntityResult = ed.GetEntity(pEnt)

            ' The form is shown again before the status is checked, so it also comes back when the
            ' prompt is cancelled; the Catch block shows it again for the same reason.
            Me.Show()

            If res.Status <> PromptStatus.OK Then Return

            Dim layerName As String = ""

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim ent As Entity = TryCast(tr.GetObject(res.ObjectId, OpenMode.ForRead), Entity)
                If ent Is Nothing Then Return

                layerName = ent.Layer
                tr.Commit()
            End Using

            If String.IsNullOrWhiteSpace(layerName) Then Return

            ' Пишем в выбранную строку
            dgvRules.Rows(rowIndex).Cells("colLayer").Value = layerName

        Catch ex As System.Exception
            Me.Show()
            MessageBox.Show(ex.ToString())
        End Try
    End Sub


    ''' <summary>
    ''' Replaces the whole grid with the rules stored in the active drawing.
    ''' </summary>
    Private Sub btnLoadFromDWG_Click(sender As Object, e As EventArgs) _
   Handles btnLoadFromDWG.Click
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim rules As List(Of CollisionRule) = CollisionStorage.LoadRules(db)
            FillGridFromRules(rules)
            MessageBox.Show($"Загружено правил: {rules.Count}")
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only rows that pass the filters in GetRulesFromGrid are saved, so rows with a blank layer or
    ''' a missing or non-positive distance are left out of the stored set.
    ''' </summary>
    Private Sub btnSaveToDWG_Click(sender As Object, e As EventArgs) _
    Handles btnSaveToDWG.Click
        Try
            Dim rules As List(Of CollisionRule) = GetRulesFromGrid()
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            CollisionStorage.SaveRules(db, rules)
            MessageBox.Show("Сохранено в чертеж.")
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btnAnalyze_Click(sender As Object, e As EventArgs) _
        Handles btnAnalyze.Click

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Try
            Dim rules As List(Of CollisionRule) = GetRulesFromGrid()
            ' Checked before prompting, so the user is not asked to pick an alignment when every
            ' row was filtered out.
            If rules.Count = 0 Then
                MessageBox.Show("Нет правил для анализа.")
                Return
            End If

            Dim pEnt As New PromptEntityOptions(vbLf & "Выберите трассу (Alignment): ")
            pEnt.SetRejectMessage(vbLf & "Это не Alignment!")
            ' With exactMatch set to True, only Alignment itself is accepted, not classes derived
            ' from it.
            pEnt.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.Alignment), True)

            Dim res As PromptEntityResult = ed.GetEntity(pEnt)
            If res.Status <> PromptStatus.OK Then Return

            progressBar1.Value = 0
            lblStatus.Text = "Анализ..."

            Dim results As List(Of CollisionResult) =
            CollisionAnalyzer.AnalyzeGrouped(
                res.ObjectId,
                rules,
                ALIGN_STEP,
                Sub(cur, total)
                    ' The maximum is set before the value and is at least 1, and the value is
                    ' clamped to it. For example, cur=3 with total=0 gives Maximum=1 and Value=1
                    ' rather than an out-of-range error. DoEvents lets the form repaint while the
                    ' analysis runs.
                    progressBar1.Maximum = Math.Max(1, total)
                    progressBar1.Value = Math.Min(cur, progressBar1.Maximum)
                    lblStatus.Text = $"Группа {cur}/{total}"
                    System.Windows.Forms.Application.DoEvents()
                End Sub
            )

            ' Each result takes exactly one line, in list order, which is what lets the
            ' double-click handler map a line back to a result. The total follows after a blank
            ' line.
            rtbLog.Clear()
            If results.Count = 0 Then
                rtbLog.AppendText("Коллизий не найдено." & vbCrLf)
            Else
                For i As Integer = 0 To results.Count - 1
                    Dim r = results(i)
                    rtbLog.AppendText($"[{i}] " &
                                  $"[{GetSeverityText(r)}] " &
                                  $"Слой={r.LayerName} " &
                                  $"Факт={r.ActualDistance:F2}м " &
                                  $"Треб={r.RequiredDistance:F2}м " &
                                  $"Пикет={r.Station:F2} " &
                                  $"X={r.Point.X:F3} Y={r.Point.Y:F3}" & vbCrLf)
                Next
                rtbLog.AppendText(vbCrLf & $"Всего коллизий: {results.Count}" & vbCrLf)
            End If

            lblStatus.Text = "Готово"
            progressBar1.Value = 0
            _lastResults = results

        Catch ex As System.Exception
            lblStatus.Text = "Ошибка"
            MessageBox.Show(ex.ToString())
        End Try
    End Sub

    Private Sub rtbLog_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) _
    Handles rtbLog.MouseDoubleClick

        ' The count of line feeds before the clicked character gives the zero-based log line.
        Dim pos = rtbLog.GetCharIndexFromPosition(e.Location)
        ' The entry is counted by line breaks in the text, as a long entry wraps onto more display lines.
        Dim line = rtbLog.Text.Substring(0, pos).Count(Function(c) c = ControlChars.Lf)

        If line < 0 OrElse line >= _lastResults.Count Then Return
        Dim r = _lastResults(line)

        ' Zoom
        ZoomToPoint(r.Point, 30)

        ' Временная метка на месте коллизии
        DrawTempMarker(r.Point, r.RequiredDistance)
    End Sub

    ''' <summary>
    ''' Builds a square with sides of 2*size centred on pt, with Z flattened to 0. For example, pt
    ''' (100,200) with size 30 gives corners (70,170) and (130,230).
    ''' </summary>
    Private Sub ZoomToPoint(pt As Point3d, size As Double)
        Dim min As New Point3d(pt.X - size, pt.Y - size, 0)
        Dim max As New Point3d(pt.X + size, pt.Y + size, 0)
        Zoom(min, max, New Point3d(0, 0, 0), 1.0)
    End Sub

    ''' <summary>
    ''' Earlier markers are cleared first, so only one marker shows at a time. The radius is the
    ''' required distance but never below 1, so 0.5 draws a circle of radius 1.
    ''' </summary>
    Private Sub DrawTempMarker(pt As Point3d, radius As Double)
        ClearTempGraphics()

        ' Transient-круг в текущем пространстве
        Dim c As New Circle(pt, Vector3d.ZAxis, Math.Max(1.0, radius))
        c.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(255, 0, 0)

        Dim tm As Autodesk.AutoCAD.GraphicsInterface.TransientManager = Autodesk.AutoCAD.GraphicsInterface.TransientManager.CurrentTransientManager
        tm.AddTransient(c, TransientDrawingMode.DirectShortTerm, 128, New IntegerCollection())
        _tempEntities.Add(c)
    End Sub

    ''' <summary>
    ''' Each tracked circle is erased from the transient manager and then disposed. Any exception is
    ''' swallowed, so closing the form or hiding markers never raises an error.
    ''' </summary>
    Private Sub ClearTempGraphics()
        Try
            Dim tm As Autodesk.AutoCAD.GraphicsInterface.TransientManager = Autodesk.AutoCAD.GraphicsInterface.TransientManager.CurrentTransientManager
            For Each ent As Autodesk.AutoCAD.DatabaseServices.Entity In _tempEntities
                tm.EraseTransient(ent, New IntegerCollection())
                ent.Dispose()
            Next
            _tempEntities.Clear()
        Catch
        End Try
    End Sub

    Private Sub F_Collisions_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Removes the markers so they do not outlive the form.
        ClearTempGraphics()
    End Sub

    ''' <summary>
    ''' Draws a circle for every stored result after clearing the old ones, using the same radius
    ''' rule as DrawTempMarker.
    ''' </summary>
    Private Sub btnShowMarkers_Click(sender As Object, e As EventArgs) Handles btnShowMarkers.Click
        ClearTempGraphics()

        Dim tm As Autodesk.AutoCAD.GraphicsInterface.TransientManager = Autodesk.AutoCAD.GraphicsInterface.TransientManager.CurrentTransientManager

        For Each r As CollisionResult In _lastResults
            Dim c As New Circle(r.Point, Vector3d.ZAxis, Math.Max(1.0, r.RequiredDistance))
            c.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(255, 0, 0)

            tm.AddTransient(c, TransientDrawingMode.DirectShortTerm, 128, New IntegerCollection())
            _tempEntities.Add(c)
        Next
    End Sub

    ' === Помощники ===

    Private Function GetSeverityText(r As CollisionResult) As String
        ' A non-positive required distance returns INFO before the division. Otherwise the ratio
        ' of actual to required decides the level: with required 5, an actual of 1 gives 0.2
        ' (CRITICAL), 3 gives 0.6 (WARNING) and 4 gives 0.8 (INFO).
        If r.RequiredDistance <= 0 Then Return "INFO"

        Dim ratio As Double = r.ActualDistance / r.RequiredDistance
        If ratio < 0.3 Then
            Return "CRITICAL"
        ElseIf ratio < 0.7 Then
            Return "WARNING"
        Else
            Return "INFO"
        End If
    End Function

    ''' <summary>
    ''' The new-row placeholder is skipped, as is any row whose layer is blank or whitespace, or
    ''' whose distance does not parse or is not positive. The layer is trimmed, but the note is kept
    ''' as typed.
    ''' </summary>
    Private Function GetRulesFromGrid() As List(Of CollisionRule)
        Dim rules As New List(Of CollisionRule)()

        For Each row As DataGridViewRow In dgvRules.Rows
            If row.IsNewRow Then Continue For

            Dim layerName As String = ""
            Dim distTxt As String = ""
            Dim note As String = ""

            If row.Cells("colLayer").Value IsNot Nothing Then
                layerName = row.Cells("colLayer").Value.ToString()
            End If

            If row.Cells("colDist").Value IsNot Nothing Then
                distTxt = row.Cells("colDist").Value.ToString()
            End If

            If row.Cells("colNote").Value IsNot Nothing Then
                note = row.Cells("colNote").Value.ToString()
            End If

            If String.IsNullOrWhiteSpace(layerName) Then Continue For

            Dim d As Double = 0
            ' Commas become dots before invariant parsing, so "2,5" is read as 2.5. If parsing
            ' fails, d stays 0 and the row is skipped by the check below.
            Double.TryParse(distTxt.Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture, d)

            If d <= 0 Then Continue For

            Dim rule As New CollisionRule()
            rule.LayerName = layerName.Trim()
            rule.Distance = d
            rule.Note = note

            rules.Add(rule)
        Next

        Return rules
    End Function

    ''' <summary>
    ''' Clears the grid and adds one row per rule in layer, distance, note order. The distance is
    ''' formatted with up to three decimals, so 1.23456 becomes "1.235". The format follows the
    ''' current culture, so it may contain a comma, which GetRulesFromGrid turns back into a dot.
    ''' </summary>
    Private Sub FillGridFromRules(rules As List(Of CollisionRule))
        dgvRules.Rows.Clear()

        For Each r As CollisionRule In rules
            dgvRules.Rows.Add(r.LayerName, r.Distance.ToString("0.###"), r.Note)
        Next
    End Sub


    ''' <summary>
    ''' Only the transient circles are removed; _lastResults is kept, so the markers can be shown
    ''' again.
    ''' </summary>
    Private Sub btnHideMarkers_Click(sender As Object, e As EventArgs) Handles btnHideMarkers.Click
        ClearTempGraphics()
    End Sub
End Class
