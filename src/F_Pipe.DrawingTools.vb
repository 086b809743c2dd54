' Event handlers of a form that work on the active drawing and on two grids: grdPipe holds pipe
' rows and grdStruct holds structure rows. Drawing commands prompt in the active document's editor
' and open objects in a transaction. Where a grid shows a property they change, they write the new
' value back into the matching row. Structure rows hold object ids in colSIDS and plan coordinates
' in colSX and colSY, which link the grid selection to drawing objects. Grid-only handlers select
' rows with equal values or total lengths and counts per type.
Imports Microsoft.VisualBasic.Interaction

Imports System.Drawing.Drawing2D

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.Civil.DatabaseServices


Partial Public Class F_Pipe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks an entity and three pairs of points, a source and a target in each pair, and shows
    ''' each pair as a temporary line. It then transforms the entity so that the first source point
    ''' lands on the first target point and the source directions turn toward the target directions.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim peo As New PromptEntityOptions("Выберите примитив : ")
        Dim per As PromptEntityResult = ed.GetEntity(peo)
        If per.Status <> PromptStatus.OK Then Exit Sub
        Dim id As ObjectId = per.ObjectId
        ' Picked points arrive in UCS coordinates; this matrix converts them to world coordinates
        ' before use.
        Dim m1 As Matrix3d = ed.CurrentUserCoordinateSystem

        Dim p1F, p1T, p2F, p2T, p3F, p3T As Point3d
        p1F = Point3d.Origin
        p1T = Point3d.Origin
        p2F = Point3d.Origin
        p2T = Point3d.Origin
        p3F = Point3d.Origin
        p3T = Point3d.Origin

        Dim ppr As PromptPointResult

        ppr = ed.GetPoint(New PromptPointOptions("Первая исходная точка"))
        If ppr.Status <> PromptStatus.OK Then Exit Sub
        p1F = ppr.Value.TransformBy(m1)
        ppr = ed.GetPoint(New PromptPointOptions("Первая целевая точка"))
        If ppr.Status <> PromptStatus.OK Then Exit Sub
        p1T = ppr.Value.TransformBy(m1)

        ' An empty collection means all viewports; the same instance must be passed again when the
        ' lines are erased.
        Dim ic As New IntegerCollection
        Dim l1 As New Line(p1F, p1T)
        Autodesk.AutoCAD.GraphicsInterface.TransientManager.CurrentTransientManager.AddTransient(l1, _
                                Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.DirectShortTerm, _
                                128, ic)

        ppr = ed.GetPoint(New PromptPointOptions("Вторая исходная точка"))
        ' Cancelling after the first pair skips the transform and goes straight to removing the
        ' preview lines.
        If ppr.Status <> PromptStatus.OK Then GoTo 10
        p2F = ppr.Value.TransformBy(m1)
        ppr = ed.GetPoint(New PromptPointOptions("Вторая целевая точка"))
        If ppr.Status <> PromptStatus.OK Then GoTo 10
        p2T = ppr.Value.TransformBy(m1)

        Dim l2 As New Line(p2F, p2T)
        Autodesk.AutoCAD.GraphicsInterface.TransientManager.CurrentTransientManager.AddTransient(l2, _
                                Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.DirectShortTerm, _
                                128, ic)
        ppr = ed.GetPoint(New PromptPointOptions("Третья исходная точка"))
        If ppr.Status <> PromptStatus.OK Then GoTo 10
        p3F = ppr.Value.TransformBy(m1)
        ppr = ed.GetPoint(New PromptPointOptions("Третья целевая точка"))
        If ppr.Status <> PromptStatus.OK Then GoTo 10
        p3T = ppr.Value.TransformBy(m1)

        Dim l3 As New Line(p3F, p3T)
        Autodesk.AutoCAD.GraphicsInterface.TransientManager.CurrentTransientManager.AddTransient(l3, _
                                Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.DirectShortTerm, _
                                128, ic)
        Try
            Dim p1 As Point3d = p1F
            ' The source frame: v1 and v2 run from the first source point to the other two, and v3
            ' is their normal. The three source points must not be collinear, or v3 is zero.
            Dim v1 As Vector3d = p2F - p1F
            Dim v2 As Vector3d = p3F - p1F
            Dim v3 As Vector3d = v1.CrossProduct(v2)

            Dim pT1 As Point3d = p1T
            ' Target axes take only their direction from the target points and keep the source
            ' lengths. Example: sources (0,0,0), (10,0,0), (0,5,0) and targets (100,100,0),
            ' (100,200,0), (50,100,0) give vT1=(0,10,0) and vT2=(-5,0,0), which is a 90 degree
            ' turn about Z plus a shift of (100,100).
            Dim vT1 As Vector3d = (p2T - p1T).GetNormal * v1.Length
            Dim vT2 As Vector3d = (p3T - p1T).GetNormal * v2.Length
            Dim vT3 As Vector3d = vT1.CrossProduct(vT2)

            Dim m As Matrix3d
            ' If the angle between the target directions differs from the source angle, the
            ' mapping also shears the entity.
            m = Matrix3d.AlignCoordinateSystem(p1, v1, v2, v3, pT1, vT1, vT2, vT3)
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = CType(tr.GetObject(id, OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)
                ent.TransformBy(m)
                tr.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime errors are caught here; after printing one, control falls
            ' through to the cleanup.
            ed.WriteMessage(ex.Message)
        End Try

        ' The preview lines are erased and disposed after the transform has been tried, whether it
        ' succeeded or not, and when a later point prompt is cancelled; a line not yet drawn is Nothing.
10:     Autodesk.AutoCAD.GraphicsInterface.TransientManager.CurrentTransientManager.EraseTransient(l1, ic)
        l1.Dispose()
        If l2 IsNot Nothing Then Autodesk.AutoCAD.GraphicsInterface.TransientManager.CurrentTransientManager.EraseTransient(l2, ic) : l2.Dispose()
        If l3 IsNot Nothing Then Autodesk.AutoCAD.GraphicsInterface.TransientManager.CurrentTransientManager.EraseTransient(l3, ic) : l3.Dispose()
    End Sub

    ''' <summary>
    ''' Asks for a polyline and a segment number and highlights that segment as an edge subentity;
    ''' nothing is written to the drawing.
    ''' </summary>
    Private Sub tsPLineSegm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim peo As New PromptEntityOptions(vbLf & "Выберите полилинию: ")
        peo.SetRejectMessage(vbLf & "Должна быть полилиния...")
        peo.AddAllowedClass(GetType(Polyline), True)
        Dim per As PromptEntityResult = ed.GetEntity(peo)
        If per.Status <> PromptStatus.OK Then Exit Sub

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim p As Polyline = CType(tr.GetObject(per.ObjectId, OpenMode.ForRead), Polyline)

            Dim nSegm As Integer = p.NumberOfVertices
            ' An open polyline has one segment fewer than vertices; a closed one has as many.
            If Not p.Closed Then nSegm -= 1
            ' Example: an open polyline with 4 vertices allows segments 1-3, and a closed one
            ' allows 1-4; the prompt limits enforce this range.
            Dim pio As New PromptIntegerOptions(vbLf & "Введите номер сегмента [1-" & nSegm.ToString & "] :")
            pio.LowerLimit = 1
            pio.UpperLimit = nSegm
            Dim pir As PromptIntegerResult = ed.GetInteger(pio)
            If pir.Status <> PromptStatus.OK Then Exit Sub

            ' The entered number is used unchanged as the edge index of the subentity path.
            Dim fsp As New FullSubentityPath(New ObjectId() {p.Id}, New SubentityId(SubentityType.Edge, New System.IntPtr(pir.Value)))
            p.Highlight(fsp, True)


            tr.Commit()
        End Using


        ed.UpdateTiledViewportsFromDatabase()
    End Sub

    ''' <summary>
    ''' Selects every pipe row whose value in the current cell's column equals the current cell's
    ''' value. With tsNewSelect checked, the selections in both grids are cleared first; otherwise
    ''' matches are added to the existing selection. The test uses Visual Basic's late-bound = on
    ''' Object values.
    ''' </summary>
    Private Sub pSelAnalog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pSelAnalog.Click
        If tsNewSelect.Checked Then
            For Each row As DataGridViewRow In grdPipe.SelectedRows
                row.Selected = False
            Next
            For Each row As DataGridViewRow In grdStruct.SelectedRows
                row.Selected = False
            Next
        End If
        Dim v As Object
        Dim C As Integer
        v = grdPipe.CurrentCell.Value
        C = grdPipe.CurrentCell.ColumnIndex
        For R As Integer = 0 To grdPipe.RowCount - 1
            If grdPipe.Rows(R).Cells(C).Value = v Then
                grdPipe.Rows(R).Selected = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Does the same matching for structure rows; with tsNewSelect checked only grdStruct's
    ''' selection is cleared, so the pipe selection stays.
    ''' </summary>
    Private Sub cSelAnalog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cSelAnalog.Click
        If tsNewSelect.Checked Then
            For Each row As DataGridViewRow In grdStruct.SelectedRows
                row.Selected = False
            Next
        End If
        Dim v As Object
        Dim C As Integer
        v = grdStruct.CurrentCell.Value
        C = grdStruct.CurrentCell.ColumnIndex
        For R As Integer = 0 To grdStruct.RowCount - 1
            If grdStruct.Rows(R).Cells(C).Value = v Then
                grdStruct.Rows(R).Selected = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads a radius and calls adCircle once for each selected structure row, at that row's colSX
    ''' and colSY with Z set to 0. Non-numeric input, or the empty string returned on cancel, does
    ''' nothing.
    ''' </summary>
    Private Sub tscMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tscMark.Click
        Dim r As Object = InputBox("Укажите радиус окружности", "Пометить выбранные колодцы")
        If IsNumeric(r) Then
            Dim p As Point3d
            For I = 0 To grdStruct.SelectedRows.Count - 1
                p = New Point3d(grdStruct(colSX.Index, grdStruct.SelectedRows(I).Index).Value, grdStruct(colSY.Index, grdStruct.SelectedRows(I).Index).Value, 0)
                adCircle(p, r)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a summary of visible rows: 2D and 3D pipe lengths per pipe type, then structure
    ''' counts per style, and shows it in a message box. Each grid is first sorted by its type
    ''' column so that equal types form consecutive runs, and the grid stays sorted afterwards.
    ''' </summary>
    Private Sub КалькуляцияToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles КалькуляцияToolStripMenuItem.Click
        Dim s As String = "Трубы:"
        Dim ltype As String = ""
        Dim d(1) As Double
        If grdPipe.RowCount > 0 Then
            grdPipe.Sort(colPTip, System.ComponentModel.ListSortDirection.Ascending)
            ' Sums run until the type changes; then the finished run is appended and the sums
            ' restart from the current row. Example: visible rows A 3, A 4, B 5 (2D) give A 7.00
            ' and B 5.00. Hidden rows are skipped, but the first run's type comes from row 0 even
            ' if that row is hidden.
            ltype = grdPipe(colPTip.Index, 0).Value
            For r As Integer = 0 To grdPipe.RowCount - 1
                If grdPipe.Rows(r).Visible Then
                    If ltype = grdPipe(colPTip.Index, r).Value Then
                        d(0) = d(0) + grdPipe(colPDlina2.Index, r).Value
                        d(1) = d(1) + grdPipe(colDlina3.Index, r).Value
                    Else
                        s = s & vbCrLf & ltype & vbCrLf & _
                                " 2D длина " & FormatNumber(d(0), 2) & vbCrLf & _
                                " 3D длина " & FormatNumber(d(1), 2) & "м."
                        d(0) = grdPipe(colPDlina2.Index, r).Value
                        d(1) = grdPipe(colDlina3.Index, r).Value
                        ltype = grdPipe(colPTip.Index, grdPipe.Rows(r).Index).Value
                    End If
                End If
            Next
            ' The last run is appended only when its 2D total is positive.
            If d(0) > 0 Then s = s & vbCrLf & ltype & vbCrLf & _
                                " 2D длина " & FormatNumber(d(0), 2) & vbCrLf & _
                                " 3D длина " & FormatNumber(d(1), 2) & "м." & vbCrLf
        End If
        s = s & vbCrLf & "Колодцы:"
        d(0) = 0
        d(1) = 0
        If grdStruct.RowCount > 0 Then
            grdStruct.Sort(colSStyle, System.ComponentModel.ListSortDirection.Ascending)
            ltype = grdStruct(colSStyle.Index, 0).Value
            For r As Integer = 0 To grdStruct.RowCount - 1
                If grdStruct.Rows(r).Visible Then
                    If ltype = grdStruct(colSStyle.Index, r).Value Then
                        d(0) = d(0) + 1
                    Else
                        ' d(0) is the count of the run just finished; the new run starts at 1 for
                        ' the current row.
                        s = s & vbCrLf & ltype & " - " & d(0) & "шт."
                        d(0) = 1
                        ltype = grdStruct(colSStyle.Index, grdStruct.Rows(r).Index).Value
                    End If
                End If
            Next
            If d(0) > 0 Then s = s & vbCrLf & ltype & " - " & d(0) & "шт."
        End If
        MsgBox(s, MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Sets every selected structure's rotation to the entered angle. The object stores it in
    ''' radians, and colSRotation gets the value as entered in degrees.
    ''' </summary>
    Private Sub УголПоворотаToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles УголПоворотаToolStripMenuItem.Click
        Dim r As Object = InputBox("Укажите угол поворота", "Угол поворота")
        If IsNumeric(r) Then
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim st As [Structure]
            ' The document lock allows the database to be written from this form event.
            Using docLock = doc.LockDocument(),
                  tr As Transaction = db.TransactionManager.StartTransaction
                Try
                    For I = 0 To grdStruct.SelectedRows.Count - 1
                        ' The flags skip erased objects and force-open structures on locked
                        ' layers.
                        st = tr.GetObject(grdStruct(colSIDS.Index, grdStruct.SelectedRows(I).Index).Value, OpenMode.ForWrite, False, True)
                        st.Rotation = r * Math.PI / 180
                        grdStruct(colSRotation.Index, grdStruct.SelectedRows(I).Index).Value = r
                    Next
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                ' The commit runs even after a caught error, so rows handled before the failing
                ' one keep their new rotation in both the drawing and the grid.
                tr.Commit()
            End Using
        Else
            MsgBox("Не число")
        End If
    End Sub

    ''' <summary>
    ''' Repeats until the selection prompt is cancelled. Each pick of a part in a profile view leads
    ''' to its model part: a structure is renamed through its Description, and a pipe gets a new
    ''' slope by moving one end's elevation. Each pass commits its own transaction.
    ''' </summary>
    Private Sub РедактироватьНаПрофилеToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles РедактироватьНаПрофилеToolStripMenuItem.Click
        While True
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim peo As New PromptEntityOptions(vbLf & "Выберите часть сети на виде профиля: ")
            peo.SetRejectMessage(vbLf & "Только части сети на виде профиля!")
            peo.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.ProfileViewPart), True)
            Dim per As PromptEntityResult = ed.GetEntity(peo)
            If per.Status <> PromptStatus.OK Then Exit While
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            Using docLock = doc.LockDocument(),
                  tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim pvprt As Autodesk.Civil.DatabaseServices.ProfileViewPart = CType(tr.GetObject(per.ObjectId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ProfileViewPart)
                Dim po As Part = CType(tr.GetObject(pvprt.ModelPartId, OpenMode.ForRead), Part)
                Dim pvids As ObjectIdCollection = po.GetProfileViewsDisplayingMe()
                Try
                    ' This conversion throws when the part is not a structure, which sends control
                    ' to the pipe branch.
                    Dim po1 As [Structure] = po
                    Dim sName As String = InputBox("Укажите новое имя '" & po1.Description & "'", "Переименовать колодец", po1.Description)
                    ' An empty answer, which InputBox also returns on cancel, leaves the name
                    ' unchanged.
                    If sName <> "" Then

                        ' The part was opened for read, so it is upgraded for the write and
                        ' downgraded afterwards.
                        po1.UpgradeOpen()
                        po1.Description = sName
                        po1.DowngradeOpen()
                        ' Updates colSPrim in the first grid row whose stored id matches the
                        ' renamed structure.
                        For I = 0 To grdStruct.RowCount - 1
                            If po1.ObjectId = grdStruct(colSIDS.Index, I).Value Then
                                grdStruct(colSPrim.Index, I).Value = sName
                                Exit For
                            End If
                        Next
                    End If
                Catch ex1 As Exception
                    Try
                        ' A part that is neither a structure nor a pipe fails this conversion and
                        ' ends the loop; the transaction is then disposed without a commit.
                        Dim po2 As Pipe = po
                        Dim r2 As Object = InputBox("Уклон трубы от начала к концу." & vbCrLf & _
                                           "Отрицательное значение - от конца к началу", "Уклон трубы")
                        If IsNumeric(r2) Then
                            Try
                                Dim newP As Point3d
                                ' The horizontal length between the ends, ignoring elevation; the
                                ' slope is taken per thousand of this length.
                                Dim dl2D As Double = Math.Pow( _
                                                        Math.Pow(po2.StartPoint.Coordinate(0) - po2.EndPoint.Coordinate(0), 2) + _
                                                        Math.Pow(po2.StartPoint.Coordinate(1) - po2.EndPoint.Coordinate(1), 2), 0.5)
                                po2.UpgradeOpen()
                                ' A positive slope keeps the start and lowers the end: 5 over 50
                                ' units puts the end 0.25 below the start. Zero or a negative
                                ' slope keeps the end and sets the start from it: -5 over 50 puts
                                ' the start 0.25 below the end, and 0 makes the pipe level.
                                If r2 > 0 Then
                                    newP = New Point3d(po2.EndPoint.Coordinate(0), _
                                                       po2.EndPoint.Coordinate(1), _
                                                       po2.StartPoint.Coordinate(2) - r2 * dl2D / 1000)
                                    po2.EndPoint = newP
                                Else
                                    newP = New Point3d(po2.StartPoint.Coordinate(0), _
                                                       po2.StartPoint.Coordinate(1), _
                                                       po2.EndPoint.Coordinate(2) + r2 * dl2D / 1000)
                                    po2.StartPoint = newP
                                End If
                                po2.DowngradeOpen()

                            Catch ex2 As Exception
                                MsgBox(ex2.Message)
                            End Try
                        Else
                            MsgBox("Не число")
                        End If
                    Catch ex2 As Exception
                        Exit While
                    End Try
                End Try
                tr.Commit()
            End Using
        End While
    End Sub


End Class
