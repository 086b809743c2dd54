' Builds new names for Civil 3D structures along a chosen alignment and writes them back to the
' drawing. grdStruct is the source list of structures, with their ids, alignment names, stations,
' positions and depths. Selecting an alignment in cmbAligment rebuilds grdImya from the grdStruct
' rows on that route, ordered by station. It computes the turn angle at each point and fills names
' from templates and running counters. The counters live in the txtNKol, txtNUgol and txtNPerehod
' boxes, so they carry over from one selection to the next. btnRename then commits grdImya's names
' to each structure's Description, while grdAlign holds the route list that is sorted, reordered
' and exported to CSV.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports System.Text.RegularExpressions

Partial Public Class F_Pipe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Attaches the selected alignment to each selected grdStruct row that has none, then shows its
    ''' name in the grid. All rows share one transaction, committed once after the loop, so a
    ''' failing row only shows its message and the rest still save.
    ''' </summary>
    Private Sub НазначитьТрассуЕслиНеНазначенаToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles НазначитьТрассуЕслиНеНазначенаToolStripMenuItem.Click
        If Me.cmbAligment.SelectedIndex = -1 Then
            MsgBox("Укажите трассу")
            Exit Sub
        End If

        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using docLock = doc.LockDocument(),
              tr As Transaction = db.TransactionManager.StartTransaction
            For i As Integer = 0 To Me.grdStruct.SelectedRows.Count - 1
                Try
                    ' A Nothing cell compared late-bound with "" is equal in VB, so blank cells
                    ' count as unassigned too.
                    If (Me.grdStruct.Item(Me.colSAligm.Index, grdStruct.SelectedRows(i).Index).Value = "") Then
                        Dim myStruct As [Structure]
                        ' forceOpenOnLockedLayer is True, so structures on locked layers are still
                        ' opened for write.
                        myStruct = tr.GetObject(Me.grdStruct.Item(Me.colSIDS.Index, grdStruct.SelectedRows(i).Index).Value, OpenMode.ForWrite, False, True)
                        Dim mySelectedAlignment As AlignmentItem
                        Dim mySelectedAlignid As ObjectId
                        mySelectedAlignment = Me.cmbAligment.SelectedItem
                        mySelectedAlignid = mySelectedAlignment.Id
                        myStruct.RefAlignmentId = mySelectedAlignid
                        ' cmbAligment.Text is the AlignmentItem's Name, through its ToString, and
                        ' this is the text that the naming handler matches route rows against.
                        Me.grdStruct.Item(Me.colSAligm.Index, grdStruct.SelectedRows(i).Index).Value = Me.cmbAligment.Text
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Regenerates the naming table for the selected route, but only while tab index 3 is active;
    ''' otherwise only the label changes. New names use the current counter values and advance them,
    ''' so selecting routes in turn numbers them continuously.
    ''' </summary>
    Private Sub cmbAligment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAligment.SelectedIndexChanged
        ' Counter values at entry, kept so that the Catch block can roll the boxes back if naming
        ' fails part way.
        Dim kol, ugol, perekhod As Integer
        kol = txtNKol.Text
        ugol = txtNUgol.Text
        perekhod = txtNPerehod.Text
        lblIndex.Text = $"Начальный индекс: колодец - {kol}, угол - {ugol}, переход - {perekhod}"
        Try
            If TabControl1.SelectedIndex = 3 Then
                Me.grdImya.Rows.Clear()
                For Each myStructRow As DataGridViewRow In Me.grdStruct.Rows
                    If Me.grdStruct.Item(Me.colSAligm.Index, myStructRow.Index).Value = Me.cmbAligment.Text Then
                        ' The values are positional, so their order must match grdImya's column
                        ' order; the angle slot starts at 0 and is filled below.
                        Me.grdImya.Rows.Add(Me.grdStruct.Item(Me.colSIDS.Index, myStructRow.Index).Value, Me.grdStruct.Item(Me.colSPrim.Index, myStructRow.Index).Value, "", Me.grdStruct.Item(Me.colSTip.Index, myStructRow.Index).Value, Me.grdStruct.Item(Me.colSSize.Index, myStructRow.Index).Value, "", Me.grdStruct.Item(Me.colSAligm.Index, myStructRow.Index).Value, Me.grdStruct.Item(Me.colPK.Index, myStructRow.Index).Value, 0, Me.grdStruct.Item(Me.colSX.Index, myStructRow.Index).Value, Me.grdStruct.Item(Me.colSY.Index, myStructRow.Index).Value, Me.grdStruct.Item(Me.colGlubina.Index, myStructRow.Index).Value)
                    End If
                Next
                ' Station order gives the sequence of points along the route, which the angle pass
                ' relies on.
                Me.grdImya.Sort(Me.grdImya.Columns(Me.colNPK.Index), System.ComponentModel.ListSortDirection.Ascending)
                ' A first station other than 0 means no listed structure sits at the route's
                ' start, so a start row is added at the alignment's start point. An empty grid
                ' makes this lookup throw, which lands in the outer Catch and restores the
                ' counters.
                If Me.grdImya.Item(Me.colNPK.Index, 0).Value <> 0 Then
                    Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                        Try
                            Dim mySelectedAlignment As AlignmentItem
                            Dim mySelectedAlignid As ObjectId
                            mySelectedAlignment = Me.cmbAligment.SelectedItem
                            mySelectedAlignid = mySelectedAlignment.Id
                            Dim myAlignment As Alignment = tr.GetObject(mySelectedAlignid, OpenMode.ForRead, False, True)

                            Dim point0 As Point3d = myAlignment.StartPoint

                            ' Cloning row 0 gives a row built from grdImya's own cell templates;
                            ' the route, position, station and angle are then set explicitly.
                            Dim startRow As DataGridViewRow = DirectCast(grdImya.Rows(0).Clone, DataGridViewRow)
                            startRow.Cells(colNAlign.Index).Value = Me.cmbAligment.Text
                            startRow.Cells(colNX.Index).Value = point0.X
                            startRow.Cells(colNY.Index).Value = point0.Y
                            startRow.Cells(colNPK.Index).Value = 0
                            startRow.Cells(colNUgol.Index).Value = 0
                            Dim iname As String, point1 As Point2d
                            point1 = New Point2d(point0.X, point0.Y)
                            iname = ""
                            Dim mydepth As Decimal
                            ' Every listed structure is checked, not just those on this route. The
                            ' start row takes the description and depth of the last structure whose
                            ' plan position equals the start point; with none, the name stays empty
                            ' and the depth 0.
                            For Each myStructRow As DataGridViewRow In Me.grdStruct.Rows
                                Dim myStruct As [Structure] = tr.GetObject(grdStruct.Item(Me.colSIDS.Index, myStructRow.Index).Value, OpenMode.ForRead, False, True)
                                Dim point2 As Point2d
                                point2 = New Point2d(myStruct.Location.X, myStruct.Location.Y)
                                If point1.Equals(point2) Then
                                    Try
                                        ' Rounded to two decimals without digit grouping; if
                                        ' reading or formatting the depth throws, 0 is used.
                                        mydepth = FormatNumber(myStruct.PipeLowestBottomDepth, 2, , , TriState.False)
                                    Catch ex As Exception
                                        mydepth = 0
                                    End Try
                                    iname = myStruct.Description
                                End If
                            Next
                            startRow.Cells(colNImya.Index).Value = iname
                            startRow.Cells(colNDeth.Index).Value = mydepth
                            Me.grdImya.Rows.Insert(0, startRow)
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                        tr.Commit()
                    End Using
                End If
                ' Each row from the second to the second-to-last gets the angle from its previous,
                ' own and next positions, rounded to a whole number. The first and last rows keep
                ' the angle they were given.
                For i As Integer = 1 To grdImya.Rows.Count - 2
                    Me.grdImya.Item(Me.colNUgol.Index, i).Value = Math.Round(CalculateAngle(Me.grdImya.Item(Me.colNX.Index, i - 1).Value, Me.grdImya.Item(Me.colNY.Index, i - 1).Value,
                        Me.grdImya.Item(Me.colNX.Index, i).Value, Me.grdImya.Item(Me.colNY.Index, i).Value,
                        Me.grdImya.Item(Me.colNX.Index, i + 1).Value, Me.grdImya.Item(Me.colNY.Index, i + 1).Value))
                Next
                For index As Integer = 0 To Me.grdImya.Rows.Count - 1
                    ' Classification order matters: a row with a type is always a well, whatever
                    ' its angle. Otherwise a zero angle marks a transition point and any other
                    ' angle a turn.
                    If Me.grdImya.Item(Me.colNTip.Index, index).Value <> "" Then
                        Me.grdImya.Rows(index).DefaultCellStyle.BackColor = Color.LightBlue
                        Me.grdImya.Item(Me.colNForm.Index, index).Value = Me.txtMK1.Text
                        ' Replace here is the VB string function, so "\d" is a literal token in
                        ' the template, not a regex. With template "К\d" and counter "5" the name
                        ' is "К5", and the counter then becomes 6.
                        Me.grdImya.Item(Me.colNewName.Index, index).Value = Replace(Me.grdImya.Item(Me.colNForm.Index, index).Value, "\d", Me.txtNKol.Text)
                        ' String plus 1 is numeric addition under late binding, and writing the
                        ' box raises its TextChanged normalisation.
                        Me.txtNKol.Text = Me.txtNKol.Text + 1
                    ElseIf Me.grdImya.Item(Me.colNUgol.Index, index).Value = 0 Then
                        Me.grdImya.Rows(index).DefaultCellStyle.BackColor = Color.Yellow
                        Me.grdImya.Item(Me.colNForm.Index, index).Value = Me.txtMPoint1.Text
                        Me.grdImya.Item(Me.colNewName.Index, index).Value = Replace(Me.grdImya.Item(Me.colNForm.Index, index).Value, "\d", Me.txtNPerehod.Text)
                        Me.txtNPerehod.Text = Me.txtNPerehod.Text + 1
                    Else
                        Me.grdImya.Rows(index).DefaultCellStyle.BackColor = Color.LightGreen
                        Me.grdImya.Item(Me.colNForm.Index, index).Value = Me.txtMUgol1.Text
                        Me.grdImya.Item(Me.colNewName.Index, index).Value = Replace(Me.grdImya.Item(Me.colNForm.Index, index).Value, "\d", Me.txtNUgol.Text)
                        ' Turn templates may also hold "\@" for the angle itself: "\d/\@" with
                        ' counter 3 and angle 45 gives "3/45".
                        Me.grdImya.Item(Me.colNewName.Index, index).Value = Replace(Me.grdImya.Item(Me.colNewName.Index, index).Value, "\@", Me.grdImya.Item(Me.colNUgol.Index, index).Value)
                        Me.txtNUgol.Text = Me.txtNUgol.Text + 1
                    End If
                Next
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
            ' Restoring the counters keeps a failed run from consuming numbers.
            Me.txtNKol.Text = kol
            Me.txtNUgol.Text = ugol
            Me.txtNPerehod.Text = perekhod
        End Try
    End Sub
    ''' <summary>
    ''' Val keeps only the leading number, so "12a" becomes "12" and an empty box becomes "0". This
    ''' keeps the Integer conversions and the "+ 1" steps in the naming handler from failing on
    ''' text.
    ''' </summary>
    Private Sub txtNKol_TextChanged(sender As Object, e As EventArgs) Handles txtNKol.TextChanged
        Me.txtNKol.Text = Val(Me.txtNKol.Text)
    End Sub
    Private Sub txtNUgol_TextChanged(sender As Object, e As EventArgs) Handles txtNUgol.TextChanged
        Me.txtNUgol.Text = Val(Me.txtNUgol.Text)
    End Sub
    Private Sub txtNPerehod_TextChanged(sender As Object, e As EventArgs) Handles txtNPerehod.TextChanged
        Me.txtNPerehod.Text = Val(Me.txtNPerehod.Text)
    End Sub
    ''' <summary>
    ''' Writes each grdImya row's new name into the Description of the structure whose id it holds;
    ''' rows with no id are skipped. The button stays disabled during the run because DoEvents lets
    ''' the form handle clicks while the loop runs. One transaction covers all rows, committed at
    ''' the end.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnRename.Click
        Me.btnRename.Enabled = False
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using docLock = doc.LockDocument(),
              tr As Transaction = db.TransactionManager.StartTransaction
            Me.tsProgress.Visible = True
            ' One progress step per grid row, including skipped rows, so the bar ends exactly at
            ' Maximum.
            Me.tsProgress.Maximum = Me.grdImya.Rows.Count
            Me.tsProgress.Value = 0
            For i As Integer = 0 To Me.grdImya.Rows.Count - 1
                If Not IsNothing(Me.grdImya.Item(Me.colNID.Index, i).Value) Then
                    Try
                        Dim myStruct As [Structure]
                        myStruct = tr.GetObject(Me.grdImya.Item(Me.colNID.Index, i).Value, OpenMode.ForWrite, False, True)
                        myStruct.Description = Me.grdImya.Item(Me.colNewName.Index, i).Value
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                End If
                Me.tsProgress.Value = i + 1
                System.Windows.Forms.Application.DoEvents()
            Next
            tr.Commit()
            Me.tsProgress.Visible = False
        End Using
        Me.btnRename.Enabled = True
    End Sub
    Private Sub ToolStripButton1_Click_1(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        MoveRow(-1)
    End Sub
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        MoveRow(1)
    End Sub
    ''' <summary>
    ''' Moves the first selected grdAlign row one place up for -1 or down for 1, refusing moves past
    ''' either end. The row object is removed and reinserted, so its cell values travel with it.
    ''' This manual order is the order the CSV export follows.
    ''' </summary>
    Private Sub MoveRow(direction As Integer)
        ' Проверяем, выбрана ли строка
        If grdAlign.SelectedRows.Count = 0 Then
            MsgBox("Пожалуйста, выберите строку для перемещения.")
            Return
        End If

        ' Получаем индекс выбранной строки
        Dim selectedIndex As Integer = grdAlign.SelectedRows(0).Index

        ' Определяем новый индекс для перемещения строки
        Dim newIndex As Integer = selectedIndex + direction

        ' Проверяем, не превышает ли новый индекс диапазон строк в DataGridView
        If newIndex < 0 Or newIndex >= grdAlign.Rows.Count Then
            MsgBox("Невозможно переместить строку дальше.")
            Return
        End If

        ' Сохраняем данные выбранной строки
        Dim selectedRow As DataGridViewRow = grdAlign.Rows(selectedIndex)

        ' Удаляем выбранную строку из её текущей позиции
        grdAlign.Rows.RemoveAt(selectedIndex)

        ' Вставляем выбранную строку в новую позицию
        grdAlign.Rows.Insert(newIndex, selectedRow)

        ' Устанавливаем фокус на перемещенную строку
        grdAlign.Rows(newIndex).Selected = True
    End Sub

    ''' <summary>
    ''' Builds a sort key in colNAS from each route name and sorts grdAlign by it. The key is the
    ''' name's first run of digits, or "0" when there is none. It is zero-padded to the longest key
    ''' and prefixed with the name's first character when that is not a digit. For "Т5", "Т12" and
    ''' "К3" the digits give "05", "12" and "03", and the keys become "Т05", "Т12" and "К03". The
    ''' sort then runs К03, Т05, Т12, so text order matches numeric order within each prefix.
    ''' </summary>
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        Dim MAX As Integer = 0
        For i As Integer = 0 To grdAlign.RowCount - 1
            Dim matches = From M As Match In Regex.Matches(grdAlign.Item(colTrassa.Index, i).Value, "\d+")
                          Select M.Groups(0).Value
            Dim numbers As String() = matches.ToArray
            Try
                ' With no digits the array is empty, and indexing it throws, which is what selects
                ' the "0" key.
                grdAlign.Item(colNAS.Index, i).Value = numbers(0)
            Catch ex As System.Exception
                grdAlign.Item(colNAS.Index, i).Value = "0"
            End Try
            If Len(grdAlign.Item(colNAS.Index, i).Value) > MAX Then
                MAX = Len(grdAlign.Item(colNAS.Index, i).Value)
            End If
        Next
        For i As Integer = 0 To grdAlign.RowCount - 1
            ' Padding must finish before any prefix is added, since the prefix would change the
            ' length being compared with MAX.
            Do While MAX <> Len(grdAlign.Item(colNAS.Index, i).Value)
                grdAlign.Item(colNAS.Index, i).Value = 0 & grdAlign.Item(colNAS.Index, i).Value
            Loop
            ' An empty name keeps its bare padded key and no prefix.
            If Len(grdAlign.Item(colTrassa.Index, i).Value) = 0 Then
                Continue For
            End If
            If Not IsNumeric(Mid(grdAlign.Item(colTrassa.Index, i).Value, 1, 1)) Then
                grdAlign.Item(colNAS.Index, i).Value = Mid(grdAlign.Item(colTrassa.Index, i).Value, 1, 1) & grdAlign.Item(colNAS.Index, i).Value
            End If

        Next
        grdAlign.Sort(grdAlign.Columns(Me.colNAS.Index), System.ComponentModel.ListSortDirection.Ascending)

    End Sub

    ''' <summary>
    ''' Writes one CSV block per ticked grdAlign row: a header line with the route name, then one
    ''' line per grdImya row, then a closing line and a blank line. Each data line holds name,
    ''' station, diameter and depth, with the depth written twice. The file is overwritten, not
    ''' appended to.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        Dim saveFileDialog As New SaveFileDialog()
        Dim allText As String = ""
        Dim selectedIndex As Integer = 0
        ' Установка фильтра файлов, чтобы пользователь мог выбрать только файлы с расширением .csv
        saveFileDialog.Filter = "Для землянки|*.csv"
        ' Показать диалоговое окно выбора файла
        If saveFileDialog.ShowDialog(Me) = DialogResult.OK Then
            ' A box ticked last is still in edit mode, as the toolbar button takes no focus.
            Me.grdAlign.EndEdit()
            For i As Integer = 0 To Me.grdAlign.Rows.Count - 1
                'если трасса выбрана для печати
                If Me.grdAlign.Rows(i).Cells(0).Value = True Then
                    'записываем название трассы
                    selectedIndex = cmbAligment.FindStringExact(Me.grdAlign.Rows(i).Cells(2).Value)
                    ' Selecting the route in the combo runs the naming handler, which rebuilds
                    ' grdImya only when tab 3 is active and advances the counters. Setting an
                    ' index that is already selected raises no change event, so the grid is then
                    ' left as it is. A name not found gives -1 and clears the selection.
                    Me.cmbAligment.SelectedIndex = selectedIndex
                    If allText = "" Then
                        allText = "Участок " & Me.grdAlign.Rows(i).Cells(2).Value
                    Else
                        allText = allText & vbNewLine & "Участок " & Me.grdAlign.Rows(i).Cells(2).Value
                    End If
                    For j As Integer = 0 To Me.grdImya.Rows.Count - 1
                        allText = allText & vbNewLine & Me.grdImya.Item(Me.colNImya.Index, j).Value & ";" & Me.grdImya.Item(Me.colNPK.Index, j).Value & ";" & Me.grdImya.Item(Me.colNDiam.Index, j).Value & ";" & Me.grdImya.Item(Me.colNDeth.Index, j).Value & ";" & Me.grdImya.Item(Me.colNDeth.Index, j).Value
                    Next
                    allText = allText & vbNewLine & "Итого по участку"
                    allText = allText & vbNewLine
                End If
            Next
            My.Computer.FileSystem.WriteAllText(saveFileDialog.FileName, allText, False)
        End If
    End Sub
    ''' <summary>
    ''' Combo item pairing a display name with an ObjectId; ToString returns Name, which the grids
    ''' compare and store as the route name. CivilItem below has the same shape.
    ''' </summary>
    Public Class AlignmentItem
        Public Property Name As String
        Public Property Id As ObjectId
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class
    Public Class CivilItem
        Public Property Name As String
        Public Property Id As ObjectId
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class
    ''' <summary>
    ''' Copies each selected structure's Description into its Name and into the grid's name column.
    ''' Like the other batch actions, one failing row only shows its message, and the single commit
    ''' saves the rest.
    ''' </summary>
    Private Sub tsDescrToName_Click(sender As Object, e As EventArgs) Handles tsDescrToName.Click
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using docLock = doc.LockDocument(),
              tr As Transaction = db.TransactionManager.StartTransaction
            For i As Integer = 0 To Me.grdStruct.SelectedRows.Count - 1
                Try
                    Dim myStruct As [Structure]
                    myStruct = tr.GetObject(Me.grdStruct.Item(Me.colSIDS.Index, grdStruct.SelectedRows(i).Index).Value, OpenMode.ForWrite, False, True)
                    myStruct.Name = myStruct.Description
                    Me.grdStruct.Item(Me.colSName.Index, grdStruct.SelectedRows(i).Index).Value = myStruct.Description
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next
            tr.Commit()
        End Using
    End Sub
End Class
