' Event handlers for a form that lists Civil 3D pipes and structures in two grids, grdPipe and
' grdStruct, whose ID columns (colPIds, colSIDS) hold the ObjectId of each row's drawing object.
' The handlers zoom the drawing to one row's object, pass the grid selection to the editor as the
' implied selection, select pipes by a depth threshold, and change the elevations of pipes and
' structures in a single transaction. The grids, the ID columns, the mnuView filter flag and
' lblSelect are shared by every handler. Row visibility and the selection label are recomputed
' after each selection change, so the edit and select commands always act on SelectedRows.
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core

Partial Public Class F_Pipe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Zooms to the structure in the grid's current cell row, not necessarily a selected row.
    ''' cmsStruct_Opening enables cView only when exactly one row is selected.
    ''' </summary>
    Private Sub КолодецToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles КолодецToolStripMenuItem.Click, cView.Click

        ' The transaction is used only to read the structure's extents. Committing it simply ends
        ' it.
        Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim c As [Structure] = tr.GetObject(grdStruct(colSIDS.Index, grdStruct.CurrentCell.RowIndex).Value, OpenMode.ForRead)
            ' The extents are flattened to Z = 0. The top Y is raised by one drawing unit before
            ' both corners are passed to Zoom.
            Dim pMin As New Point3d(c.GeometricExtents.MinPoint.X, c.GeometricExtents.MinPoint.Y, 0)
            Dim pMax As New Point3d(c.GeometricExtents.MaxPoint.X, c.GeometricExtents.MaxPoint.Y + 1, 0)
            Dim pn As Point3d
            Call Zoom(pMin, pMax, pn, 1)
            tr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Pipe version of the structure zoom: it reads the ObjectId from colPIds in the current cell's
    ''' row and zooms to that pipe's flattened extents.
    ''' </summary>
    Private Sub ТрубуToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ТрубуToolStripMenuItem.Click, pViev.Click

        Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim p As Pipe = tr.GetObject(grdPipe(colPIds.Index, grdPipe.CurrentCell.RowIndex).Value, OpenMode.ForRead)
            Dim pMin As New Point3d(p.GeometricExtents.MinPoint.X, p.GeometricExtents.MinPoint.Y, 0)
            Dim pMax As New Point3d(p.GeometricExtents.MaxPoint.X, p.GeometricExtents.MaxPoint.Y + 1, 0)
            Dim pn As Point3d
            Call Zoom(pMin, pMax, pn, 1)
            tr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Copies the combo text into its tooltip, so the full network name can be read even when the
    ''' box clips it.
    ''' </summary>
    Private Sub cmbNetwork_MouseHover(sender As Object, e As EventArgs) Handles cmbNetwork.MouseHover
        cmbNetwork.ToolTipText = cmbNetwork.Text
    End Sub

    Private Sub cmbSurfase_MouseHover(sender As Object, e As EventArgs) Handles cmbSurfase.MouseHover
        cmbSurfase.ToolTipText = cmbSurfase.Text
    End Sub


    ''' <summary>
    ''' Adds to the grid selection every pipe with a start depth (colDethN) or end depth (colDethK)
    ''' below the entered value. Rows that do not match keep their current selection state. Example:
    ''' with 1.5 entered, a row with depths 1.2 and 2.0 is selected because one end is shallower.
    ''' </summary>
    Private Sub tsDethMin_Click(sender As Object, e As EventArgs) Handles tsDethMin.Click, pDethMin.Click
        Dim d As Object = InputBox("Выбрать если глубина заложения менее ", "Указать глубину трубы")
        If IsNumeric(d) Then
            For i = 0 To grdPipe.RowCount - 1
                ' Rows with a blank or non-numeric depth in either column are skipped entirely.
                If IsNumeric(grdPipe(colDethN.Index, i).Value) And IsNumeric(grdPipe(colDethK.Index, i).Value) Then
                    If grdPipe(colDethN.Index, i).Value < d Or grdPipe(colDethK.Index, i).Value < d Then
                        grdPipe.Rows(i).Selected = True
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Mirror of tsDethMin_Click: it selects pipes where either end is deeper than the entered
    ''' value. With 3 entered, depths 2.5 and 3.4 select the row.
    ''' </summary>
    Private Sub tsDethMax_Click(sender As Object, e As EventArgs) Handles tsDethMax.Click, pDethMax.Click
        Dim d As Object = InputBox("Выбрать если глубина заложения более ", "Указать глубину трубы")
        If IsNumeric(d) Then
            For i = 0 To grdPipe.RowCount - 1
                If IsNumeric(grdPipe(colDethN.Index, i).Value) And IsNumeric(grdPipe(colDethK.Index, i).Value) Then
                    If grdPipe(colDethN.Index, i).Value > d Or grdPipe(colDethK.Index, i).Value > d Then
                        grdPipe.Rows(i).Selected = True
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds an array of the ObjectIds in the selected pipe rows and hands it to the editor as the
    ''' implied (pickfirst) selection, so the next drawing command acts on those pipes.
    ''' </summary>
    Private Sub pSelectD_Click(sender As Object, e As EventArgs) Handles pSelectD.Click

        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' The array bound is Count - 1. With no rows selected this gives an empty array.
        Dim obIds(grdPipe.SelectedRows.Count - 1) As ObjectId
        For i = 0 To grdPipe.SelectedRows.Count - 1
            obIds(i) = CType(grdPipe(colPIds.Index, grdPipe.SelectedRows(i).Index).Value, ObjectId)
        Next
        ed.SetImpliedSelection(obIds)
    End Sub

    ''' <summary>
    ''' Same as pSelectD_Click, for the selected structure rows and their colSIDS ids.
    ''' </summary>
    Private Sub cSelectD_Click(sender As Object, e As EventArgs) Handles cSelectD.Click

        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim obIds(grdStruct.SelectedRows.Count - 1) As ObjectId
        For i = 0 To grdStruct.SelectedRows.Count - 1
            obIds(i) = CType(grdStruct(colSIDS.Index, grdStruct.SelectedRows(i).Index).Value, ObjectId)
        Next
        ed.SetImpliedSelection(obIds)
    End Sub

    ''' <summary>
    ''' The view command zooms to a single object, so it is enabled only when exactly one pipe row
    ''' is selected.
    ''' </summary>
    Private Sub cmsPipe_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsPipe.Opening

        If grdPipe.SelectedRows.Count = 1 Then
            pViev.Enabled = True
        Else
            pViev.Enabled = False
        End If
    End Sub

    Private Sub cmsStruct_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsStruct.Opening
        If grdStruct.SelectedRows.Count = 1 Then
            cView.Enabled = True
        Else
            cView.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Moves each selected pipe up or down by the entered amount. Both end Z values are shifted by
    ''' the same value, so the slope is kept. Example: with -0.2 entered, ends at 10.0 and 9.8
    ''' become 9.8 and 9.6.
    ''' </summary>
    Private Sub ПоднятьОпуститьТрубуToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ПоднятьОпуститьТрубуToolStripMenuItem.Click, pUpDown.Click
        Dim v As Object = InputBox("Поднять - положительное значение." & vbCrLf & "Опустить - отрицательное значение.", "Поднять / опустить трубу")
        If IsNumeric(v) Then
            ' Locking the document allows the database to be written from a form event rather than
            ' from inside a command.
            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                For i = 0 To grdPipe.SelectedRows.Count - 1
                    ' A failure on one pipe is reported and the loop moves on. The remaining
                    ' changes are still committed after the loop.
                    Try
                        Dim P As Pipe = tr.GetObject(grdPipe(colPIds.Index, grdPipe.SelectedRows(i).Index).Value, OpenMode.ForWrite)
                        Dim p1 As New Point3d(P.StartPoint.X, P.StartPoint.Y, P.StartPoint.Z + v)
                        P.StartPoint = p1
                        Dim p2 As New Point3d(P.EndPoint.X, P.EndPoint.Y, P.EndPoint.Z + v)
                        P.EndPoint = p2
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next

                tr.Commit()
            End Using
        Else
            MsgBox("Не число")
        End If
    End Sub

    ''' <summary>
    ''' Sets both ends of each selected pipe to the same Z, which makes the pipe level. The entered
    ''' value is taken as the outer bottom of the pipe. Example: v = 100, inner diameter 0.3, wall
    ''' 0.02 gives a centre Z of 100 + 0.15 + 0.02 = 100.17.
    ''' </summary>
    Private Sub НазначитьОтметкуТрубеToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles НазначитьОтметкуТрубеToolStripMenuItem.Click, pLevel.Click
        Dim v As Object = InputBox("Укажите отметку", "Назначить отметку трубе")
        If IsNumeric(v) Then
            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                For i = 0 To grdPipe.SelectedRows.Count - 1
                    Try
                        Dim P As Pipe = tr.GetObject(grdPipe(colPIds.Index, grdPipe.SelectedRows(i).Index).Value, OpenMode.ForWrite)
                        Dim p1 As New Point3d(P.StartPoint.X, P.StartPoint.Y, v + P.InnerDiameterOrWidth / 2 + P.WallThickness)
                        P.StartPoint = p1
                        Dim p2 As New Point3d(P.EndPoint.X, P.EndPoint.Y, v + P.InnerDiameterOrWidth / 2 + P.WallThickness)
                        P.EndPoint = p2
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next

                tr.Commit()
            End Using
        Else
            MsgBox("Не число")
        End If
    End Sub

    ''' <summary>
    ''' Raises or lowers each selected structure by the entered amount, measured from its StartPoint
    ''' Z. It then writes the new Z into colSZ so the grid matches the drawing without a reload.
    ''' </summary>
    Private Sub ПоднятьОпуститьКолодецToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ПоднятьОпуститьКолодецToolStripMenuItem.Click, cUpDown.Click
        Dim v As Object = InputBox("Поднять - положительное значение." & vbCrLf & "Опустить - отрицательное значение.", "Поднять / опустить крышку колодца")
        If IsNumeric(v) Then
            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                For i = 0 To grdStruct.SelectedRows.Count - 1
                    Try
                        Dim C As [Structure] = tr.GetObject(grdStruct(colSIDS.Index, grdStruct.SelectedRows(i).Index).Value, OpenMode.ForWrite)
                        Dim p1 As New Point3d(C.StartPoint.X, C.StartPoint.Y, C.StartPoint.Z + v)
                        C.Position = p1
                        grdStruct(colSZ.Index, grdStruct.SelectedRows(i).Index).Value = (p1.Z)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next

                tr.Commit()
            End Using
        Else
            MsgBox("Не число")
        End If
    End Sub

    ''' <summary>
    ''' Places each selected structure at the entered Z and keeps its StartPoint X and Y. The new
    ''' value is mirrored into colSZ.
    ''' </summary>
    Private Sub НазначитьОтметкуКолодцуToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles НазначитьОтметкуКолодцуToolStripMenuItem.Click, cLevel.Click
        Dim v As Object = InputBox("Укажите отметку", "Назначить отметку колодцу")
        If IsNumeric(v) Then
            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                For i = 0 To grdStruct.SelectedRows.Count - 1
                    Try
                        Dim C As [Structure] = tr.GetObject(grdStruct(colSIDS.Index, grdStruct.SelectedRows(i).Index).Value, OpenMode.ForWrite)
                        Dim p1 As New Point3d(C.StartPoint.X, C.StartPoint.Y, v)
                        C.Position = p1
                        grdStruct(colSZ.Index, grdStruct.SelectedRows(i).Index).Value = (p1.Z)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next

                tr.Commit()
            End Using
        Else
            MsgBox("Не число")
        End If
    End Sub


    ''' <summary>
    ''' Selects every pipe row one at a time. With the mnuView filter on, this makes all rows
    ''' visible again.
    ''' </summary>
    Private Sub ВТаблицеВсеТрубыToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ВТаблицеВсеТрубыToolStripMenuItem.Click, pSelectAll.Click
        For i = 0 To grdPipe.RowCount - 1
            grdPipe.Rows(i).Selected = True
        Next
    End Sub

    Private Sub ВТаблицеВсеКолодцыToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ВТаблицеВсеКолодцыToolStripMenuItem.Click, cSelectAll.Click
        For i = 0 To grdStruct.RowCount - 1
            grdStruct.Rows(i).Selected = True
        Next
    End Sub

    ''' <summary>
    ''' Copies the elevations of a pipe picked in the drawing onto every selected grid pipe. Start Z
    ''' goes to each start point and end Z to each end point, whatever the pipes' direction.
    ''' Example: a reference pipe at 10.0 / 9.5 gives every selected pipe 10.0 at its start and 9.5
    ''' at its end.
    ''' </summary>
    Private Sub pLevelPipe_Click(sender As Object, e As EventArgs) Handles pLevelPipe.Click, НазначитьОтметкуСуществующейТрубыToolStripMenuItem.Click

        ' Nothing is prompted unless at least one grid pipe is selected.
        If grdPipe.SelectedRows.Count > 0 Then
            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                Dim opt As New PromptEntityOptions(vbLf & "Выберите трубу")
                opt.SetRejectMessage(vbLf & "Должна быть труба")
                ' Only Pipe entities (and derived classes) are accepted. Any other pick shows the
                ' reject message and the prompt repeats.
                opt.AddAllowedClass(GetType(Pipe), True)
                Dim er As PromptEntityResult = ed.GetEntity(opt)
                ' On cancel, Exit Sub leaves the Using block, which disposes the transaction
                ' without committing and releases the lock.
                If er.Status <> PromptStatus.OK Then
                    Exit Sub
                End If
                Dim P As Pipe = tr.GetObject(er.ObjectId, OpenMode.ForRead)
                ' The reference elevations are stored before P is reused for the target pipes. If
                ' the reference pipe is also selected, it is rewritten with its own values.
                Dim startZ As Double = P.StartPoint.Z
                Dim endZ As Double = P.EndPoint.Z
                For i = 0 To grdPipe.SelectedRows.Count - 1
                    Try
                        P = tr.GetObject(grdPipe(colPIds.Index, grdPipe.SelectedRows(i).Index).Value, OpenMode.ForWrite)
                        P.StartPoint = New Point3d(P.StartPoint.X, P.StartPoint.Y, startZ)
                        P.EndPoint = New Point3d(P.EndPoint.X, P.EndPoint.Y, endZ)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next
                tr.Commit()
            End Using

        End If
    End Sub

    ''' <summary>
    ''' When mnuView is checked, only selected pipe rows stay visible. When it is unchecked, all
    ''' rows are shown again. The label then reports the selected counts of both grids, so either
    ''' grid's handler keeps it current.
    ''' </summary>
    Private Sub grdPipe_SelectionChanged(sender As Object, e As EventArgs) Handles grdPipe.SelectionChanged
        If mnuView.Checked Then
            For i = 0 To grdPipe.RowCount - 1
                grdPipe.Rows(i).Visible = grdPipe.Rows(i).Selected
            Next
        Else
            For i = 0 To grdPipe.RowCount - 1
                grdPipe.Rows(i).Visible = True
            Next
        End If
        lblSelect.Text = "Выбранно " & grdStruct.SelectedRows.Count & " колодцев и " & grdPipe.SelectedRows.Count & " труб"
    End Sub

    ''' <summary>
    ''' Structure version of grdPipe_SelectionChanged, with the same filter rule and the same shared
    ''' label.
    ''' </summary>
    Private Sub grdStruct_SelectionChanged(sender As Object, e As EventArgs) Handles grdStruct.SelectionChanged
        If mnuView.Checked Then
            For i = 0 To grdStruct.RowCount - 1
                grdStruct.Rows(i).Visible = grdStruct.Rows(i).Selected
            Next
        Else
            For i = 0 To grdStruct.RowCount - 1
                grdStruct.Rows(i).Visible = True
            Next
        End If
        lblSelect.Text = "Выбранно " & grdStruct.SelectedRows.Count & " колодцев и " & grdPipe.SelectedRows.Count & " труб"
    End Sub

    ''' <summary>
    ''' Reapplies the visibility filter to both grids at once when mnuView changes. A selection
    ''' change alone updates only the grid that raised it.
    ''' </summary>
    Private Sub mnuView_Click(sender As Object, e As EventArgs) Handles mnuView.Click

        If mnuView.Checked Then
            For i = 0 To grdPipe.RowCount - 1
                grdPipe.Rows(i).Visible = grdPipe.Rows(i).Selected
            Next
        Else
            For i = 0 To grdPipe.RowCount - 1
                grdPipe.Rows(i).Visible = True
            Next
        End If
        If mnuView.Checked Then
            For i = 0 To grdStruct.RowCount - 1
                grdStruct.Rows(i).Visible = grdStruct.Rows(i).Selected
            Next
        Else
            For i = 0 To grdStruct.RowCount - 1
                grdStruct.Rows(i).Visible = True
            Next
        End If
    End Sub

End Class
