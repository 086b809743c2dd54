' Provides the menu and key handlers behind the pipe-network form's structure grid (grdStruct),
' pipe grid (grdPipe) and combo boxes, each working on the active drawing. Most handlers follow
' one pattern: check that a combo has a selection, lock the document, start a transaction, read
' ObjectIds from the grid's hidden id column, open each entity for write, change it, mirror the
' change into the grid, and commit once at the end. A failure on one row shows a message and the
' loop goes on, so the single commit still keeps the rows that succeeded. The delete handlers
' rebuild their combo after erasing, and the surface combo stays index-aligned with the surfCol
' array. One handler exports structure data to a text file, and another gives the pipe grid
' spreadsheet-style copy and paste.
Imports System.Linq
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices

Partial Public Class F_Pipe
    Inherits System.Windows.Forms.Form

    Private Sub ПереименоватьКолодецToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ПереименоватьКолодецToolStripMenuItem.Click
        ' Repeats pick, rename, commit until the entity prompt is cancelled or fails, so several
        ' structures can be renamed in one go.
        Do
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim peo = New PromptEntityOptions(vbLf & "Выберите колодец")
            peo.SetRejectMessage(vbLf & "Должен быть колодец")
            ' The second argument True also accepts classes derived from Structure.
            peo.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.Structure), True)
            Dim per = ed.GetEntity(peo)
            If per.Status <> PromptStatus.OK Then Return
            Dim structureId As ObjectId = per.ObjectId

            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                ' The fourth argument True opens the structure even on a locked layer. It is
                ' opened for read only, so the old description can be shown before any change.
                Dim K As [Structure] = DirectCast(trans.GetObject(structureId, OpenMode.ForRead, False, True), [Structure])
                Dim str As String = InputBox("Укажите новое имя '" & K.Description & "'", "Переименовать колодец", K.Description)
                ' InputBox returns an empty string on Cancel as well as on an empty answer.
                ' Jumping to the commit leaves the description unchanged, and the outer loop asks
                ' for the next structure.
                If str = "" Then GoTo 10
                ' The write open lasts only for the assignment, then the object goes back to read.
                K.UpgradeOpen()
                K.Description = str
                K.DowngradeOpen()
                ' Finds the grid row whose id cell holds this structure and updates its
                ' description cell. The first match ends the search, and a structure with no row
                ' changes nothing in the grid.
                For K2 As Integer = 0 To grdStruct.RowCount - 1
                    If K.ObjectId = CType(grdStruct(colSIDS.Index, K2).Value, ObjectId) Then
                        grdStruct(colSPrim.Index, K2).Value = str
                        Exit For
                    End If
                Next
10:             trans.Commit()
            End Using
        Loop
    End Sub

    Private Sub НазначитьТрассуToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles НазначитьТрассуToolStripMenuItem.Click
        ' SelectedIndex -1 means no alignment is chosen. Without this check, the cast of
        ' SelectedItem below would have nothing to read.
        If cmbAligment.SelectedIndex = -1 Then
            MsgBox("Укажите трассу")
            Exit Sub
        End If
        Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
              trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            ' Works on the selected rows in SelectedRows order, whatever their position in the
            ' grid. Each row's hidden id cell supplies the structure to change.
            For k As Integer = 0 To grdStruct.SelectedRows.Count - 1
                Try
                    Dim conStruct As [Structure] = DirectCast(trans.GetObject(grdStruct(colSIDS.Index, grdStruct.SelectedRows(k).Index).Value, OpenMode.ForWrite, False, True), [Structure])
                    ' The combo items are AlignmentItem objects. Their Id is the alignment's
                    ' ObjectId, and the combo text is copied to the grid.
                    conStruct.RefAlignmentId = CType(cmbAligment.SelectedItem, AlignmentItem).Id
                    grdStruct(colSAligm.Index, grdStruct.SelectedRows(k).Index).Value = cmbAligment.Text
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next
            trans.Commit()
        End Using
    End Sub

    Private Sub НазначитьТрассуToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles НазначитьТрассуToolStripMenuItem1.Click
        If cmbAligment.SelectedIndex = -1 Then
            MsgBox("Укажите трассу")
            Exit Sub
        End If
        Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
              trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            ' Same flow as the structure version, but on pipe rows, using the pipe id column and
            ' the pipe alignment column.
            For k As Integer = 0 To grdPipe.SelectedRows.Count - 1
                Try
                    Dim conPipe As Pipe = DirectCast(trans.GetObject(grdPipe(colPIds.Index, grdPipe.SelectedRows(k).Index).Value, OpenMode.ForWrite, False, True), Pipe)
                    conPipe.RefAlignmentId = CType(cmbAligment.SelectedItem, AlignmentItem).Id
                    grdPipe(colPAligm.Index, grdPipe.SelectedRows(k).Index).Value = cmbAligment.Text
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next
            trans.Commit()
        End Using
    End Sub

    Private Sub СортироватьИменаКолодцевToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles СортироватьИменаКолодцевToolStripMenuItem.Click
        ' max ends up as the length of the longest number key, and all keys are left-padded to it
        ' so that text sorting gives numeric order.
        Dim max As Integer = 0
        For i As Integer = 0 To grdStruct.RowCount - 1
            ' Collects every run of digits in the description. Only the first run is used as the
            ' key.
            Dim as1() As String = (From M As Match In Regex.Matches(CStr(grdStruct(colSPrim.Index, i).Value), "\d+") Select M.Groups(0).Value).ToArray
            Try
                grdStruct(colSSort.Index, i).Value = as1(0)
            Catch ex As Exception
                grdStruct(colSSort.Index, i).Value = "0"
            End Try
            If Len(grdStruct(colSSort.Index, i).Value) > max Then max = Len(grdStruct(colSSort.Index, i).Value)
        Next

        For i As Integer = 0 To grdStruct.RowCount - 1
            ' Prepends the character "0" until the length matches. Example: keys "12" and "3" give
            ' max 2, so "3" becomes "03".
            Do Until max = Len(grdStruct(colSSort.Index, i).Value)
                grdStruct(colSSort.Index, i).Value = 0 & grdStruct(colSSort.Index, i).Value
            Loop
            ' Rows with an empty description keep only the padded number as their key.
            If Len(grdStruct(colSPrim.Index, i).Value) = 0 Then Continue For
            ' A description that starts with a non-digit has that first character put before the
            ' key. For example, "K12" and "K3" become "K12" and "K03", and these sort as K03, K12.
            If Not IsNumeric(Mid(CStr(grdStruct(colSPrim.Index, i).Value), 1, 1)) Then
                grdStruct(colSSort.Index, i).Value = Mid(CStr(grdStruct(colSPrim.Index, i).Value), 1, 1) & grdStruct(colSSort.Index, i).Value
            End If
        Next
        ' Sorts the rows by the built key column in ascending text order.
        grdStruct.Sort(colSSort, System.ComponentModel.ListSortDirection.Ascending)
    End Sub

    Private Sub ПоменятьСтильToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ПоменятьСтильToolStripMenuItem.Click
        If cmbPstyle.SelectedIndex = -1 Then
            MsgBox("Необходимо указать стиль трубы")
            Return
        End If
        Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
              trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            For k As Integer = 0 To grdPipe.SelectedRows.Count - 1
                Try
                    Dim conPipe As Pipe = DirectCast(trans.GetObject(grdPipe(colPIds.Index, grdPipe.SelectedRows(k).Index).Value, OpenMode.ForWrite, False, True), Pipe)
                    ' The style ObjectId comes from the CivilItem chosen in the pipe style combo.
                    ' It is read again for every row.
                    Dim styleId As ObjectId = DirectCast(cmbPstyle.SelectedItem, CivilItem).Id
                    conPipe.StyleId = styleId
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next
            trans.Commit()
        End Using
    End Sub

    Private Sub ПоменятьСтильКолодцаToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ПоменятьСтильКолодцаToolStripMenuItem.Click
        If cmbSstyle.SelectedIndex = -1 Then
            MsgBox("Необходимо указать стиль колодца")
            Return
        End If
        Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
              trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            For k As Integer = 0 To grdStruct.SelectedRows.Count - 1
                Try
                    Dim conStruct As [Structure] = DirectCast(trans.GetObject(grdStruct(colSIDS.Index, grdStruct.SelectedRows(k).Index).Value, OpenMode.ForWrite, False, True), [Structure])
                    ' Unlike the pipe style handler, this one also writes the style name into the
                    ' grid's style column.
                    Dim styleId As ObjectId = DirectCast(cmbSstyle.SelectedItem, CivilItem).Id
                    conStruct.StyleId = styleId
                    grdStruct(colSStyle.Index, grdStruct.SelectedRows(k).Index).Value = cmbSstyle.Text
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next
            trans.Commit()
        End Using
    End Sub

    Private Sub УдалитьСетьToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles УдалитьСетьToolStripMenuItem.Click
        If cmbNetwork.SelectedIndex = -1 Then
            MsgBox("Укажите сеть")
            Exit Sub
        End If
        Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
              trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            Dim oCivdoc As CivilDocument = CivilApplication.ActiveDocument
            ' Picks the network by combo index, so the combo must list the networks in the same
            ' order that GetPipeNetworkIds returns them.
            Dim networkCol As ObjectIdCollection = oCivdoc.GetPipeNetworkIds()
            Dim oId As ObjectId = networkCol.Item(cmbNetwork.SelectedIndex)
            Dim oNetwork As Network = TryCast(trans.GetObject(oId, OpenMode.ForWrite), Network)
            ' The outer transaction must have the network open to read its name for the
            ' confirmation prompt.
            Dim Res As MsgBoxResult = MsgBox("Удалить сеть " & oNetwork.Name, vbYesNo + vbQuestion, "Удаление")
            ' If the user declines, control jumps to the commit. Nothing was changed, so the
            ' commit leaves the drawing as it was.
            If Res <> MsgBoxResult.Yes Then GoTo 10
            oNetwork.Erase()
            ' Clears the combo and refills it from the networks the Civil document reports after
            ' the erase.
            cmbNetwork.Items.Clear()
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            ' A second transaction only reads the names. It ends without a commit, which is enough
            ' for reads.
            Using trans2 As Transaction = db.TransactionManager.StartTransaction()
                Dim oCivdoc2 As CivilDocument = CivilApplication.ActiveDocument
                For Each oId2 As ObjectId In oCivdoc2.GetPipeNetworkIds
                    Dim network2 As Network = DirectCast(trans2.GetObject(oId2, OpenMode.ForRead), Network)
                    cmbNetwork.Items.Add(network2.Name)
                Next
            End Using

10:         trans.Commit()
        End Using
    End Sub

    Private Sub УдалитьПоверхностьToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles УдалитьПоверхностьToolStripMenuItem.Click
        If cmbSurfase.SelectedIndex = -1 Then
            MsgBox("Укажите поверхность")
            Exit Sub
        End If
        Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
              trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            Dim oCivdoc As CivilDocument = CivilApplication.ActiveDocument
            ' surfCol maps each combo index to a surface ObjectId, so the two must stay in step.
            Dim oSurface As Autodesk.Civil.DatabaseServices.Surface = TryCast(trans.GetObject(surfCol(cmbSurfase.SelectedIndex), OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Surface)
            Dim Res As MsgBoxResult = MsgBox("Удалить поверхность " & oSurface.Name, vbYesNo + vbQuestion, "Удаление")
            If Res <> MsgBoxResult.Yes Then GoTo 10
            oSurface.Erase()
            cmbSurfase.Items.Clear()
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using trans2 As Transaction = db.TransactionManager.StartTransaction()
                Dim oCivdoc2 As CivilDocument = CivilApplication.ActiveDocument
                ' The array is resized to the surface count before refilling. Each name added to
                ' the combo stores its id at the same index, which keeps index i of the combo
                ' pointing to surfCol(i).
                ReDim surfCol(oCivdoc2.GetSurfaceIds.Count - 1)
                For Each oId2 As ObjectId In oCivdoc2.GetSurfaceIds
                    Dim surface2 As Autodesk.Civil.DatabaseServices.Surface = DirectCast(trans2.GetObject(oId2, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                    cmbSurfase.Items.Add(surface2.Name)
                    surfCol(cmbSurfase.Items.Count - 1) = surface2.ObjectId
                Next
            End Using

10:         trans.Commit()
        End Using
    End Sub

    Private Sub ОтправитьВВыборкуЖбЭлементовToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ОтправитьВВыборкуЖбЭлементовToolStripMenuItem.Click
        ' St collects one line per exported structure, separated by CRLF, with the fields of each
        ' line separated by semicolons.
        Dim St As String = ""
        Dim dia As Integer
        ' Only reads entities, so no document lock is taken here.
        Using trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            For i As Integer = 0 To grdStruct.Rows.Count - 1
                Try
                    Dim K As [Structure] = DirectCast(trans.GetObject(grdStruct(colSIDS.Index, grdStruct.Rows(i).Index).Value, OpenMode.ForRead, False, True), [Structure])
                    ' Structures whose style name is "Угол" are left out of the export.
                    If K.StyleName <> "Угол" Then
                        ' A structure with no connected pipes throws here, before any of its
                        ' fields are added. The error is shown and that structure is skipped.
                        dia = CInt(PipeDiametr(K.ConnectedPipe(0)))
                        'Name Desc
                        If St <> "" Then St = St & vbCrLf
                        ' The second field is written empty.
                        St = St & K.Description & ";"
                        St = St & ";"  'id
                        ' Fills four diameter slots. Slot i holds pipe i's diameter while i is
                        ' below ConnectedPipesCount-1, and dia moves on to pipe i+1. With three
                        ' pipes, slots 0 and 1 get pipes 0 and 1, slots 2 and 3 stay empty, and
                        ' dia ends as pipe 2's diameter.
                        For i2 As Integer = 0 To 3
                            If i2 < K.ConnectedPipesCount - 1 Then
                                St = St & PipeDiametr(K.ConnectedPipe(i2)) & ";" 'dia
                                dia = CInt(PipeDiametr(K.ConnectedPipe(i2 + 1)))
                            Else
                                St = St & ";" 'dia
                            End If
                        Next
                        ' The field after the slots holds the last connected pipe's diameter. With
                        ' a single pipe, that is the first pipe's diameter, taken before the loop.
                        St = St & dia & ";" 'dia
                        ' Depth is multiplied by 1000 and converted with CInt, which rounds halves
                        ' to even, so 1.2345 becomes 1234 and 1.2355 becomes 1236.
                        St = St & CInt(K.PipeLowestBottomDepth * 1000) & ";"
                        St = St & "9 баллов" & ";"
                        'ПроницД
                        St = St & "False"
                        ' Writes eight empty fields. The names in the comment describe their
                        ' places in the line.
                        For i2 As Integer = 0 To 7 '"", "", "Авт/Копия", "Справка", "", "", "", ""
                            St = St & ";"
                        Next
                        'ВнутДиам
                        St = St & K.InnerDiameterOrWidth * 1000 & ";"
                        ' Writes thirteen empty fields after the inner size, which is multiplied
                        ' by 1000 in the same way as the depth.
                        For i2 As Integer = 0 To 12 '"", "", "Окраска", "Лоток", "Усети", "Разрезка.колец", "ПР-а обмаз", "Рис.раскладки", "Верхнее стр.", "Номер_Версии", "НеВключ.МКЭ", "Расчет_МКЭ0", "ПрименР-чет"
                            St = St & ";"
                        Next
                    End If
                Catch ex As Exception
                    ' An error on one structure shows a message and the loop moves on. Text
                    ' already added for that structure stays in St.
                    MsgBox(ex.Message)
                End Try
            Next
            ' With append set to False, the file is replaced with all the text built.
            My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\CData_Kolodec.vvk", St, False)
            ' The message gives the full path of the file just written in the user's Documents
            ' folder.
            MsgBox("Файл сохранён - " & My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\CData_Kolodec.vvk")
            trans.Commit()
        End Using
    End Sub

    Private Sub НазначитьИменаКолодцевToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles НазначитьИменаКолодцевToolStripMenuItem.Click
        ' An empty answer or Cancel shows a message and leaves through label 10 without touching
        ' the drawing.
        Dim s As String = InputBox("Укажите новое описание колодца", "Описание колодца")
        If Len(s) = 0 Then
            MsgBox("Нет данных")
            GoTo 10
        End If
        ' a is the running number. It grows only after a row has been renamed, so a row that fails
        ' does not use up a number.
        Dim a As Integer = 1
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Using docLock = doc.LockDocument(),
              trans As Transaction = doc.Database.TransactionManager.StartTransaction()
            ' Walks every row in grid order but renames only the selected ones. The numbering
            ' follows the rows' display order, not the order they were selected in. Example:
            ' prefix "K" on three selected rows gives K1, K2, K3 from top to bottom.
            For i As Integer = 0 To grdStruct.Rows.Count - 1
                Try
                    Dim row As DataGridViewRow = grdStruct.Rows(i)  'Выделенная строка грида
                    If (row.Selected) Then
                        Dim structureId As ObjectId = row.Cells(colSIDS.Index).Value
                        Dim K As [Structure] = DirectCast(trans.GetObject(structureId, OpenMode.ForWrite, False, True), [Structure])
                        ' The grid cell and the structure's description get the same text.
                        row.Cells(colSPrim.Index).Value = s & CStr(a)
                        K.Description = s & CStr(a)
                        a += 1
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next
            trans.Commit()
        End Using
10:
    End Sub

    Private Sub grdPipe_KeyDown(sender As Object, e As KeyEventArgs) Handles grdPipe.KeyDown
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.C
                    ' Copies the selected cells in the grid's own clipboard format, which
                    ' spreadsheets can paste.
                    Clipboard.SetDataObject(grdPipe.GetClipboardContent())
                    e.Handled = True
                Case Keys.V
                    Dim start As String = Clipboard.GetText()
                    Dim sColumn As Integer = grdPipe.CurrentCell.ColumnIndex
                    Dim cRow As Integer = grdPipe.CurrentCell.RowIndex
                    Dim cColumn As Integer = grdPipe.Columns.Count
                    Dim cRow1 As Integer = grdPipe.Rows.Count
                    ' Ends any open cell edit first, so the pasted values are not overwritten by
                    ' the edit being committed.
                    grdPipe.EndEdit()
                    ' Clipboard lines are split on CRLF and cells on tabs. Pasting starts at the
                    ' current cell. A spreadsheet's trailing line break ends the last row.
                    If start.EndsWith(vbCrLf) Then start = start.Substring(0, start.Length - 2)
                    ' Each clipboard line fills one grid row, starting at the current cell's
                    ' column. Only grid cells are written, and nothing is sent to the drawing.
                    For Each sRow In start.Split(New String() {vbCrLf}, StringSplitOptions.None)
                        Dim rColumn As Integer = sColumn
                        For Each sCellValue In sRow.Split(vbTab)
                            ' Cells past the grid's last column are dropped. Example: pasting
                            ' "a<tab>b" into the last column writes only "a".
                            If rColumn < cColumn Then
                                grdPipe.Item(rColumn, cRow).Value = sCellValue
                            Else
                                Exit For
                            End If
                            rColumn += 1
                        Next
                        cRow += 1
                        ' Stops once the grid's last row has been filled, so any extra clipboard
                        ' lines are ignored.
                        If cRow >= cRow1 Then
                            Exit For
                        End If
                    Next
                    e.Handled = True
            End Select
        End If
    End Sub
End Class
