' A modeless Civil 3D form that lists the drawing's alignments and lets the user inspect, tag and
' number the straight segments of the selected one. It also turns those segments into COGO points,
' matches segment ends to the nearest points of a chosen point group, and sums lengths and volumes
' per tag. The alignment grid (grdData) drives everything: its column 0 holds each alignment's
' ObjectId, and UpdAlign reads the current row to fill grdLine. The Tag that UpdAlign stores on
' each grdLine row lets later edits write back to the matching alignment entity. PointTable loads
' grdPoint from the point group picked in cmbPointGroup, and UpdAlign and tsAnaliz use those rows
' as the candidates for nearest-point matching. Handlers that change the drawing lock the document
' and commit their own transaction, while read-only passes only open a transaction.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports System.Text.RegularExpressions

Public Class F_Align
    ''' <summary>
    ''' Number of decimal places used by every FormatNumber call in the form; txtFormat_TextChanged
    ''' keeps it in step with the text box.
    ''' </summary>
    Dim decimals As Integer = 2
    ''' <summary>
    ''' Background colour given to grdLine cells that hold a straight 180° joint or a value the grid
    ''' failed to accept.
    ''' </summary>
    Dim errColor As Color = Color.LightCoral
    ''' <summary>
    ''' Point group ids in the same order as the items of cmbPointGroup, so PointTable can turn the
    ''' combo's SelectedIndex straight into an ObjectId.
    ''' </summary>
    Dim pointGroupIds As ObjectId()
    ''' <summary>
    ''' Set to True while tsSortAligm_Click reorders grdData, so that grdData_SelectionChanged does
    ''' not reload alignments during the sort.
    ''' </summary>
    Dim Sort As Boolean = False
    ''' <summary>
    ''' Name of the alignment last loaded into grdLine; selection changes that land on the same name
    ''' are ignored.
    ''' </summary>
    Dim SelAlign As String = ""

    ''' <summary>
    ''' DoubleBuffered is a protected Control property, so it is set through reflection with the
    ''' NonPublic, Instance and SetProperty flags.
    ''' </summary>
    Public Shared Sub SetDoubleBuffered(control As Control)
        GetType(Control).InvokeMember("DoubleBuffered",
        Reflection.BindingFlags.NonPublic Or
        Reflection.BindingFlags.Instance Or
        Reflection.BindingFlags.SetProperty, Nothing,
        control, New Object() {True})
    End Sub

    Private Sub F_Align_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Double buffering is applied to the four grids that get refilled row by row.
        SetDoubleBuffered(grdLine)
        SetDoubleBuffered(grdPoint)
        SetDoubleBuffered(grdObyom)
        SetDoubleBuffered(grdShurf)
        '==================================================
        'Заполнение таблицы разрезов
        '==================================================
        grdData.Rows.Clear()
        Dim dlinaall As Double = 0
        ' Every alignment goes into grdData with its ObjectId in column 0 and its name in column
        ' 1; later handlers depend on that column layout.
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
            For Each idAlign As ObjectId In acCivDoc.GetAlignmentIds
                Dim acAlign As Alignment = acTrans.GetObject(idAlign, OpenMode.ForRead)
                grdData.Rows.Add(acAlign.Id, acAlign.Name, FormatNumber(acAlign.Length, 2), acAlign.StyleName)
                dlinaall += acAlign.Length
            Next
            ' The form caption shows the summed length of all alignments, rounded to 2 places.
            Me.Text = "Суммарная длина - " & FormatNumber(dlinaall, 2)
        End Using
        '==================================================
        'Заполнение таблицы количества выходов
        '==================================================
        txtFormat.Text = decimals
        '-----------Удаление сортировки
        Dim i As Integer
        ' Header clicks must not reorder grdLine: UpdAlign sorts it by station itself, and the
        ' joint angles are computed from neighbouring rows.
        For i = 0 To grdLine.ColumnCount - 1
            grdLine.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        '-----------Заполнение меток
        colAMetka.Items.Clear()
        ' The tag variants kept in My.Settings.Varianty feed both the drop-down list of the tag
        ' column and the rows of grdVar.
        grdVar.Rows.Clear()
        Dim x As Integer
        For x = 0 To My.Settings.Varianty.Count - 1
            colAMetka.Items.Add(My.Settings.Varianty(x))
            grdVar.Rows.Add(My.Settings.Varianty(x))
        Next
        colAMetka.Sorted = True
        '==================================================
        'Заполнение таблицы с группами точек
        '==================================================
        cmbPointGroup.Items.Clear()
        Dim acCivDoc1 As CivilDocument = CivilApplication.ActiveDocument
        '-----------Удаление из памяти все коллекции групп точек
        ReDim pointGroupIds(acCivDoc1.PointGroups.Count() - 1)
        ' Copies each point group id in collection order, which is the same order the loop below
        ' uses to add names to cmbPointGroup.
        For q As Integer = 0 To acCivDoc1.PointGroups.Count() - 1
            pointGroupIds(q) = acCivDoc1.PointGroups(q)
        Next
        '----------Заполнение
        cmbPointGroup.Items.Clear()
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
            ' Adds the group names in the order used for pointGroupIds, so an item's index matches
            ' its position in that array.
            For Each idPointGroup As ObjectId In acCivDoc.PointGroups
                Dim acPointGroups As PointGroup = acTrans.GetObject(idPointGroup, OpenMode.ForRead)
                cmbPointGroup.Items.Add(acPointGroups.Name)
            Next
        End Using
    End Sub

    Private Sub grdData_SelectionChanged(sender As Object, e As EventArgs) Handles grdData.SelectionChanged
        ' While a sort is in progress the current row jumps about, and reloading for every jump is
        ' skipped.
        If Sort Then Exit Sub
        ' The check compares names (column 1), so reselecting the alignment that is already shown
        ' does not rebuild grdLine.
        If grdData.Rows(grdData.CurrentCell.RowIndex).Cells(1).Value = SelAlign Then Exit Sub
        UpdAlign()
        If grdData.SelectedRows.Count > 0 Then
            tsSelectPoint.Enabled = True
        Else
            tsSelectPoint.Enabled = False
        End If
        ' The name is remembered only after UpdAlign has run, so the next selection of the same
        ' alignment is recognised.
        SelAlign = grdData.Rows(grdData.CurrentCell.RowIndex).Cells(1).Value

        lblSelectAlignInfo.Text = "Выбрана трасса " & grdData.Rows(grdData.CurrentCell.RowIndex).Cells(1).Value & ", длиной " & grdData.Rows(grdData.CurrentCell.RowIndex).Cells(2).Value & "м"

    End Sub

    '==================================================
    'Заполнение атрибутами трассы выбранного разреза
    '==================================================
    Private Sub tsAlignUpd_Click(sender As Object, e As EventArgs) Handles tsAlignUpd.Click
        UpdAlign()
    End Sub

    ''' <summary>
    ''' Rebuilds grdLine from the alignment in the current grdData row, with one row per
    ''' AlignmentLine entity. Each row also gets the nearest grdPoint point and any COGO point at
    ''' its start, and the joint angle with the previous row is computed after sorting by station.
    ''' </summary>
    Private Sub UpdAlign()
        Try
            Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
                ' Column 0 of grdData holds the ObjectId, which GetObject takes directly.
                Dim acAlign As Alignment = acTrans.GetObject(grdData.Rows(grdData.CurrentCell.RowIndex).Cells(0).Value, OpenMode.ForRead)
                grdLine.Rows.Clear()
                tsWork.Visible = True
                tsWork.Value = 0
                ' The progress bar counts all entities, lines or not, because it is advanced once
                ' per loop pass.
                tsWork.Maximum = acAlign.Entities.Count
                ' AllPoint holds grdPoint's rows in row order, so Array.IndexOf on a matched point
                ' gives back the grid row to read the description from.
                Dim AllPoint(grdPoint.Rows.Count - 1) As Point2d
                For o = 0 To grdPoint.Rows.Count - 1
                    AllPoint(o) = New Point2d(CDbl(grdPoint.Item(colX.Index, o).Value), CDbl(grdPoint.Item(colY.Index, o).Value))
                Next
                ' ind is the grdLine row being filled and grows only for lines; j is the position
                ' in acAlign.Entities and grows for every entity, arcs and spirals included.
                Dim ind As Integer = 0
                Dim j As Integer = 0
                For Each existingEntity As AlignmentEntity In acAlign.Entities
                    If TypeOf (existingEntity) Is AlignmentLine Then
                        Dim existingLine As AlignmentLine = existingEntity
                        Dim start As Point2d = existingLine.StartPoint
                        Dim final As Point2d = existingLine.EndPoint
                        grdLine.Rows.Add()
                        grdLine.Item(colAClass.Index, ind).Value = existingLine.EntityType
                        ' The entity index is kept in the Tag so that grdLine_CellEndEdit and
                        ' tsNumericLine_Click can find the right AlignmentLine even after the grid
                        ' is sorted.
                        grdLine.Item(colAClass.Index, ind).Tag = j
                        grdLine.Item(colAMetka.Index, ind).Value = existingLine.CurveGroupIndex
                        grdLine.Item(colAMetkaG.Index, ind).Value = existingLine.CurveGroupSubEntityIndex
                        grdLine.Item(colALenght.Index, ind).Value = FormatNumber(existingLine.Length, decimals, , , TriState.False)
                        grdLine.Item(colASX.Index, ind).Value = FormatNumber(start.Coordinate(0), decimals, , , TriState.False)
                        grdLine.Item(colASY.Index, ind).Value = FormatNumber(start.Coordinate(1), decimals, , , TriState.False)
                        grdLine.Item(colAEX.Index, ind).Value = FormatNumber(final.Coordinate(0), decimals, , , TriState.False)
                        grdLine.Item(colAEY.Index, ind).Value = FormatNumber(final.Coordinate(1), decimals, , , TriState.False)
                        grdLine.Item(colAPiket.Index, ind).Value = existingLine.StartStation
                        ' The nearest-point columns are shown only when a point group has been
                        ' loaded into grdPoint.
                        If grdPoint.Rows.Count > 0 Then
                            colShurf.Visible = True
                            colLightShurf.Visible = True
                            Dim distance As Func(Of Point2d, Point2d, Double) = Function(p1, p2) Math.Sqrt((p1.X - p2.X) ^ 2 + (p1.Y - p2.Y) ^ 2)
                            ' Picks the grdPoint point closest to the segment start by sorting all
                            ' points by distance. If two points share the same coordinates,
                            ' IndexOf returns the first one's row.
                            Dim nearestPoint As Point2d = AllPoint.OrderBy(Function(pt) distance(New Point2d(start.X, start.Y), pt)).First()
                            ' Cells(2) of grdPoint is the point's RawDescription, which is the
                            ' order PointTable writes.
                            grdLine.Item(colShurf.Index, ind).Value = grdPoint.Rows(Array.IndexOf(AllPoint, nearestPoint)).Cells(2).Value
                            grdLine.Item(colLightShurf.Index, ind).Value = distance(nearestPoint, New Point2d(start.X, start.Y))
                        Else
                            colShurf.Visible = False
                            colLightShurf.Visible = False
                        End If
                        ' Only tagged segments are looked up among the drawing's COGO points.
                        If Not String.IsNullOrEmpty(grdLine.Item(colAMetka.Index, ind).Value) Then
                            For Each idCogoPoint As ObjectId In acCivDoc.GetAllPointIds
                                Dim acCogoPoint As CogoPoint = acTrans.GetObject(idCogoPoint, OpenMode.ForRead)
                                ' A point counts as sitting on the segment start when both
                                ' coordinates agree after rounding to decimals places. With
                                ' decimals = 2, 100.004 and 100.001 both give 100.00 and match;
                                ' the first match ends the search.
                                If FormatNumber(acCogoPoint.Easting, decimals) = FormatNumber(start.Coordinate(0), decimals) AndAlso FormatNumber(acCogoPoint.Northing, decimals) = FormatNumber(start.Coordinate(1), decimals) Then
                                    grdLine.Item(colAPoint.Index, ind).Value = True
                                    grdLine.Item(colAIDP.Index, ind).Value = acCogoPoint.ObjectId
                                    grdLine.Item(colPName.Index, ind).Value = acCogoPoint.PointNumber
                                    Exit For
                                End If
                            Next
                        End If
                        ' Only rows that were actually added move ind forward, so grid rows and
                        ' Tags stay in step.
                        ind += 1
                    End If
                    j += 1
                    tsWork.Value += 1
                    ' DoEvents lets the form repaint the progress bar during long alignments.
                    System.Windows.Forms.Application.DoEvents()
                Next
                ' Station order puts consecutive segments in neighbouring rows, which the angle
                ' loop below relies on.
                grdLine.Sort(Me.colAPiket, System.ComponentModel.ListSortDirection.Ascending)
                ' Row 0 has no predecessor, so angles start at row 1. Each angle is the one at the
                ' joint B between the previous segment A→B and this one B→C, found with the law of
                ' cosines.
                For i As Integer = 1 To grdLine.Rows.Count - 1
                    Try
                        ' The lengths are recomputed from the rounded coordinate strings in the
                        ' grid, not taken from the entity.
                        Dim ABS As Decimal = Math.Sqrt((grdLine.Item(colAEX.Index, i - 1).Value - grdLine.Item(colASX.Index, i - 1).Value) ^ 2 + (grdLine.Item(colAEY.Index, i - 1).Value - grdLine.Item(colASY.Index, i - 1).Value) ^ 2)
                        Dim BCS As Decimal = Math.Sqrt((grdLine.Item(colAEX.Index, i).Value - grdLine.Item(colASX.Index, i).Value) ^ 2 + (grdLine.Item(colAEY.Index, i).Value - grdLine.Item(colASY.Index, i).Value) ^ 2)
                        ' AC is the distance from the previous segment's start to this segment's
                        ' end, which is the side opposite the joint.
                        Dim ACS As Decimal = Math.Sqrt((grdLine.Item(colASX.Index, i - 1).Value - grdLine.Item(colAEX.Index, i).Value) ^ 2 + (grdLine.Item(colASY.Index, i - 1).Value - grdLine.Item(colAEY.Index, i).Value) ^ 2)
                        ' For example, A(0,0), B(3,0), C(3,4) gives AB=3, BC=4, AC=5 and a cosine
                        ' of 0, so the angle is 90. A straight run A(0,0), B(3,0), C(7,0) gives
                        ' AC=7, a cosine of -1 and 180.
                        grdLine.Item(colAlign.Index, i).Value = FormatNumber(Math.Acos((ABS ^ 2 + BCS ^ 2 - ACS ^ 2) / (2 * ABS * BCS)) * 180 / Math.PI, 0)
                        ' A 180° value means the two segments are collinear, and such a joint is
                        ' highlighted.
                        If grdLine.Item(colAlign.Index, i).Value = 180 Then
                            grdLine.Item(colAlign.Index, i).Style.BackColor = errColor
                        End If
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        grdLine.Item(colAlign.Index, i).Value = "err"
                    End Try
                Next
                tsWork.Visible = False
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            tsWork.Visible = False
        End Try
    End Sub

    '==================================================
    'Заполнение таблицы номерами
    '==================================================
    Private Sub txtFormat_TextChanged(sender As Object, e As EventArgs) Handles txtFormat.TextChanged
        ' Non-numeric input is replaced with its Val prefix, for example "3a" becomes 3. Assigning
        ' Text fires this handler again, this time with numeric text.
        If Not IsNumeric(txtFormat.Text) Then txtFormat.Text = Val(txtFormat.Text)
        decimals = CInt(txtFormat.Text)
    End Sub

    ''' <summary>
    ''' Creates a COGO point at the start of every tagged grdLine row that has no matching point
    ''' yet. The point is named after the alignment and the station.
    ''' </summary>
    Private Sub tsAddPoint_Click(sender As Object, e As EventArgs) Handles tsAddPoint.Click
        If cmbPointGroup.SelectedIndex = -1 Then
            If MsgBox("Не выбрана группа точек, продолжить?", vbQuestion + vbYesNo, "Создание точек") = MsgBoxResult.No Then Exit Sub
        End If
        ' With no segment rows there is nothing to create.
        If grdLine.RowCount <= 0 Then
            Exit Sub
        End If
        Dim pt As Point3d
        Dim align As String = grdData.Rows(grdData.CurrentCell.RowIndex).Cells(1).Value
        tsWork.Visible = True
        tsWork.Value = 0
        tsWork.Maximum = grdLine.RowCount
        For i = 0 To grdLine.RowCount - 1
            ' Rows that UpdAlign already matched to a COGO point are skipped.
            If grdLine.Item(colAPoint.Index, i).Value = False Then
                If grdLine.Item(colAMetka.Index, i).Value <> "" Then
                    pt = New Point3d(CDbl(grdLine.Item(colASX.Index, i).Value), CDbl(grdLine.Item(colASY.Index, i).Value), 0)
                    ' The name is the alignment name, a dash and the station in the custom format;
                    ' for example, station 1234.5 formats as ПК12+34.50. The tag becomes the
                    ' description and the combo text the group.
                    adPoint(pt, align + "-" + Format(grdLine.Item(colAPiket.Index, i).Value, "ПК##0+#0.00"), grdLine.Item(colAMetka.Index, i).Value, cmbPointGroup.Text)
                    ' Marking the row means a second click does not create the same point twice.
                    grdLine.Item(colAPoint.Index, i).Value = True
                End If
            End If
            tsWork.Value = i + 1
            System.Windows.Forms.Application.DoEvents()
        Next
        ' Reloads grdPoint so the new points are listed if they belong to the selected group.
        PointTable()
        tsWork.Visible = False
    End Sub

    ''' <summary>
    ''' Writes an edited tag or group index from grdLine back to the AlignmentLine. The document is
    ''' locked because the change comes from the form rather than from a command.
    ''' </summary>
    Private Sub grdLine_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grdLine.CellEndEdit
        Try
            Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acAlign As Alignment = acTrans.GetObject(grdData.Rows(grdData.CurrentCell.RowIndex).Cells(0).Value, OpenMode.ForWrite)
                ' The row's Tag holds the entity's index within acAlign.Entities, which UpdAlign
                ' set.
                Dim acLine As AlignmentLine = acAlign.Entities(grdLine.Item(colAClass.Index, grdLine.CurrentCell.RowIndex).Tag)
                acAlign.UpgradeOpen()
                ' Only the two tag columns are written back; edits to any other column do nothing
                ' beyond the commit.
                Select Case grdLine.Columns(grdLine.CurrentCell.ColumnIndex).Name
                    Case colAMetka.Name
                        If Len(grdLine.Item(colAMetka.Index, grdLine.CurrentCell.RowIndex).Value) > 0 Then
                            acLine.CurveGroupIndex = grdLine.Item(colAMetka.Index, grdLine.CurrentCell.RowIndex).Value
                        Else
                            acLine.CurveGroupIndex = ""
                        End If
                    Case colAMetkaG.Name
                        acLine.CurveGroupSubEntityIndex = grdLine.Item(colAMetkaG.Index, grdLine.CurrentCell.RowIndex).Value
                End Select
                acAlign.Update()
                acTrans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Renumbers the group index of every listed segment as 0, 1, 2, … in the current grid order,
    ''' which is station order after UpdAlign, and saves it to the alignment.
    ''' </summary>
    Private Sub tsNumericLine_Click(sender As Object, e As EventArgs) Handles tsNumericLine.Click
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
              acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acAlign As Alignment = acTrans.GetObject(grdData.Rows(grdData.CurrentCell.RowIndex).Cells(0).Value, OpenMode.ForWrite)
            For i = 0 To grdLine.RowCount - 1
                Dim acLine As AlignmentLine = acAlign.Entities(grdLine.Item(colAClass.Index, i).Tag)
                ' The grid cell is set first, and the entity takes its value from that cell.
                grdLine.Item(colAMetkaG.Index, i).Value = i
                acLine.CurveGroupSubEntityIndex = grdLine.Item(colAMetkaG.Index, i).Value
            Next
            acAlign.Update()
            acTrans.Commit()
        End Using
    End Sub

    Private Sub grdLine_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles grdLine.DataError
        ' A value the grid cannot accept is shown in errColor instead of raising the default error
        ' dialog.
        grdLine.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = errColor
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Any edit in column 0 of grdVar rebuilds the saved variant list and the tag drop-down from
    ''' all rows.
    ''' </summary>
    Private Sub grdVar_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grdVar.CellEndEdit
        If grdVar.CurrentCell.ColumnIndex = 0 Then
            My.Settings.Varianty.Clear()
            colAMetka.Items.Clear()
            ' The loop stops at RowCount - 2 so that the grid's empty new-row line is left out.
            For i As Integer = 0 To grdVar.RowCount - 2
                My.Settings.Varianty.Add(grdVar.Rows(i).Cells(0).Value)
                colAMetka.Items.Add(grdVar.Rows(i).Cells(0).Value)
            Next
        End If
    End Sub

    Private Sub cmbPointGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPointGroup.SelectedIndexChanged
        PointTable()
    End Sub

    ''' <summary>
    ''' Fills grdPoint with the points of the group selected in cmbPointGroup. Each row holds the
    ''' ObjectId, name, raw description, number and X, Y, Z, and the rest of the form reads these
    ''' columns by index.
    ''' </summary>
    Private Sub PointTable()
        '==================================================
        'Заполнение таблицы точек выбранной группы
        '==================================================
        If cmbPointGroup.Text = "" Then Exit Sub
        grdPoint.Rows.Clear()
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
              acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' SelectedIndex maps into pointGroupIds because both were filled in the same order in
            ' F_Align_Load.
            Dim p As ObjectId = pointGroupIds(cmbPointGroup.SelectedIndex)
            Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim acPointGroups As PointGroup = acTrans.GetObject(p, OpenMode.ForWrite)
            ' Each point number in the group is turned into its ObjectId through the drawing's
            ' CogoPoints collection.
            For id As Integer = 0 To acPointGroups.GetPointNumbers.Length - 1
                Dim acCogoPoint As CogoPoint = acTrans.GetObject(acCivDoc.CogoPoints.GetPointByPointNumber(acPointGroups.GetPointNumbers.GetValue(id)), OpenMode.ForRead)
                Dim data As Object() = New Object() {acCogoPoint.ObjectId, acCogoPoint.PointName, acCogoPoint.RawDescription, acCogoPoint.PointNumber, acCogoPoint.Location.X, acCogoPoint.Location.Y, acCogoPoint.Location.Z}
                ' Inserting at index 0 leaves the grid in the reverse of the group's point-number
                ' order.
                grdPoint.Rows.Insert(0, data)
            Next
        End Using
    End Sub

    Private Sub grdPoint_SelectionChanged(sender As Object, e As EventArgs) Handles grdPoint.SelectionChanged
        If grdPoint.SelectedRows.Count > 0 Then
            tsSelectPoint.Enabled = True
        Else
            tsSelectPoint.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Makes the grid's selected points the editor's implied selection; column 0 holds their
    ''' ObjectIds.
    ''' </summary>
    Private Sub tsSelectPoint_Click(sender As Object, e As EventArgs) Handles tsSelectPoint.Click
        Dim acEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim row(grdPoint.SelectedRows.Count - 1) As ObjectId
        For i As Integer = 0 To grdPoint.SelectedRows.Count - 1
            row(i) = grdPoint.SelectedRows(i).Cells(0).Value
        Next
        acEd.SetImpliedSelection(row)
    End Sub

    '==================================================
    'Сортировка таблицы разрезов
    '==================================================
    Private Sub tsSortAligm_Click(sender As Object, e As EventArgs) Handles tsSortAligm.Click
        ' The Sort flag keeps grdData_SelectionChanged quiet while rows move.
        Sort = True
        Dim lens As Integer = 0
        Dim i As Integer
        For i = 0 To grdData.RowCount - 1
            ' Takes the first run of digits in the alignment name as its sort key in column 4.
            Dim Test As String() = (From M As Match In Regex.Matches(grdData.Item(1, i).Value, "\d+") Select M.Groups(0).Value).ToArray
            ' A name with no digits gives an empty array, so Test(0) throws and the key falls back
            ' to "0".
            Try
                grdData.Item(4, i).Value = Test(0)
            Catch ex As IndexOutOfRangeException
                grdData.Item(4, i).Value = "0"
            End Try
            ' Tracks the longest key so that all keys can be padded to the same width.
            If Len(grdData.Item(4, i).Value) > lens Then
                lens = Len(grdData.Item(4, i).Value)
            End If
        Next
        For i = 0 To grdData.RowCount - 1
            ' Left-padding with zeros makes the text sort match the numeric order: "3" becomes
            ' "03" and sorts before "12".
            While Not lens = Len(grdData.Item(4, i).Value)
                grdData.Item(4, i).Value = "0" & grdData.Item(4, i).Value
            End While
        Next
        grdData.Sort(grdData.Columns(4), System.ComponentModel.ListSortDirection.Ascending)
        Sort = False
    End Sub

    '==================================================
    'Выделения трассы выбранного разреза
    '==================================================
    Private Sub tsSelAlign_Click(sender As Object, e As EventArgs) Handles tsSelAlign.Click
        ' Makes the alignments selected in grdData the editor's implied selection, using their
        ' ObjectIds from column 0.
        Dim acEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim row(grdData.SelectedRows.Count - 1) As ObjectId
        For i As Integer = 0 To grdData.SelectedRows.Count - 1
            row(i) = grdData.SelectedRows(i).Cells(0).Value
        Next
        acEd.SetImpliedSelection(row)
    End Sub

    '==================================================
    'Переименование точек
    '==================================================
    Private Sub tsRenamPoint_Click(sender As Object, e As EventArgs) Handles tsRenamPoint.Click
        ' Sets a new raw description on every listed point that shares the current row's
        ' description.
        If grdPoint.RowCount <= 0 Then Exit Sub
        Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
        ' The current row's raw description (column 2) is the value that is replaced.
        Dim newName As String = InputBox("Переименование одноименных точек", "Укажите новое имя для точек " & grdPoint.Rows(grdPoint.CurrentCell.RowIndex).Cells(2).Value)
        Dim OldName As String = grdPoint.Rows(grdPoint.CurrentCell.RowIndex).Cells(2).Value
        ' An empty answer, which is also what a cancelled InputBox returns, changes nothing.
        If Not newName = "" Then
            Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                tsWork.Visible = True
                tsWork.Value = 0
                tsWork.Maximum = grdPoint.RowCount
                For i As Integer = 0 To grdPoint.RowCount - 1
                    ' Matches on the old description across all grdPoint rows, not only the
                    ' selected ones.
                    If grdPoint.Rows(i).Cells(2).Value = OldName Then
                        ' Column 3 holds the point number, which locates the CogoPoint in the
                        ' drawing.
                        Dim acCogoPoint As CogoPoint = acTrans.GetObject(acCivDoc.CogoPoints.GetPointByPointNumber(CUInt(grdPoint.Rows(i).Cells(3).Value)), OpenMode.ForWrite)
                        acCogoPoint.RawDescription = newName
                        grdPoint.Rows(i).Cells(2).Value = newName
                    End If
                    tsWork.Value = i + 1
                    System.Windows.Forms.Application.DoEvents()
                Next
                acTrans.Commit()
                tsWork.Visible = False
            End Using
        End If
    End Sub

    '==================================================
    'Подсчёт объемов
    '==================================================

    Private Sub tsSumObyom_Click(sender As Object, e As EventArgs) Handles tsSumObyom.Click
        ' Builds one grdObyom row for each straight segment whose tag is checked in grdVar, with
        ' its length and volume (length × txtShirina), and then totals per tag in PeresSum.
        Dim count As Integer = 0
        Dim i As Integer
        ' pr collects the variant names checked in grdVar column 1.
        For i = 0 To grdVar.RowCount - 1
            If grdVar.Item(1, i).Value = True Then
                count += 1
            End If
        Next
        Dim pr As String() = New String(count - 1) {}
        count = 0
        For i = 0 To grdVar.RowCount - 1
            If grdVar.Item(1, i).Value = True Then
                pr(count) = grdVar.Item(0, i).Value
                count += 1
            End If
        Next
        ' po collects the names checked in column 2; rows for these tags get a numbered prefix
        ' below.
        For i = 0 To grdVar.RowCount - 1
            If grdVar.Item(2, i).Value = True Then
                count += 1
            End If
        Next
        Dim po As String() = New String(count - 1) {}
        count = 0
        For i = 0 To grdVar.RowCount - 1
            If grdVar.Item(2, i).Value = True Then
                po(count) = grdVar.Item(0, i).Value
                count += 1
            End If
        Next
        ' Answering Yes limits the pass to the alignment in the current grdData row.
        Dim FlagCurrAlign As Boolean = False
        If MsgBox("Анализировать только трассу - " & grdData.Rows(grdData.CurrentCell.RowIndex).Cells(1).Value & "?", vbQuestion + vbYesNo, "Подсчёт объёмов") = vbYes Then
            FlagCurrAlign = True
        End If

        grdObyom.Rows.Clear()
        count = 0
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
            tsWork.Visible = True
            tsWork.Value = 0
            tsWork.Maximum = grdData.RowCount
            For ia As Integer = 0 To grdData.RowCount - 1
                ' With only the current alignment wanted, the loop index jumps to that row and the
                ' loop exits after one pass.
                If FlagCurrAlign Then ia = grdData.CurrentCell.RowIndex
                Dim acAlign As Alignment = acTrans.GetObject(grdData.Rows(ia).Cells(0).Value, OpenMode.ForRead)
                For j As Integer = 0 To acAlign.Entities.Count - 1
                    ' count cycles 0, 1, 0, 1 over consecutive po segments and is not reset
                    ' between alignments.
                    If count = 2 Then count = 0
                    ' Arcs and spirals are skipped, as in UpdAlign; only straight lines are summed.
                    If Not TypeOf acAlign.Entities(j) Is AlignmentLine Then Continue For
                    Dim acLine As AlignmentLine = acAlign.Entities(j)
                    ' A po segment's row is named with the counter prefix. For po, po, po, pr, po
                    ' the prefixes are 0, 1, 0, then none, then 0 again, because a pr segment
                    ' resets the counter.
                    If po.Contains(acLine.CurveGroupIndex) Then
                        ' The volume is the segment length times the width text; the width is also
                        ' copied into column 5 so that it can be edited per row.
                        grdObyom.Rows.Add(CStr(count) + "-" + acAlign.Name, acLine.CurveGroupSubEntityIndex, acLine.CurveGroupIndex, acLine.StartStation, FormatNumber(acLine.Length, decimals, , , TriState.False), txtShirina.Text, FormatNumber(acLine.Length * txtShirina.Text, decimals, , , TriState.False))
                        grdObyom.Item(0, grdObyom.RowCount - 1).Tag = count
                        count += 1
                    Else
                        ' pr segments get a row without a prefix and restart the alternation.
                        If pr.Contains(acLine.CurveGroupIndex) Then
                            grdObyom.Rows.Add(acAlign.Name, acLine.CurveGroupSubEntityIndex, acLine.CurveGroupIndex, acLine.StartStation, FormatNumber(acLine.Length, decimals, , , TriState.False), txtShirina.Text, FormatNumber(acLine.Length * txtShirina.Text, decimals, , , TriState.False))
                            count = 0
                        End If
                    End If
                Next
                tsWork.Value = ia + 1
                If FlagCurrAlign Then Exit For
            Next
            tsWork.Visible = False
        End Using
        PeresSum()
    End Sub

    ''' <summary>
    ''' Recomputes the per-tag totals in grdVar columns 4–6 (count, length, volume) from grdObyom.
    ''' Only tags checked in column 3 keep a width and volume.
    ''' </summary>
    Private Sub PeresSum()
        Dim cou As Integer
        'очистка данных
        For cou = 0 To grdVar.RowCount - 1
            grdVar.Item(4, cou).Value = Nothing
            grdVar.Item(5, cou).Value = Nothing
            grdVar.Item(6, cou).Value = Nothing
        Next
        '=====поиск учитываемых объемов
        Dim count As Integer = 0
        ' re collects the tags whose volumes are counted (column 3 checked).
        For cou = 0 To grdVar.RowCount - 1
            If grdVar.Item(3, cou).Value = True Then
                count += 1
            End If
        Next

        Dim re As String() = New String(count - 1) {}
        count = 0
        For cou = 0 To grdVar.RowCount - 1
            If grdVar.Item(3, cou).Value = True Then
                re(count) = grdVar.Item(0, cou).Value
                count += 1
            End If
        Next
        '=====
        For cou = 0 To grdObyom.RowCount - 1
            ' Row headers are renumbered from 1 on every pass.
            grdObyom.Rows(cou).HeaderCell.Value = Str(cou + 1)
            ' Rows for tags not counted lose their width and volume, so they add only to the count
            ' and length totals.
            If Not re.Contains(CStr(grdObyom.Item(2, cou).Value)) Then
                grdObyom.Item(5, cou).Value = Nothing
                grdObyom.Item(6, cou).Value = Nothing
            End If
            For i As Integer = 0 To grdVar.RowCount - 1
                ' Every grdVar row whose name equals the segment's tag (column 2) gets the segment
                ' added.
                If grdVar.Item(0, i).Value = grdObyom.Item(2, cou).Value Then
                    'Номер пересечки
                    If Not IsNumeric(grdVar.Item(4, i).Value) Then grdVar.Item(4, i).Value = 0
                    grdVar.Item(4, i).Value += 1
                    'Длина 
                    If Not IsNumeric(grdVar.Item(5, i).Value) Then grdVar.Item(5, i).Value = 0
                    ' Column 4 of grdObyom holds the formatted length, which VB's late-bound +
                    ' adds as a number.
                    grdVar.Item(5, i).Value += grdObyom.Item(4, cou).Value
                    'Обьем 
                    If Not IsNumeric(grdVar.Item(6, i).Value) Then grdVar.Item(6, i).Value = 0
                    ' The volume is added only when the cell still holds a number, so cleared rows
                    ' add nothing.
                    If IsNumeric(grdObyom.Item(6, cou).Value) Then grdVar.Item(6, i).Value += grdObyom.Item(6, cou).Value
                End If
            Next
        Next
    End Sub

    Private Sub txtShirina_TextChanged(sender As Object, e As EventArgs) Handles txtShirina.TextChanged
        ' As with txtFormat, non-numeric width text is replaced with its Val prefix.
        If Not IsNumeric(txtShirina.Text) Then txtShirina.Text = Val(txtShirina.Text)
    End Sub

    ''' <summary>
    ''' After the width (column 5) of a row is edited, that row's volume is recomputed and the
    ''' totals are refreshed.
    ''' </summary>
    Private Sub grdObyom_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grdObyom.CellEndEdit
        If grdObyom.CurrentCell.ColumnIndex = 5 Then
            If Not IsNumeric(grdObyom.CurrentCell.Value) Then grdObyom.CurrentCell.Value = Val(grdObyom.CurrentCell.Value)
            ' Volume = length (column 4) × width, rounded to decimals places.
            grdObyom.Rows(grdObyom.CurrentCell.RowIndex).Cells(6).Value = FormatNumber(grdObyom.Rows(grdObyom.CurrentCell.RowIndex).Cells(4).Value * grdObyom.Rows(grdObyom.CurrentCell.RowIndex).Cells(5).Value, decimals, , , TriState.False)
            PeresSum()
        End If
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Tab 3 shows the volume toolbar items and tab 4 shows the nearest-point analysis items;
        ' each is hidden on every other tab.
        If TabControl1.SelectedIndex = 3 Then
            tsO.Visible = True
            tsSumObyom.Visible = True
            lblSumObyom.Visible = True
            txtShirina.Visible = True
        Else
            tsO.Visible = False
            tsSumObyom.Visible = False
            lblSumObyom.Visible = False
            txtShirina.Visible = False
        End If

        If TabControl1.SelectedIndex = 4 Then
            lblShurf.Visible = True
            txtShurfFiltr.Visible = True
            tsShurfPlyne.Visible = True
        Else
            lblShurf.Visible = False
            txtShurfFiltr.Visible = False
            tsShurfPlyne.Visible = False
        End If
    End Sub

    Sub adTempPoint(ByVal pt As Point3d)
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
              acTrans = acCurDb.TransactionManager.StartTransaction()
            Dim collection As CogoPointCollection = CivilApplication.ActiveDocument.CogoPoints
            Dim id As ObjectId = collection.Add(pt, True)
            Dim acCogoPoint As CogoPoint = id.GetObject(OpenMode.ForWrite)
            MsgBox(acCogoPoint.Latitude & vbCrLf & acCogoPoint.Longitude)
        End Using
    End Sub

    Private Sub tsCopy_Click(sender As Object, e As EventArgs) Handles tsCopy.Click
        ' EndEdit commits a cell still being edited so that its value is included in the copied
        ' content.
        grdLine.EndEdit()
        System.Windows.Clipboard.SetDataObject(grdLine.GetClipboardContent())
    End Sub

    Private Sub tsView_Click(sender As Object, e As EventArgs) Handles tsView.Click
        Using acTrans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            ' The zoom window spans 2 drawing units on each side of the current segment's start
            ' point.
            Zoom(New Point3d(grdLine.Item(colASX.Index, grdLine.CurrentCell.RowIndex).Value - 2, grdLine.Item(colASY.Index, grdLine.CurrentCell.RowIndex).Value - 2, 0),
                 New Point3d(grdLine.Item(colASX.Index, grdLine.CurrentCell.RowIndex).Value + 2, grdLine.Item(colASY.Index, grdLine.CurrentCell.RowIndex).Value + 2, 0),
                 New Point3d(),
                 1)
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Fills grdShurf with every vertex of the straight segments of the alignments whose names
    ''' contain the filter text. Each vertex gets its nearest grdPoint point and the distance to it,
    ''' and the list is then sorted by that point's description.
    ''' </summary>
    Private Sub tsAnaliz_Click(sender As Object, e As EventArgs) Handles tsAnaliz.Click

        If grdPoint.Rows.Count = 0 Then
            MsgBox("Необходимо выбрать не пустую группу точек", MsgBoxStyle.Information)
        Else
            TabControl1.SelectedIndex = 4
            grdShurf.Rows.Clear()
            Dim dlinaall As Double = 0
            Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
                For Each idAlign As ObjectId In acCivDoc.GetAlignmentIds
                    Dim acAlign As Alignment = acTrans.GetObject(idAlign, OpenMode.ForRead)
                    ' String.Contains with an empty filter is True, so an empty box takes in all
                    ' alignments.
                    If acAlign.Name.Contains(txtShurfFiltr.Text) Then
                        ' The point array is rebuilt for each alignment in grdPoint row order, so
                        ' an index found in it points back to the same grid row.
                        Dim AllPoint(grdPoint.Rows.Count - 1) As Point2d
                        For o = 0 To grdPoint.Rows.Count - 1
                            AllPoint(o) = New Point2d(CDbl(grdPoint.Item(colX.Index, o).Value), CDbl(grdPoint.Item(colY.Index, o).Value))
                        Next
                        For j As Integer = 0 To acAlign.Entities.Count - 1
                            If Not TypeOf acAlign.Entities(j) Is AlignmentLine Then Continue For
                            Dim acLine As AlignmentLine = acAlign.Entities(j)
                            Dim acST As Point2d = acLine.StartPoint
                            Dim acEN As Point2d = acLine.EndPoint
                            ' The start of the first entity is added only when that entity is a
                            ' line; every other vertex comes from a segment's end point.
                            If j = 0 Then
                                grdShurf.Rows.Add()
                                grdShurf.Item(colShNameAlign.Index, grdShurf.Rows.Count - 1).Value = acAlign.Name
                                grdShurf.Item(colShAX.Index, grdShurf.Rows.Count - 1).Value = FormatNumber(acST.Coordinate(0), decimals, , , TriState.False)
                                grdShurf.Item(colShAY.Index, grdShurf.Rows.Count - 1).Value = FormatNumber(acST.Coordinate(1), decimals, , , TriState.False)
                                grdShurf.Item(colShPK.Index, grdShurf.Rows.Count - 1).Value = acLine.StartStation

                                Dim startDistance As Func(Of Point2d, Point2d, Double) = Function(p1, p2) Math.Sqrt((p1.X - p2.X) ^ 2 + (p1.Y - p2.Y) ^ 2)
                                Dim startNearest As Point2d = AllPoint.OrderBy(Function(pt) startDistance(New Point2d(acST.X, acST.Y), pt)).First()
                                grdShurf.Item(colShurfName.Index, grdShurf.Rows.Count - 1).Value = grdPoint.Rows(Array.IndexOf(AllPoint, startNearest)).Cells(2).Value
                                grdShurf.Item(colShL.Index, grdShurf.Rows.Count - 1).Value = FormatNumber(Math.Sqrt((startNearest.X - acST.X) ^ 2 + (startNearest.Y - acST.Y) ^ 2), decimals, , , TriState.False)
                            End If


                            ' Each line adds its end vertex, so joints shared by adjacent segments
                            ' appear once.
                            grdShurf.Rows.Add()
                            grdShurf.Item(colShNameAlign.Index, grdShurf.Rows.Count - 1).Value = acAlign.Name
                            grdShurf.Item(colShAX.Index, grdShurf.Rows.Count - 1).Value = FormatNumber(acEN.Coordinate(0), decimals, , , TriState.False)
                            grdShurf.Item(colShAY.Index, grdShurf.Rows.Count - 1).Value = FormatNumber(acEN.Coordinate(1), decimals, , , TriState.False)
                            grdShurf.Item(colShPK.Index, grdShurf.Rows.Count - 1).Value = acLine.EndStation


                            Dim distance As Func(Of Point2d, Point2d, Double) = Function(p1, p2) Math.Sqrt((p1.X - p2.X) ^ 2 + (p1.Y - p2.Y) ^ 2)
                            ' The nearest point is found the same way as in UpdAlign: sort by
                            ' distance and take the first.
                            Dim nearestPoint As Point2d = AllPoint.OrderBy(Function(pt) distance(New Point2d(acEN.X, acEN.Y), pt)).First()
                            grdShurf.Item(colShurfName.Index, grdShurf.Rows.Count - 1).Value = grdPoint.Rows(Array.IndexOf(AllPoint, nearestPoint)).Cells(2).Value
                            grdShurf.Item(colShL.Index, grdShurf.Rows.Count - 1).Value = FormatNumber(Math.Sqrt((nearestPoint.X - acEN.X) ^ 2 + (nearestPoint.Y - acEN.Y) ^ 2), decimals, , , TriState.False)

                            System.Windows.Forms.Application.DoEvents()
                        Next
                    End If
                Next
            End Using
            ' Sorting by the nearest point's description groups the vertices that share a point;
            ' the headers are then numbered in the new order.
            grdShurf.Sort(Me.colShurfName, System.ComponentModel.ListSortDirection.Ascending)
            For i As Integer = 0 To grdShurf.Rows.Count - 1
                grdShurf.Rows(i).HeaderCell.Value = Str(i + 1)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates a point at every grdShurf vertex, with its elevation taken from a TIN surface the
    ''' user picks and the nearest point's description as its description.
    ''' </summary>
    Private Sub tsShurfPlyne_Click(sender As Object, e As EventArgs) Handles tsShurfPlyne.Click
        If grdShurf.Rows.Count = 0 Then
            MsgBox("Таблица не содержит точек трасс", MsgBoxStyle.Information)
        Else
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor
            Dim SelSur As TinSurface = Nothing
            Dim Opts As New PromptEntityOptions("Выберите поверхность: ")
            Opts.SetRejectMessage("Выберите корректную поверхность.")
            Opts.AddAllowedClass(GetType(TinSurface), True)
            Dim Res As PromptEntityResult = ed.GetEntity(Opts)

            ' Nothing is created unless a TIN surface was picked.
            If Res.Status = PromptStatus.OK Then
                ' The surface stays open in this transaction while the points are added, with the
                ' document locked for the points' nested transactions.
                Using docLock = doc.LockDocument(),
                      Trx As Transaction = doc.TransactionManager.StartTransaction
                    Try
                        SelSur = TryCast(Trx.GetObject(Res.ObjectId, OpenMode.ForRead), TinSurface)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ed.WriteMessage("Ошибка при обработке поверхности: " & ex.Message)
                        Trx.Abort()
                    End Try
                    tsWork.Visible = True
                    tsWork.Value = 0
                    tsWork.Maximum = grdShurf.RowCount
                    For i As Integer = 0 To grdShurf.RowCount - 1
                        Dim pt As Point3d
                        ' FindElevationAtXY throws for an XY outside the surface; such points are
                        ' placed at elevation 0.
                        Try
                            pt = New Point3d(CDbl(grdShurf.Item(colShAX.Index, i).Value), CDbl(grdShurf.Item(colShAY.Index, i).Value), SelSur.FindElevationAtXY(CDbl(grdShurf.Item(colShAX.Index, i).Value), CDbl(grdShurf.Item(colShAY.Index, i).Value)))
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            pt = New Point3d(CDbl(grdShurf.Item(colShAX.Index, i).Value), CDbl(grdShurf.Item(colShAY.Index, i).Value), 0)
                        End Try
                        ' The point gets an empty name and group and the nearest point's
                        ' description.
                        adPoint(pt, "", grdShurf.Item(colShurfName.Index, i).Value, "")
                        tsWork.Value = i + 1
                        System.Windows.Forms.Application.DoEvents()
                    Next
                    Trx.Commit()
                End Using
            Else
                ed.WriteMessage("Отменено пользователем.")
                Exit Sub
            End If
            ' Reloads grdPoint so the new points appear if they belong to the selected group.
            PointTable()
            tsWork.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Moves a picked pipe-network structure to the start XY of the current grdLine segment and
    ''' keeps its elevation.
    ''' </summary>
    Private Sub tsMoveStruct_Click(sender As Object, e As EventArgs) Handles tsMoveStruct.Click
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim opt As New PromptEntityOptions(vbLf & "Выберите колодец")
        opt.SetRejectMessage(vbLf & "Должен быть колодец")
        opt.AddAllowedClass(GetType([Structure]), True)
        Dim res As PromptEntityResult = ed.GetEntity(opt)
        If Not res.Status = PromptStatus.OK Then
            Exit Sub
        Else
            Dim selID As ObjectId = res.ObjectId
            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  mTransaction As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                ' The last argument opens the structure even when it lies on a locked layer.
                Dim mStructure As [Structure] = mTransaction.GetObject(selID, OpenMode.ForWrite, False, True)
                ' X and Y come from the grid's rounded start coordinates; Z is the structure's
                ' current one.
                Dim MoveLoc As New Point3d(grdLine.Item(colASX.Index, grdLine.CurrentCell.RowIndex).Value, grdLine.Item(colASY.Index, grdLine.CurrentCell.RowIndex).Value, mStructure.Location.Z)
                mStructure.Location = MoveLoc
                mTransaction.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Each change of the current segment row passes its end point to CModul.DrawTransientCircles.
    ''' </summary>
    Private Sub grdLine_SelectionChanged(sender As Object, e As EventArgs) Handles grdLine.SelectionChanged
        Dim ptS As New List(Of Point3d) From {
            New Point3d(grdLine.Item(colAEX.Index, grdLine.CurrentCell.RowIndex).Value, grdLine.Item(colAEY.Index, grdLine.CurrentCell.RowIndex).Value, 0)
        }
        CModul.DrawTransientCircles(ptS)
    End Sub
End Class
