' Event handlers that edit Civil 3D pipe network parts listed in two grids on the form: grdPipe
' holds pipes and grdStruct holds structures, each row carrying the part's ObjectId in an ID
' column. Every editing handler follows the same path: lock the active document, start one
' transaction, open each selected row's part for write by that stored ID, change it, mirror the
' new value into the grid, then commit. Choices come from combo boxes whose SelectedIndex also
' indexes parallel arrays (surfCol, pipeFamile, pipeType, structFamile, structType), so each array
' must keep the same order as its combo's items. The last handler maps entities picked in the
' drawing back to grid rows.
Imports System.ComponentModel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Partial Public Class F_Pipe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Switches the pipe grid between column presets. SelectedIndex -1, or any index above 2,
    ''' leaves visibility unchanged.
    ''' </summary>
    Private Sub cmbPView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPView.SelectedIndexChanged
        ' Cases 1 and 2 set every listed column to opposite values, except colPName, which both
        ' keep visible. Columns not listed keep whatever state they had.
        Select Case cmbPView.SelectedIndex
            Case 0
                ' Отображение всех столбцов
                For cls = 2 To grdPipe.ColumnCount - 1
                    grdPipe.Columns(cls).Visible = True
                Next

            ' Geometry view: start and end coordinates, elevations, surface values and depths,
            ' with the descriptive attributes hidden.
            Case 1
                grdPipe.Columns(colPName.Index).Visible = True
                grdPipe.Columns(colPPrim.Index).Visible = False
                grdPipe.Columns(colPDiam.Index).Visible = False
                grdPipe.Columns(colPStenka.Index).Visible = False
                grdPipe.Columns(colPFamily.Index).Visible = False
                grdPipe.Columns(colPTip.Index).Visible = False
                grdPipe.Columns(colPSurf.Index).Visible = False

                grdPipe.Columns(colPUkon.Index).Visible = True
                grdPipe.Columns(colSurN.Index).Visible = False
                grdPipe.Columns(colXN.Index).Visible = True
                grdPipe.Columns(colYN.Index).Visible = True
                grdPipe.Columns(colPOtmN.Index).Visible = True
                grdPipe.Columns(colPSurfN.Index).Visible = True
                grdPipe.Columns(colSurK.Index).Visible = False
                grdPipe.Columns(colXK.Index).Visible = True
                grdPipe.Columns(colYK.Index).Visible = True
                grdPipe.Columns(colPOtmK.Index).Visible = True
                grdPipe.Columns(colPSurfK.Index).Visible = True

                grdPipe.Columns(colPDlina2.Index).Visible = False
                grdPipe.Columns(colDlina3.Index).Visible = False

                grdPipe.Columns(colDethN.Index).Visible = True
                grdPipe.Columns(colDethK.Index).Visible = True


            ' Attribute view: name, diameter, wall, family, size, surfaces and the two length
            ' columns, with the coordinate and depth columns hidden.
            Case 2
                grdPipe.Columns(colPName.Index).Visible = True
                grdPipe.Columns(colPPrim.Index).Visible = True
                grdPipe.Columns(colPDiam.Index).Visible = True
                grdPipe.Columns(colPStenka.Index).Visible = True
                grdPipe.Columns(colPFamily.Index).Visible = True
                grdPipe.Columns(colPTip.Index).Visible = True
                grdPipe.Columns(colPSurf.Index).Visible = True

                grdPipe.Columns(colPUkon.Index).Visible = False
                grdPipe.Columns(colSurN.Index).Visible = True
                grdPipe.Columns(colXN.Index).Visible = False
                grdPipe.Columns(colYN.Index).Visible = False
                grdPipe.Columns(colPOtmN.Index).Visible = False
                grdPipe.Columns(colPSurfN.Index).Visible = False
                grdPipe.Columns(colSurK.Index).Visible = True
                grdPipe.Columns(colXK.Index).Visible = False
                grdPipe.Columns(colYK.Index).Visible = False
                grdPipe.Columns(colPOtmK.Index).Visible = False
                grdPipe.Columns(colPSurfK.Index).Visible = False

                grdPipe.Columns(colPDlina2.Index).Visible = True
                grdPipe.Columns(colDlina3.Index).Visible = True

                grdPipe.Columns(colDethN.Index).Visible = False
                grdPipe.Columns(colDethK.Index).Visible = False
        End Select
    End Sub

    Private Sub tsMagic_ButtonClick(sender As Object, e As EventArgs) Handles tsMagic.ButtonClick
        ' Opens the menu from the main face of the split button as well, so both parts of the
        ' button behave the same.
        tsMagic.ShowDropDown()
    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles cDeth.Click, ToolStripMenuItem5.Click
        ' Untyped so it can hold InputBox's string. Cancel returns an empty string, which fails
        ' IsNumeric and ends in the "not a number" message.
        Dim oNewDeth
        oNewDeth = InputBox("Укажите глубину отстойника", "Задать глубину отстойника")

        If IsNumeric(oNewDeth) = True Then
            ' Блокируем документ
            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  oTr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                ' This Try wraps the whole loop, so the first failing row skips every later row.
                ' The commit below still saves the rows already changed.
                Try
                    For z = 0 To grdStruct.SelectedRows.Count - 1
                        ' The ID cell holds the structure's ObjectId. GetObject returns it as a
                        ' DBObject, and the assignment relies on an implicit cast to Structure.
                        Dim oStruct As [Structure] = oTr.GetObject(grdStruct.Item(colSIDS.Index, grdStruct.SelectedRows(z).Index).Value, OpenMode.ForWrite)
                        oStruct.SumpDepth = CDbl(oNewDeth)
                        ' The grid receives the raw input text, not the Double written to the
                        ' part, so "1,5" or " 2" appears exactly as it was typed.
                        grdStruct.Item(colSOtstoyn.Index, grdStruct.SelectedRows(z).Index).Value = oNewDeth
                    Next

                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                oTr.Commit()
            End Using

        Else
            MsgBox("Не число")
        End If

    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles pDeth.Click, ToolStripMenuItem4.Click
        Dim oNewDeth
        ' Records whether the user has already answered the error dialog during this run, so it is
        ' shown at most once.
        Dim oChangeSurfase As Boolean = False
        oNewDeth = InputBox("Укажите глубину заложения труб", "Задать глубину трубы")

        If IsNumeric(oNewDeth) = True Then
            ' Блокируем документ
            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  oTr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                ' Each row has its own Try, so one bad pipe does not stop the rest. Rows processed
                ' before an Abort stay changed, because the commit still runs.
                For z = 0 To grdPipe.SelectedRows.Count - 1
                    Try
                        Dim oPipe As Pipe = oTr.GetObject(grdPipe.Item(colPIds.Index, grdPipe.SelectedRows(z).Index).Value, OpenMode.ForWrite)
                        ' Compares with the default (null) ObjectId, so pipes without a reference
                        ' surface are skipped silently and keep their elevations.
                        If oPipe.RefSurfaceId <> Nothing Then
                            Dim oSrf As Autodesk.Civil.DatabaseServices.Surface = oTr.GetObject(oPipe.RefSurfaceId, OpenMode.ForRead)
                            ' The invert is set from the ground surface: Z = ground − depth +
                            ' inner diameter/2 + wall thickness. For example, ground 100.00, depth
                            ' 2, inner diameter 0.30 and wall 0.02 give 100 − 2 + 0.15 + 0.02 =
                            ' 98.17. The depth is the string entered above, converted by late
                            ' binding in the subtraction. If FindElevationAtXY throws because the
                            ' point lies off the surface, the handler jumps to the Catch.
                            Dim oPntS As New Point3d(oPipe.StartPoint.Coordinate(0), oPipe.StartPoint.Coordinate(1), oSrf.FindElevationAtXY(oPipe.StartPoint.Coordinate(0), oPipe.StartPoint.Coordinate(1)) - oNewDeth + oPipe.InnerDiameterOrWidth / 2 + oPipe.WallThickness)
                            ' The start point is assigned before the end elevation is computed. If
                            ' the end lookup then fails, the pipe keeps a moved start and its old
                            ' end.
                            oPipe.StartPoint = oPntS
                            Dim oPntE As New Point3d(oPipe.EndPoint.Coordinate(0), oPipe.EndPoint.Coordinate(1), oSrf.FindElevationAtXY(oPipe.EndPoint.Coordinate(0), oPipe.EndPoint.Coordinate(1)) - oNewDeth + oPipe.InnerDiameterOrWidth / 2 + oPipe.WallThickness)
                            oPipe.EndPoint = oPntE
                        End If
                    Catch ex As Exception
                        Dim vrsSl
                        ' Only the first failure asks the user. Every later failure is treated as
                        ' Ignore without a dialog.
                        If oChangeSurfase = False Then
                            vrsSl = MsgBox(ex.Message, MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Critical, "Заменить поверхность")
                            oChangeSurfase = True
                        Else
                            vrsSl = MsgBoxResult.Ignore
                        End If
                        ' Abort stops the loop. Retry only shows a hint and moves on to the next
                        ' row without colouring it. Ignore marks the row in ErrColor.
                        Select Case vrsSl
                            Case MsgBoxResult.Abort
                                MsgBox("Прервано пользователем")
                                Exit For
                            Case MsgBoxResult.Retry
                                MsgBox("Надо выбрать другую поверхность")
                            Case MsgBoxResult.Ignore
                                ' SelectedRows(z) is the same row whose ID was read above, so the
                                ' colour marks the pipe that failed, both when it is selected and
                                ' when it is not.
                                grdPipe.SelectedRows(z).DefaultCellStyle.ForeColor = ErrColor
                                grdPipe.SelectedRows(z).DefaultCellStyle.SelectionForeColor = ErrColor
                                oChangeSurfase = True
                        End Select
                    End Try
                Next
                oTr.Commit()
            End Using

        Else
            MsgBox("Не число")
        End If

    End Sub

    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles cSurf.Click, ToolStripMenuItem2.Click
        ' -1 means no surface is chosen, so the structures are left unchanged.
        If cmbSurfase.SelectedIndex = -1 Then
            MsgBox("Укажите поверхность")
        Else
            ' Блокируем документ
            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  oTr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                For z = 0 To grdStruct.SelectedRows.Count - 1
                    Try
                        Dim oStruct As [Structure] = oTr.GetObject(grdStruct.Item(colSIDS.Index, grdStruct.SelectedRows(z).Index).Value, OpenMode.ForWrite)
                        ' surfCol is indexed in step with cmbSurfase's items, so this assigns the
                        ' surface whose name is shown.
                        oStruct.RefSurfaceId = surfCol(cmbSurfase.SelectedIndex)

                        grdStruct.Item(colSSurf.Index, grdStruct.SelectedRows(z).Index).Value = cmbSurfase.Text
                        ' The cell keeps the surface ObjectId in Tag beside the displayed name, so
                        ' later code can reach the surface without looking it up by name.
                        grdStruct.Item(colSSurf.Index, grdStruct.SelectedRows(z).Index).Tag = surfCol(cmbSurfase.SelectedIndex)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next
                oTr.Commit()
            End Using

        End If

    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles pSurf.Click, ToolStripMenuItem1.Click
        If cmbSurfase.SelectedIndex = -1 Then
            MsgBox("Укажите поверхность")
        Else
            ' Блокируем документ
            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  oTr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                For z = 0 To grdPipe.SelectedRows.Count - 1
                    Try
                        Dim oPipe As Pipe = oTr.GetObject(grdPipe.Item(colPIds.Index, grdPipe.SelectedRows(z).Index).Value, OpenMode.ForWrite)
                        ' Only the reference surface changes here. Pipe elevations stay as they
                        ' are until the depth command recomputes them from the new surface.
                        oPipe.RefSurfaceId = surfCol(cmbSurfase.SelectedIndex)

                        grdPipe.Item(colPSurf.Index, grdPipe.SelectedRows(z).Index).Value = cmbSurfase.Text
                        grdPipe.Item(colPSurf.Index, grdPipe.SelectedRows(z).Index).Tag = surfCol(cmbSurfase.SelectedIndex)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next
                oTr.Commit()
            End Using

        End If

    End Sub

    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles cSurfMove.Click, ToolStripMenuItem3.Click
        ' Блокируем документ
        Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
              oTr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            ' Moves each selected structure vertically onto its reference surface. Unlike the pipe
            ' depth command, every failing row raises its own dialog.
            For z = 0 To grdStruct.SelectedRows.Count - 1
                Try
                    Dim oStruct As [Structure] = oTr.GetObject(grdStruct.Item(colSIDS.Index, grdStruct.SelectedRows(z).Index).Value, OpenMode.ForWrite)

                    If oStruct.RefSurfaceId <> Nothing Then
                        Dim oSrf As Autodesk.Civil.DatabaseServices.Surface = oTr.GetObject(oStruct.RefSurfaceId, OpenMode.ForRead)
                        ' X and Y come from the structure's StartPoint and Z from the surface at
                        ' that spot, so the structure is only raised or lowered and never shifted
                        ' in plan.
                        Dim newPnt As New Point3d(oStruct.StartPoint.Coordinate(0), oStruct.StartPoint.Coordinate(1), oSrf.FindElevationAtXY(oStruct.StartPoint.Coordinate(0), oStruct.StartPoint.Coordinate(1)))

                        oStruct.Position = newPnt
                        ' Only the Z column is refreshed, because X and Y are the same as before.
                        grdStruct.Item(colSZ.Index, grdStruct.SelectedRows(z).Index).Value = newPnt.Coordinate(2)
                    End If

                Catch ex As Exception
                    Dim vrsSl = MsgBox(ex.Message, MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Critical, "Заменить поверхность")
                    Select Case vrsSl
                        Case MsgBoxResult.Abort
                            MsgBox("Прервано пользователем")
                            Exit For
                        Case MsgBoxResult.Retry
                            MsgBox("Надо выбрать другую поверхность")
                        Case MsgBoxResult.Ignore
                            ' Ignore shows one more message and then continues with the next row.
                            ' Retry also continues after its hint, so only Abort ends the loop.
                            MsgBox("Продолжить")
                    End Select
                End Try

            Next
            oTr.Commit()
        End Using

    End Sub

    Private Sub ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles pRevers.Click, ToolStripMenuItem6.Click
        ' Only shows a message; no pipe is changed.
        MsgBox("Не получается назначить колодцы")
    End Sub

    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles pFemaly.Click, ToolStripMenuItem7.Click
        ' Both a family and a size must be chosen. Plain Or evaluates both sides, which is
        ' harmless here.
        If cmbPipeStyle.SelectedIndex = -1 Or cmbPipeSize.SelectedIndex = -1 Then
            MsgBox("Необходимо указать семейство и типоразмер")
        Else
            ' Блокируем документ
            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  oTr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                For z = 0 To grdPipe.SelectedRows.Count - 1
                    Try
                        Dim oPipe As Pipe = oTr.GetObject(grdPipe.Item(colPIds.Index, grdPipe.SelectedRows(z).Index).Value, OpenMode.ForWrite)
                        ' The current style is saved before the swap and written back after it, so
                        ' the pipe keeps its display style whatever the swap assigns.
                        Dim cr = oPipe.StyleId
                        ' The family and size come from arrays indexed in parallel with the two
                        ' combos, so the chosen size must belong to the chosen family for the swap
                        ' to succeed.
                        oPipe.SwapPartFamilyAndSize(pipeFamile(cmbPipeStyle.SelectedIndex), pipeType(cmbPipeSize.SelectedIndex))

                        ' The grid is updated before the style is restored. If restoring the style
                        ' throws, the row already shows the new family and size.
                        grdPipe.Item(colPFamily.Index, grdPipe.SelectedRows(z).Index).Value = cmbPipeStyle.Text
                        grdPipe.Item(colPTip.Index, grdPipe.SelectedRows(z).Index).Value = cmbPipeSize.Text

                        oPipe.StyleId = cr

                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next
                oTr.Commit()
            End Using
        End If

    End Sub

    Private Sub ПоменятьСемействоИРазмерКолодцевToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles cFemaly.Click, ПоменятьСемействоИРазмерКолодцевToolStripMenuItem.Click
        If cmbStructureStyle.SelectedIndex = -1 Or cmbStructSize.SelectedIndex = -1 Then
            MsgBox("Необходимо указать семейство и типоразмер")
        Else
            ' Блокируем документ
            Using docLock = Application.DocumentManager.MdiActiveDocument.LockDocument(),
                  oTr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                For z = 0 To grdStruct.SelectedRows.Count - 1
                    Try
                        Dim oStruct As [Structure] = oTr.GetObject(grdStruct.Item(colSIDS.Index, grdStruct.SelectedRows(z).Index).Value, OpenMode.ForWrite)
                        Dim cr = oStruct.StyleId
                        ' The description is captured along with the style and restored after the
                        ' swap, so both survive the change of family and size.
                        Dim crDsc = oStruct.Description
                        oStruct.SwapPartFamilyAndSize(structFamile(cmbStructureStyle.SelectedIndex), structType(cmbStructSize.SelectedIndex))

                        grdStruct.Item(colSFamile.Index, grdStruct.SelectedRows(z).Index).Value = cmbStructureStyle.Text
                        grdStruct.Item(colSTip.Index, grdStruct.SelectedRows(z).Index).Value = cmbStructSize.Text
                        oStruct.StyleId = cr
                        oStruct.Description = crDsc
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next
                oTr.Commit()
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Selects in the grids the rows that match entities picked in the drawing.
    ''' </summary>
    Private Sub ВыбратьНаЧертежеToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles cSelect.Click, pSelect.Click, tsChert.Click
        ' With tsNewSelect checked, the earlier grid selection is cleared first. Otherwise the
        ' picks are added to it.
        If tsNewSelect.Checked = True Then
            For Each oRow As DataGridViewRow In grdPipe.SelectedRows
                oRow.Selected = False
            Next
            For Each oRow As DataGridViewRow In grdStruct.SelectedRows
                oRow.Selected = False
            Next
        End If
        Dim oEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' Prompts in the drawing editor. A cancelled or empty prompt returns a status other than
        ' OK, and the grids are then left as they are.
        Dim oSelRes As PromptSelectionResult = oEd.GetSelection()

        If oSelRes.Status = PromptStatus.OK Then

            For o = 0 To oSelRes.Value.Count - 1

                For q = 0 To grdPipe.RowCount - 1

                    ' A pick matches either the pipe itself or its entry in the profile-view ID
                    ' column, so picking in plan or in profile selects the same row. Exit For
                    ' stops at the first match, so each pick selects at most one pipe row.
                    If grdPipe.Item(colPIds.Index, q).Value = oSelRes.Value(o).ObjectId Or grdPipe.Item(pProfIDS.Index, q).Value = oSelRes.Value(o).ObjectId Then
                        grdPipe.Rows(q).Selected = True
                        Exit For
                    End If
                Next

                ' The same pick is also checked against the structures, since a selection can mix
                ' pipes and structures.
                For q = 0 To grdStruct.RowCount - 1
                    If grdStruct.Item(colSIDS.Index, q).Value = oSelRes.Value(o).ObjectId Or grdStruct.Item(cProfIDS.Index, q).Value = oSelRes.Value(o).ObjectId Then
                        grdStruct.Rows(q).Selected = True
                        Exit For
                    End If
                Next

            Next

        End If

    End Sub

End Class
