' A Civil 3D dialog that lists the drawing's pipe networks and structure styles, lets the user
' tick some of each, and fills grdData with one row of sizes and depths for every structure in a
' ticked network whose style is ticked. Load fills the two selection grids through upd and sets
' the combo defaults; tsGo builds the data rows, tsSort adds a key in column 20 and sorts by it,
' and tsExport writes the rows as semicolon-separated lines. Every handler relies on the same
' grdData cell layout and treats the grid's last row as the empty new-row placeholder.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Public Class F_Vybor
    ''' <summary>
    ''' Newline-terminated list of the ticked style names, rebuilt at the start of each tsGo run and
    ''' read only inside that run's structure loop.
    ''' </summary>
    Dim styles As String
    ''' <summary>
    ''' Row highlight colour set by CellMouseMove; CellMouseLeave puts the row back to white.
    ''' </summary>
    Dim DefColor As Color = Color.LightBlue
    ''' <summary>
    ''' DoubleBuffered is protected on Control, so it is set through reflection with the NonPublic
    ''' and SetProperty flags; it is applied to grdData, whose headers are painted by hand.
    ''' </summary>
    Public Shared Sub SetDoubleBuffered(ByVal control As Control)

        'This is a hack using reflection to set the protected Double Buffered Property 

        GetType(Control).InvokeMember("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.SetProperty, Nothing, control, New Object() {True})
    End Sub

    ''' <summary>
    ''' The selection grids are filled before the combo defaults are set; the fixed indices assume
    ''' each combo's item list is long enough (cmbS needs at least nine items, cmbU4 at least
    ''' twelve).
    ''' </summary>
    Private Sub F_Vybor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetDoubleBuffered(grdData)
        upd()
        cmbS.SelectedIndex = 8
        cmbTip.SelectedIndex = 0
        cmbN.SelectedIndex = 0
        cmbRL.SelectedIndex = 0
        cmbS1.SelectedIndex = 1
        cmbS3.SelectedIndex = 2
        cmbS4.SelectedIndex = 3
        cmbU1.SelectedIndex = 0
        cmbU3.SelectedIndex = 9
        cmbU4.SelectedIndex = 11
    End Sub

    Private Sub tsUpd_Click(sender As Object, e As EventArgs) Handles tsUpd.Click
        upd()
    End Sub
    ''' <summary>
    ''' Rebuilds both selection grids as (unchecked box, name, ObjectId) rows, so any ticks are
    ''' lost; tsGo later reads the tick from Cells(0) and the id from Cells(2). Both transactions
    ''' only read and are disposed without commit.
    ''' </summary>
    Private Sub upd()
        grdNetwork.Rows.Clear()
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim doc As CivilDocument = CivilApplication.ActiveDocument
            For Each NetworkId As ObjectId In doc.GetPipeNetworkIds
                Dim network1 As Network = CType(tr.GetObject(NetworkId, OpenMode.ForRead), Network)
                grdNetwork.Rows.Add(False, network1.Name, network1.ObjectId)
            Next
        End Using
        ' Sorting by the name column gives an alphabetical list whatever order the database
        ' returns.
        grdNetwork.Sort(grdNetwork.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        grdStyle.Rows.Clear()
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim doc As CivilDocument = CivilApplication.ActiveDocument
            For Each styleId As ObjectId In doc.Styles.StructureStyles
                Dim tmpStyle As StructureStyle = tr.GetObject(styleId, OpenMode.ForRead)
                grdStyle.Rows.Add(False, tmpStyle.Name, tmpStyle.ObjectId)
            Next
        End Using
        grdStyle.Sort(grdStyle.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
    End Sub


    ''' <summary>
    ''' Each run starts from an empty data grid, so sorts and edits from an earlier run are
    ''' discarded.
    ''' </summary>
    Private Sub tsGo_Click(sender As Object, e As EventArgs) Handles tsGo.Click
        grdData.Rows.Clear()


        ' EndEdit commits a checkbox still in edit mode; without it the last click would not yet
        ' be in Cells(0).Value.
        grdNetwork.EndEdit()
        grdStyle.EndEdit()

        ' Each ticked name is appended with a trailing newline, e.g. "A" and "B" give
        ' "A\r\nB\r\n", which the Contains test below depends on.
        styles = ""
        For rr As Integer = 0 To grdStyle.Rows.Count - 1
            If grdStyle.Rows(rr).Cells(0).Value = True Then styles = styles & grdStyle.Rows(rr).Cells(1).Value & vbNewLine
        Next

        For r As Integer = 0 To grdNetwork.Rows.Count - 1

            If grdNetwork.Rows(r).Cells(0).Value = True Then


                ' One transaction per ticked network; it only reads and is never committed.
                Using tr As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                    Dim objectId As ObjectId = grdNetwork.Rows(r).Cells(2).Value
                    Dim oNetwork As Network = TryCast(tr.GetObject(objectId, OpenMode.ForRead), Network)
                    Dim structids As ObjectIdCollection = oNetwork.GetStructureIds()
                    For counter As Integer = 0 To structids.Count - 1
                        ' The two extra arguments skip erased objects and open structures even on
                        ' locked layers.
                        Dim oStructure As [Structure] = TryCast(tr.GetObject(structids(counter), OpenMode.ForRead, False, True), [Structure])
                        ' styles holds the checked style names, one per line. A structure passes
                        ' when its style name is one of those lines.
                        If (vbNewLine & styles).Contains(vbNewLine & oStructure.StyleName & vbNewLine) Then
                            ' The row number is Rows.Count before the add, which still counts the
                            ' placeholder, so numbering starts at 1. Cells 4 to 13 start empty and
                            ' are filled below; cells 14 to 17 copy the current texts of cmbS,
                            ' cmbTip, cmbN and cmbRL.
                            grdData.Rows.Add(grdData.Rows.Count, oStructure.Name, oStructure.Description, oStructure.ConnectedPipesCount, "", "", "", "", "", "", "", "", "", "", cmbS.Text, cmbTip.Text, cmbN.Text, cmbRL.Text)
                            For cpc As Integer = 0 To Math.Min(oStructure.ConnectedPipesCount, 5) - 1
                                ' Rows.Count - 2 is the row just added, because the last row is
                                ' the placeholder. Cells 4 to 8 hold pipes 1 to 5 (further pipes
                                ' have no cell), and the wall thickness is converted from metres to mm.
                                grdData.Rows(grdData.Rows.Count - 2).Cells(4 + cpc).Value = PipeDiametr(oStructure.ConnectedPipe(cpc)) & "x" & oStructure.PipeWallThickness(cpc) * 1000
                            Next
                            ' FormatNumber rounds to two decimals as a string, and the
                            ' multiplication turns it back into millimetres, e.g. 1.0 gives "1.00"
                            ' and then 1000; if reading or converting fails, 1000 is stored.
                            Try
                                grdData.Rows(grdData.Rows.Count - 2).Cells(9).Value = FormatNumber(oStructure.DiameterOrWidth, 2) * 1000
                            Catch ex As Exception
                                grdData.Rows(grdData.Rows.Count - 2).Cells(9).Value = 1000
                            End Try
                            ' Depth in mm less the numGorlo value, rounded by CLng and then
                            ' floored to a multiple of 300 by integer division; e.g. 2.45 with
                            ' numGorlo 500 gives 2450 - 500 = 1950, 1950 \ 300 = 6, so 1800. On
                            ' failure 1500 is stored.
                            Try
                                grdData.Rows(grdData.Rows.Count - 2).Cells(10).Value = (CLng(((oStructure.PipeLowestBottomDepth * 1000) - numGorlo.Value)) \ 300) * 300

                            Catch ex As Exception
                                grdData.Rows(grdData.Rows.Count - 2).Cells(10).Value = 1500
                            End Try

                            Try
                                ' With no pipes the plain lowest bottom depth is used; otherwise
                                ' the first pipe's wall thickness is subtracted, e.g. 2.45 - 0.05
                                ' gives 2400. Any failure leaves the cell empty.
                                If oStructure.ConnectedPipesCount = 0 Then
                                    grdData.Rows(grdData.Rows.Count - 2).Cells(11).Value = FormatNumber(oStructure.PipeLowestBottomDepth, 2) * 1000
                                Else
                                    grdData.Rows(grdData.Rows.Count - 2).Cells(11).Value = FormatNumber(oStructure.PipeLowestBottomDepth - oStructure.PipeWallThickness(0), 2) * 1000
                                End If
                            Catch ex As Exception
                            End Try


                            Try
                                ' Surface adjustment and, below, sump depth are stored in mm the
                                ' same way; a failure leaves the cell blank rather than a default.
                                grdData.Rows(grdData.Rows.Count - 2).Cells(12).Value = FormatNumber(oStructure.SurfaceAdjustmentValue, 2) * 1000

                            Catch ex As Exception
                            End Try
                            Try
                                grdData.Rows(grdData.Rows.Count - 2).Cells(13).Value = FormatNumber(oStructure.SumpDepth, 2) * 1000
                            Catch ex As Exception
                            End Try

                            ' Picks the combo pair by pipe count: 0 to 2 use cmbS1 and cmbU1, 3
                            ' uses cmbS3 and cmbU3, 4 to 10 use cmbS4 and cmbU4; a structure with
                            ' more than 10 pipes leaves cells 18 and 19 empty.
                            Select Case oStructure.ConnectedPipesCount
                                Case 0 To 2
                                    grdData.Rows(grdData.Rows.Count - 2).Cells(18).Value = cmbS1.Text
                                    grdData.Rows(grdData.Rows.Count - 2).Cells(19).Value = cmbU1.Text

                                Case 3
                                    grdData.Rows(grdData.Rows.Count - 2).Cells(18).Value = cmbS3.Text
                                    grdData.Rows(grdData.Rows.Count - 2).Cells(19).Value = cmbU3.Text

                                Case 4 To 10
                                    grdData.Rows(grdData.Rows.Count - 2).Cells(18).Value = cmbS4.Text
                                    grdData.Rows(grdData.Rows.Count - 2).Cells(19).Value = cmbU4.Text

                            End Select

                        End If
                    Next
                End Using
            End If
        Next

    End Sub


    ''' <summary>
    ''' Only column header cells (row -1, excluding the row-header column) are drawn here; every
    ''' other cell keeps default painting because e.Handled stays False.
    ''' </summary>
    Private Sub grdData_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles grdData.CellPainting
        Dim drawFormat As StringFormat = New StringFormat()

        drawFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft Or StringFormatFlags.DirectionVertical
        drawFormat.LineAlignment = StringAlignment.Center
        drawFormat.Alignment = StringAlignment.Center
        If e.RowIndex = -1 AndAlso e.ColumnIndex > -1 Then
            e.PaintBackground(e.ClipBounds, False)
            ' The graphics container isolates the translate and rotate so they are undone by
            ' EndContainer and do not affect later cells.
            Dim state As System.Drawing.Drawing2D.GraphicsContainer = e.Graphics.BeginContainer(e.Graphics.ClipBounds, e.Graphics.ClipBounds, GraphicsUnit.Pixel)
            ' Moving the origin to the cell's right edge and rotating by 180 degrees, combined
            ' with the vertical right-to-left flags, draws the header text vertically and centred
            ' in the cell.
            e.Graphics.TranslateTransform(e.CellBounds.Right, CSng(e.CellBounds.Height))
            e.Graphics.RotateTransform(180)
            ' The header font is one point larger than the form's font and is created and disposed
            ' on each header paint.
            Dim headerFont As New Font(Font.Name, Font.Size + 1, FontStyle.Regular)
            e.Graphics.DrawString(grdData.Columns(e.ColumnIndex).HeaderText, headerFont, Brushes.Blue, New Rectangle(0, 0, e.CellBounds.Width,
                                                                                                                                                            e.CellBounds.Height), drawFormat)
            headerFont.Dispose()
            e.Graphics.EndContainer(state)
            ' Marking the event handled stops the grid from drawing its own horizontal header text
            ' over the rotated one.
            e.Handled = True
        End If
        drawFormat.Dispose()
    End Sub
    ''' <summary>
    ''' Builds a text sort key in column 20 from the first run of digits in the description (when
    ''' rbtnDescr is checked) or the name, so rows sort by number rather than by plain text; the
    ''' loops stop before the placeholder row.
    ''' </summary>
    Private Sub tsSort_Click(sender As Object, e As EventArgs) Handles tsSort.Click
        Dim maxlen As Integer = 0
        For i As Integer = 0 To grdData.RowCount - 2

            Try

                If rbtnDescr.Checked = True Then

                    Dim NumberPattern As String = "\d+"
                    Dim numbers As String() = (From M As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(grdData.Rows(i).Cells(2).Value, NumberPattern)
                                               Select M.Groups(0).Value).ToArray
                    ' With no digits, numbers(0) throws and the key becomes "0".
                    grdData.Rows(i).Cells(20).Value = numbers(0)
                Else

                    Dim NumberPattern As String = "\d+"
                    Dim numbers As String() = (From M As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(grdData.Rows(i).Cells(1).Value, NumberPattern)
                                               Select M.Groups(0).Value).ToArray
                    grdData.Rows(i).Cells(20).Value = numbers(0)
                End If

            Catch ex As System.Exception
                grdData.Rows(i).Cells(20).Value = "0"
            End Try
            ' Tracks the longest key so every key can be left-padded to the same length.
            If Len(grdData.Rows(i).Cells(20).Value) > maxlen Then maxlen = Len(grdData.Rows(i).Cells(20).Value)
        Next
        For i As Integer = 0 To grdData.RowCount - 2
            ' Zero-padding makes string order match numeric order, e.g. keys "12" and "3" with
            ' maxlen 2 become "12" and "03". The loop ends because no key is longer than maxlen.
            Do Until maxlen = Len(grdData.Rows(i).Cells(20).Value)
                grdData.Rows(i).Cells(20).Value = 0 & grdData.Rows(i).Cells(20).Value
            Loop
            ' A non-digit first character of the source text is put in front of the key, so rows
            ' group by that letter first: "K12" and "K3" become "K12" and "K03", and "K03" sorts
            ' first.
            If rbtnDescr.Checked = True Then
                ' Len is used as the condition, so an empty text is true only when its length is
                ' non-zero and then gets no prefix.
                If Len(grdData.Rows(i).Cells(2).Value) Then
                    If Not IsNumeric(Mid(grdData.Rows(i).Cells(2).Value, 1, 1)) Then
                        grdData.Rows(i).Cells(20).Value = Mid(grdData.Rows(i).Cells(2).Value, 1, 1) & grdData.Rows(i).Cells(20).Value
                    End If
                End If
            Else
                If Len(grdData.Rows(i).Cells(1).Value) Then
                    If Not IsNumeric(Mid(grdData.Rows(i).Cells(1).Value, 1, 1)) Then
                        grdData.Rows(i).Cells(20).Value = Mid(grdData.Rows(i).Cells(1).Value, 1, 1) & grdData.Rows(i).Cells(20).Value
                    End If
                End If
            End If

        Next

        grdData.Sort(grdData.Columns(20), System.ComponentModel.ListSortDirection.Ascending)
    End Sub

    Private Sub grdData_CellMouseLeave(sender As Object, e As DataGridViewCellEventArgs) Handles grdData.CellMouseLeave
        ' The header row and row-header column have index -1 and are excluded, so only data rows
        ' are highlighted.
        If Not e.ColumnIndex = -1 And Not e.RowIndex = -1 Then
            Try
                grdData.Rows(e.RowIndex).DefaultCellStyle.BackColor = System.Drawing.Color.White

            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub grdData_CellMouseMove(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdData.CellMouseMove
        If Not e.ColumnIndex = -1 And Not e.RowIndex = -1 Then
            Try
                grdData.Rows(e.RowIndex).DefaultCellStyle.BackColor = DefColor

            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A count of 1 means only the placeholder row exists, so there is nothing to write.
    ''' </summary>
    Private Sub tsExport_Click(sender As Object, e As EventArgs) Handles tsExport.Click
        If grdData.Rows.Count = 1 Then
            MsgBox("Не чего сохранять", MsgBoxStyle.Information)
            Exit Sub
        End If
        Dim getFile As New SaveFileDialog
        getFile.Filter = "Выборка водопроводных колодцев|*.vvk|Выборка канализационных колодцев|*.vkk"
        Dim vint As String = ""
        Dim Znach As String = ""
        If getFile.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' FilterIndex is 1-based: 1 is the .vvk entry and 2 the .vkk entry, and each writes
            ' its own field order.
            Select Case getFile.FilterIndex
                Case 1 'Водопровод
                    For i As Integer = 0 To grdData.Rows.Count - 2
                        If rbtnDescr.Checked = True Then
                            Znach = grdData.Rows(i).Cells(2).Value
                        Else
                            Znach = grdData.Rows(i).Cells(1).Value
                        End If
                        ' "\P" is the AutoCAD MText paragraph code; it and raw CR/LF become spaces
                        ' so each structure stays on one output line.
                        Znach = Replace(Znach, "\P", " ")
                        Znach = Replace(Znach, vbLf, " ")
                        Znach = Replace(Znach, vbCr, " ")

                        ' Records are joined with vbNewLine, so the first record has no leading
                        ' break and the file has no trailing one.
                        If i = 0 Then
                            vint = Znach
                        Else
                            vint = vint & vbNewLine & Znach
                        End If
                        ' In this layout an empty field sits between the name and the first pipe.
                        vint = vint & ";"
                        ' Val reads only the leading number, so a cell like "160x10" writes 160;
                        ' an empty or zero cell writes an empty field, so each pipe keeps a fixed
                        ' position.
                        If Not Val(grdData.Rows(i).Cells(4).Value) = 0 Then vint = vint & ";" & Val(grdData.Rows(i).Cells(4).Value) Else vint = vint & ";"
                        If Not Val(grdData.Rows(i).Cells(5).Value) = 0 Then vint = vint & ";" & Val(grdData.Rows(i).Cells(5).Value) Else vint = vint & ";"
                        If Not Val(grdData.Rows(i).Cells(6).Value) = 0 Then vint = vint & ";" & Val(grdData.Rows(i).Cells(6).Value) Else vint = vint & ";"
                        If Not Val(grdData.Rows(i).Cells(7).Value) = 0 Then vint = vint & ";" & Val(grdData.Rows(i).Cells(7).Value) Else vint = vint & ";"
                        If Not Val(grdData.Rows(i).Cells(8).Value) = 0 Then vint = vint & ";" & Val(grdData.Rows(i).Cells(8).Value) Else vint = vint & ";"

                        vint = vint & ";" & grdData.Rows(i).Cells(11).Value
                        vint = vint & ";" & grdData.Rows(i).Cells(14).Value
                        ' A literal "False" is written at this position in every record.
                        vint = vint & ";" & "False"
                        vint = vint & ";" & grdData.Rows(i).Cells(13).Value
                        vint = vint & ";" & grdData.Rows(i).Cells(19).Value
                        vint = vint & ";"
                        vint = vint & ";" & grdData.Rows(i).Cells(15).Value
                        vint = vint & ";" & grdData.Rows(i).Cells(16).Value
                        vint = vint & ";" & grdData.Rows(i).Cells(17).Value
                        ' Depths below 1500 are written as 1500; larger values are written as they
                        ' are.
                        If grdData.Rows(i).Cells(10).Value < 1500 Then
                            vint = vint & ";" & 1500
                        Else
                            vint = vint & ";" & grdData.Rows(i).Cells(10).Value
                        End If
                        vint = vint & ";" & grdData.Rows(i).Cells(9).Value
                        ' Each record ends with 13 empty fields.
                        For j As Integer = 0 To 12
                            vint = vint & ";"
                        Next
                    Next
                Case 2 'Канализация
                    For i As Integer = 0 To grdData.Rows.Count - 2


                        If rbtnDescr.Checked = True Then
                            Znach = grdData.Rows(i).Cells(2).Value
                        Else
                            Znach = grdData.Rows(i).Cells(1).Value
                        End If
                        Znach = Replace(Znach, "\P", " ")
                        Znach = Replace(Znach, vbLf, " ")
                        Znach = Replace(Znach, vbCr, " ")

                        If i = 0 Then
                            vint = Znach
                        Else
                            vint = vint & vbNewLine & Znach
                        End If
                        ' Here the extra empty field follows the first pipe instead of preceding
                        ' it, and column 10 is written without the 1500 floor.
                        If Not Val(grdData.Rows(i).Cells(4).Value) = 0 Then vint = vint & ";" & Val(grdData.Rows(i).Cells(4).Value) Else vint = vint & ";"
                        vint = vint & ";"
                        If Not Val(grdData.Rows(i).Cells(5).Value) = 0 Then vint = vint & ";" & Val(grdData.Rows(i).Cells(5).Value) Else vint = vint & ";"
                        If Not Val(grdData.Rows(i).Cells(6).Value) = 0 Then vint = vint & ";" & Val(grdData.Rows(i).Cells(6).Value) Else vint = vint & ";"
                        If Not Val(grdData.Rows(i).Cells(7).Value) = 0 Then vint = vint & ";" & Val(grdData.Rows(i).Cells(7).Value) Else vint = vint & ";"
                        If Not Val(grdData.Rows(i).Cells(8).Value) = 0 Then vint = vint & ";" & Val(grdData.Rows(i).Cells(8).Value) Else vint = vint & ";"

                        ' The fields after the pipes use a different order from the .vvk layout
                        ' and take the structure setting from cell 18 instead of cell 19.
                        vint = vint & ";" & grdData.Rows(i).Cells(11).Value
                        vint = vint & ";" & "False"
                        vint = vint & ";" & grdData.Rows(i).Cells(13).Value
                        vint = vint & ";" & grdData.Rows(i).Cells(14).Value
                        vint = vint & ";" & grdData.Rows(i).Cells(18).Value
                        vint = vint & ";" & grdData.Rows(i).Cells(15).Value
                        vint = vint & ";" & grdData.Rows(i).Cells(16).Value
                        vint = vint & ";" & grdData.Rows(i).Cells(17).Value
                        vint = vint & ";" & grdData.Rows(i).Cells(10).Value
                        vint = vint & ";" & grdData.Rows(i).Cells(9).Value
                        For j As Integer = 0 To 12
                            vint = vint & ";"
                        Next
                    Next
            End Select
            ' The whole text is built in memory and written in one call; append False replaces any
            ' existing file.
            My.Computer.FileSystem.WriteAllText(getFile.FileName, vint, False)
        End If
    End Sub
End Class
