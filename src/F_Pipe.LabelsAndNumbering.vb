' Lets a user edit and number the descriptions of Civil 3D structures from a form, and list or
' select pipe and structure labels in the active drawing. grdStruct rows hold a structure's
' ObjectId in colSIDS and its description in colSPrim. Edits, pastes and menu commands write the
' description back to the drawing inside a locked document and a transaction. grdLabel rows hold
' label ObjectIds in colIDL, which the selection commands hand to the editor as the implied
' (pickfirst) selection. Each rename button builds a name from a chosen mask and a counter, then
' AutoName prompts for a structure, writes the name and advances the counter.
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager

Partial Public Class F_Pipe
    Inherits Form

#Region "Таб Структуры"
    ''' <summary>
    ''' Ctrl+C copies the selected cells. Ctrl+V pastes tab/CRLF text starting at the current cell,
    ''' and other keys pass through untouched.
    ''' </summary>
    Private Sub grdStruct_KeyDown(sender As Object, e As KeyEventArgs) Handles grdStruct.KeyDown
        If e.Control = True Then
            Select Case e.KeyCode
                Case Keys.C
                    Clipboard.SetDataObject(grdStruct.GetClipboardContent())
                    e.Handled = True

                ' Paste fills cells to the right and downward. Cells past the last column are
                ' dropped, and lines past the last row are ignored. Example:
                ' "a<TAB>b<CRLF>c<TAB>d" at cell (1,0) puts a,b into row 0 and c,d into row 1,
                ' columns 1 and 2.
                Case Keys.V
                    Dim s As String = Clipboard.GetText
                    Dim c0 As Integer = grdStruct.CurrentCell.ColumnIndex
                    Dim r0 As Integer = grdStruct.CurrentCell.RowIndex

                    Dim cMax As Integer = grdStruct.Columns.Count
                    Dim rMax As Integer = grdStruct.Rows.Count

                    ' End editing that replaced cell, if any.
                    grdStruct.EndEdit()
                    ' Rows are split on CRLF and cells on tab, the layout GetClipboardContent
                    ' produces. A spreadsheet's trailing line break ends the last row.
                    If s.EndsWith(vbCrLf) Then s = s.Substring(0, s.Length - 2)
                    ' Splitting uses the whole CRLF string, so a bare LF inside a line stays part
                    ' of that cell's text.
                    Dim ss() As String = s.Split(New String() {vbCrLf}, StringSplitOptions.None)
                    For Each ss01 As String In ss
                        Dim c As Integer = c0
                        Dim ss02() As String = ss01.Split(vbTab)
                        For Each ss1 As String In ss02
                            If c >= cMax Then Exit For
                            grdStruct(c, r0).Value = ss1
                            'ПОРЯДОВЫЙ НОМЕР
                            If c = colSPrim.Index Then
                                Using docLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument(),
                                      trns As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                                    Try
                                        ' The last GetObject argument opens the structure even
                                        ' when its layer is locked. A failure is reported and the
                                        ' paste continues with the next cell.
                                        Dim fStruct As [Structure] = trns.GetObject(CType(grdStruct(colSIDS.Index, r0).Value, ObjectId), OpenMode.ForWrite, False, True)
                                        fStruct.Description = grdStruct(colSPrim.Index, r0).Value
                                    Catch ex As Exception
                                        MsgBox(ex.Message)
                                    End Try
                                    ' Commit runs even after a caught exception, which only ends
                                    ' the transaction because nothing was changed.
                                    trns.Commit()
                                End Using
                            End If
                            c += 1
                        Next
                        r0 += 1
                        If r0 >= rMax Then Exit For
                    Next
                    e.Handled = True
            End Select
        End If

    End Sub
    ''' <summary>
    ''' After an edit in the description column, the new text is copied to the drawing object for
    ''' the current row. Other columns are not written back.
    ''' </summary>
    Private Sub grdStruct_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grdStruct.CellEndEdit
        If grdStruct.CurrentCell.ColumnIndex = colSPrim.Index Then
            Using docLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  trns As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Try
                    Dim fStruct As [Structure] = trns.GetObject(CType(grdStruct(colSIDS.Index, grdStruct.CurrentCell.RowIndex).Value, ObjectId), OpenMode.ForWrite, False, True)
                    fStruct.Description = grdStruct(colSPrim.Index, grdStruct.CurrentCell.RowIndex).Value
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                trns.Commit()
            End Using
        End If

    End Sub

#End Region
#Region "Таб Метки"
    ''' <summary>
    ''' Shared by three buttons, which all behave the same way. The grid is rebuilt from the user's
    ''' drawing selection, and then every listed label is selected in the drawing.
    ''' </summary>
    Private Sub StructL_Click(sender As Object, e As EventArgs) Handles cLabel.Click, StructL.Click, PipeL.Click
        grdLabel.Rows.Clear()

        ' Запрос на выбор объектов колодец
        Dim curDoc = Application.DocumentManager.MdiActiveDocument
        If curDoc Is Nothing Then Return
        Dim ed = curDoc.Editor

        ' Cancelling the selection leaves the grid empty and changes no selection.
        Dim selection As PromptSelectionResult = ed.GetSelection()
        If selection.Status = PromptStatus.OK Then
            Dim objSSet = selection.Value
            Dim objIds() = objSSet.GetObjectIds()
            Dim p As Integer = 0
            Do Until p = objIds.Length
                Dim ob As ObjectId = objIds(p)
                ' Each selected object is read in its own short transaction, which is committed
                ' only to close it.
                Using tr = curDoc.TransactionManager.StartTransaction()
                    Dim calcObject = tr.GetObject(ob, OpenMode.ForRead, False, True)

                    If calcObject IsNot Nothing Then

                        If TypeOf calcObject Is Pipe Then
                            Dim pipe1 As Pipe = calcObject
                            ' A pipe or structure adds one row per attached label, tagged with the
                            ' owner's description. The row columns are label id, text, style name
                            ' and start point.
                            Dim objCollection As ObjectIdCollection = pipe1.GetPipeLabelIds()

                            For Each labelId As ObjectId In objCollection

                                Dim labelPipe As Label = CType(tr.GetObject(labelId, OpenMode.ForRead), Label)
                                grdLabel.Rows.Add(labelId, pipe1.Description, labelPipe.StyleName, labelPipe.StartPoint)

                            Next


                        ElseIf TypeOf calcObject Is [Structure] Then

                            Dim structure1 As [Structure] = calcObject
                            Dim objCollection As ObjectIdCollection = structure1.GetLabelIds()

                            For Each labelId As ObjectId In objCollection

                                Dim labelStruct As Label = CType(tr.GetObject(labelId, OpenMode.ForRead), Label)
                                grdLabel.Rows.Add(labelId, structure1.Description, labelStruct.StyleName, labelStruct.StartPoint)

                            Next

                        ElseIf TypeOf calcObject Is Label Then
                            Dim labelStruct As Label = CType(tr.GetObject(ob, OpenMode.ForRead), Label)
                            grdLabel.Rows.Add(ob, "Метка", labelStruct.StyleName, labelStruct.StartPoint)

                        Else

                        End If

                    Else

                    End If

                    tr.Commit()
                End Using
                p += 1
            Loop

            ' The ids are read back from the grid rather than collected in the loop, so the
            ' selection holds exactly the listed labels.
            If grdLabel.Rows.Count > 0 Then
                Dim maxx As Integer = grdLabel.Rows.Count - 1
                Dim objid0(maxx) As ObjectId
                For cx As Integer = 0 To maxx
                    objid0(cx) = CType(grdLabel(colIDL.Index, cx).Value, ObjectId)
                Next
                ed.SetImpliedSelection(objid0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Selects in the drawing every listed label whose colNameL cell equals the one in the current
    ''' row.
    ''' </summary>
    Private Sub ВыбратьАналогToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ВыбратьАналогToolStripMenuItem.Click
        Dim curDoc = Application.DocumentManager.MdiActiveDocument
        If curDoc Is Nothing Then Return
        Dim ed = curDoc.Editor

        If grdLabel.Rows.Count > 0 Then
            Dim s1 As String = grdLabel(colNameL.Index, grdLabel.CurrentCell.RowIndex).Value
            X = 0
            ' The first pass counts matches so the array can be sized exactly, and the second pass
            ' fills it. Example: values A, B, A with the current row on A give a two-element array
            ' from rows 0 and 2.
            For k As Integer = 0 To grdLabel.Rows.Count - 1
                If grdLabel(colNameL.Index, k).Value = s1 Then
                    X += 1
                End If
            Next
            Dim objid0(X - 1) As ObjectId

            Dim n As Integer = 0
            For k As Integer = 0 To grdLabel.Rows.Count - 1
                If grdLabel(colNameL.Index, k).Value = s1 Then
                    objid0(n) = CType(grdLabel(colIDL.Index, k).Value, ObjectId)
                    n += 1
                End If
            Next
            ed.SetImpliedSelection(objid0)
        Else
            MsgBox("Необходимо что бы в таблице меток были данные")
        End If

    End Sub

#End Region

#Region "Нумеровка колодцев"
    ''' <summary>
    ''' Joins all structure descriptions with single spaces and counts how many times the mask, used
    ''' as a regular expression, matches. Example: "K1 K2 U3" with mask "K\d" shows 2.
    ''' </summary>
    Private Sub txtKolMask_TextChanged(sender As Object, e As EventArgs) Handles txtKolMask.TextChanged
        Try
            Dim s1 As String = ""
            For k As Integer = 0 To grdStruct.Rows.Count - 1
                If k = 0 Then
                    s1 = grdStruct(colSPrim.Index, k).Value
                Else
                    s1 = s1 & " " & grdStruct(colSPrim.Index, k).Value
                End If
            Next

            Dim s2 As String = txtKolMask.Text

            ' Because descriptions are joined into one string, a pattern with a space or a wide
            ' wildcard can match across two descriptions.
            Dim c1 As MatchCollection = Regex.Matches(s1, s2)

            grpKolCount.Text = "Найдено " & c1.Count & " колодцев"
            grpKolCount.Tag = c1.Count

        Catch ex As Exception
            grpKolCount.Text = "Ошибка"
        End Try

    End Sub

    ''' <summary>
    ''' VB Replace swaps the literal two characters \d, not a regex, for the current counter. Mask
    ''' "MH\d" with counter 7 gives "MH7". When several options are checked, the later one wins, and
    ''' when none is checked the name is empty.
    ''' </summary>
    Private Sub btnKolRename_Click(sender As Object, e As EventArgs) Handles btnKolRename.Click
        Dim s1 As String = ""
        If rbtnKol1.Checked = True Then
            s1 = Replace(txtMK1.Text, "\d", txtKolNumb.Text)
        End If
        If rbtnKol2.Checked = True Then
            s1 = Replace(txtMK2.Text, "\d", txtKolNumb.Text)
        End If
        If rbtnKol3.Checked = True Then
            s1 = Replace(txtMK3.Text, "\d", txtKolNumb.Text)
        End If
        If rbtnKol4.Checked = True Then
            s1 = Replace(txtMK4.Text, "\d", txtKolNumb.Text)
        End If

        AutoName(s1, chkKol.Checked, txtKolNumb)


    End Sub

    ''' <summary>
    ''' When prof is False, the user picks a structure in plan. When prof is True, the user picks a
    ''' part in a profile view and its model part is renamed. In both cases txtNum holds the counter
    ''' to advance.
    ''' </summary>
    Private Sub AutoName(vl As String, prof As Boolean, txtNum As TextBox)
        If prof = False Then

            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ' выберем мертов
            Dim peo As New PromptEntityOptions(vbLf & "Выберите колодец")
            peo.SetRejectMessage(vbLf & "Должен быть колодец")
            ' AddAllowedClass with True accepts only Structure objects, and the reject message
            ' covers any other pick.
            peo.AddAllowedClass(GetType([Structure]), True)
            Dim per As PromptEntityResult = ed.GetEntity(peo)
            If per.Status <> PromptStatus.OK Then Return
            Dim sid As ObjectId = per.ObjectId

            ' The lock is taken before the write transaction, as AutoCAD requires when the
            ' database is changed from a form event rather than from a command.
            Using docLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  trns As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Try
                    Dim fStruct As [Structure] = trns.GetObject(sid, OpenMode.ForWrite, False, True)
                    fStruct.Description = vl
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                trns.Commit()

                ' This branch advances the counter after the commit whether or not the description
                ' was written. It parses the text as a number: "4" becomes "5".
                txtNum.Text = CStr(CDbl(txtNum.Text) + 1)

            End Using
        Else
            '' Запрос на выбор объектов
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            'выберем объекты
            Dim peo As New PromptEntityOptions(vbLf & "Выберите колодец на виде профиля: ")
            ' Ограничение запроса на выбор объектов
            peo.SetRejectMessage(vbLf & "Только колодец на виде профиля!")
            peo.AddAllowedClass(GetType(ProfileViewPart), True)
            Dim rs As PromptEntityResult = ed.GetEntity(peo)
            If rs.Status <> PromptStatus.OK Then Return
            'писать
            Using docLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  tr As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                ' The picked entity is only the profile-view representation. ModelPartId leads to
                ' the real pipe or structure that owns the description.
                Dim pvPart As ProfileViewPart = tr.GetObject(rs.ObjectId, OpenMode.ForRead)
                Dim modelPart As Part = tr.GetObject(pvPart.ModelPartId, OpenMode.ForRead)
                Dim objCollection As ObjectIdCollection = modelPart.GetProfileViewsDisplayingMe()
                Try
                    ' The cast throws when the part is a pipe, so the catch shows a message and
                    ' nothing is renamed.
                    Dim fStruct As [Structure] = modelPart
                    ' The part was opened for read, so it is upgraded just for the write and
                    ' downgraded afterward.
                    fStruct.UpgradeOpen()
                    fStruct.Description = vl
                    fStruct.DowngradeOpen()
                    ' The counter advances only when a structure was renamed.
                    txtNum.Text = CStr(CDbl(txtNum.Text) + 1)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                tr.Commit()

            End Using
        End If
    End Sub

    ''' <summary>
    ''' Non-numeric input is replaced with Val's leading-number parse: "12abc" becomes 12 and "abc"
    ''' becomes 0. The text it assigns is numeric, so the nested TextChanged stops there.
    ''' </summary>
    Private Sub txtNumb_TextChanged(sender As Object, e As EventArgs) Handles txtKolNumb.TextChanged
        If Not IsNumeric(txtKolNumb.Text) Then
            txtKolNumb.Text = Val(txtKolNumb.Text)
        End If

    End Sub

#End Region
#Region "Нумеровка углов"
    ''' <summary>
    ''' Same counting as the well mask, but against txtUgolMask, and the count goes to the angle
    ''' group.
    ''' </summary>
    Private Sub txtUgolMask_TextChanged(sender As Object, e As EventArgs) Handles txtUgolMask.TextChanged
        Try
            Dim s1 As String = ""
            For k As Integer = 0 To grdStruct.Rows.Count - 1
                If k = 0 Then
                    s1 = grdStruct(colSPrim.Index, k).Value
                Else
                    s1 = s1 & " " & grdStruct(colSPrim.Index, k).Value
                End If

            Next

            Dim s2 As String = txtUgolMask.Text

            Dim c1 As MatchCollection = Regex.Matches(s1, s2)

            grpUgolCount.Text = "Найдено " & c1.Count & " колодцев"
            grpUgolCount.Tag = c1.Count


        Catch ex As Exception
            grpUgolCount.Text = "Ошибка"
        End Try

    End Sub
    ''' <summary>
    ''' Keeps the angle counter numeric in the same way as the well counter.
    ''' </summary>
    Private Sub txtUgolNumb_TextChanged(sender As Object, e As EventArgs) Handles txtUgolNumb.TextChanged
        If Not IsNumeric(txtUgolNumb.Text) Then
            txtUgolNumb.Text = Val(txtUgolNumb.Text)
        End If
    End Sub

    ''' <summary>
    ''' Builds the name in two steps. First \d becomes the counter, then \@ becomes txtUgolVal's
    ''' text. Mask "A\d-\@" with counter 3 and value 90 gives "A3-90".
    ''' </summary>
    Private Sub btnUgolRename_Click(sender As Object, e As EventArgs) Handles btnUgolRename.Click
        Dim s1 As String = ""
        If rbtnUgol1.Checked = True Then
            s1 = Replace(txtMUgol1.Text, "\d", txtUgolNumb.Text)
        End If
        If rbtnUgol2.Checked = True Then
            s1 = Replace(txtMUgol2.Text, "\d", txtUgolNumb.Text)
        End If
        If rbtnUgol3.Checked = True Then
            s1 = Replace(txtMUgol3.Text, "\d", txtUgolNumb.Text)
        End If
        If rbtnUgol4.Checked = True Then
            s1 = Replace(txtMUgol4.Text, "\d", txtUgolNumb.Text)
        End If
        s1 = Replace(s1, "\@", txtUgolVal.Text)
        AutoName(s1, chkUgol.Checked, txtUgolNumb)


    End Sub
#End Region

    ''' <summary>
    ''' Same counting as the well mask, applied to the point mask.
    ''' </summary>
    Private Sub txtPointMask_TextChanged(sender As Object, e As EventArgs) Handles txtPointMask.TextChanged
        Try
            Dim s1 As String = ""
            For k As Integer = 0 To grdStruct.Rows.Count - 1
                If k = 0 Then
                    s1 = grdStruct(colSPrim.Index, k).Value
                Else
                    s1 = s1 & " " & grdStruct(colSPrim.Index, k).Value
                End If

            Next

            Dim s2 As String = txtPointMask.Text

            Dim c1 As MatchCollection = Regex.Matches(s1, s2)

            grpPointCount.Text = "Найдено " & c1.Count & " колодцев"
            grpPointCount.Tag = c1.Count


        Catch ex As Exception
            grpPointCount.Text = "Ошибка"
        End Try

    End Sub

    ''' <summary>
    ''' On the third tab, all three match counts are refreshed, because the grid may have changed
    ''' while another tab was shown.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex = 2 Then
            Dim e0 As New EventArgs
            txtKolMask_TextChanged(txtKolMask, e0)
            txtUgolMask_TextChanged(txtUgolMask, e0)
            txtPointMask_TextChanged(txtPointMask, e0)
        End If

    End Sub

    ''' <summary>
    ''' Keeps the point counter numeric in the same way as the other counters.
    ''' </summary>
    Private Sub txtPointNumb_TextChanged(sender As Object, e As EventArgs) Handles txtPointNumb.TextChanged
        If Not IsNumeric(txtPointNumb.Text) Then
            txtPointNumb.Text = Val(txtPointNumb.Text)
        End If
    End Sub

    ''' <summary>
    ''' Options 1 and 2 insert the number. Option 3 inserts the letter instead, yet AutoName still
    ''' advances txtPointNumb.
    ''' </summary>
    Private Sub btnPointRename_Click(sender As Object, e As EventArgs) Handles btnPointRename.Click
        Dim s1 As String = ""
        If rbtnPoint1.Checked = True Then
            s1 = Replace(txtMPoint1.Text, "\d", txtPointNumb.Text)
        End If
        If rbtnPoint2.Checked = True Then
            s1 = Replace(txtMPoint2.Text, "\d", txtPointNumb.Text)
        End If
        If rbtnPoint3.Checked = True Then
            ' The third point mask takes the letter at "\@".
            s1 = Replace(txtMPoint3.Text, "\@", txtPointChr.Text)
        End If
        ' After naming, the letter moves to the next character code, so "A" becomes "B". Only the
        ' first character counts. Empty text makes Asc throw, and the letter stays as it is.
        AutoName(s1, chkPoint.Checked, txtPointNumb)
        Try
            txtPointChr.Text = Chr(Asc(txtPointChr.Text) + 1)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Appends the entered text to the description of every structure in the selected grid rows,
    ''' all in one transaction. Cancel or empty input changes nothing.
    ''' </summary>
    Private Sub ТекстToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ТекстToolStripMenuItem.Click
        Dim s1 As String = InputBox("Введите текст:")

        If s1 <> "" Then
            Using docLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  trns As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                For k As Integer = 0 To grdStruct.SelectedRows.Count - 1
                    ' A row whose object cannot be opened is skipped silently, and the other rows
                    ' are still written.
                    Try
                        Dim fStruct As [Structure] = trns.GetObject(CType(grdStruct(colSIDS.Index, grdStruct.SelectedRows(k).Index).Value, ObjectId), OpenMode.ForWrite, False, True)
                        fStruct.Description = fStruct.Description & s1
                    Catch ex As Exception

                    End Try
                Next
                trns.Commit()
            End Using
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Puts the labels of the selected grid rows into the drawing's implied selection. With no rows
    ''' selected, the array bound is -1, so an empty selection is passed.
    ''' </summary>
    Private Sub ВыделитьМеткиВЧертежеToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ВыделитьМеткиВЧертежеToolStripMenuItem.Click
        ' выберем мертов
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim objid0(grdLabel.SelectedRows.Count - 1) As ObjectId
        For cx As Integer = 0 To grdLabel.SelectedRows.Count - 1
            objid0(cx) = CType(grdLabel(colIDL.Index, grdLabel.SelectedRows(cx).Index).Value, ObjectId)
        Next
        ed.SetImpliedSelection(objid0)
    End Sub
End Class
