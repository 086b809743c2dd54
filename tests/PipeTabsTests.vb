' Issue 5: CData_P's network table (F_Pipe), part 3: the labels tab, the numbering masks and
' renaming by pick, naming per alignment, and the alignment list (move, sort, export .csv). The
' drawing is data/pipetabs.drawing (its top says what it holds); handles below are its own.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

Public Class PipeTabsTests
    Inherits HostTest

    Private ReadOnly dwg As Database

    Public Sub New()
        dwg = HostSession.OpenDrawing(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "pipetabs.drawing")).Database
    End Sub

    Private Function Id(h As Long) As ObjectId
        Return dwg.GetObjectId(False, New Handle(h), 0)
    End Function

    Private Function Descr(h As Long) As String
        Return CType(Id(h).GetObject(OpenMode.ForRead), [Structure]).Description
    End Function

    Private Shared ReadOnly Property Picked As List(Of ObjectId)
        Get
            Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.ImpliedSelection
        End Get
    End Property

    ''' <summary>The form as CData_P opens it behind the licence check, its lists refreshed and the
    ''' network "Сеть 1" chosen.</summary>
    Private Shared Function OpenForm() As CData.F_Pipe
        Dim f As New CData.F_Pipe()
        f.Show()
        f.tsUpdate.PerformClick()
        f.cmbNetwork.SelectedIndex = 0
        Return f
    End Function

    ''' <summary>Shows the naming tab (index 3). Two ways Mono's WinForms differs from .NET's are
    ''' evened out here: its grid sorts a numeric column by parsing the formatted text (the station
    ''' format "ПК##0+#0.00" does not parse back), and its DataGridViewRow.Clone copies the cell
    ''' values and shares the row style, which .NET's does not (there the inserted start row has
    ''' no id, type, size or template, and a style of its own).</summary>
    Private Shared Sub ShowNamingTab(f As CData.F_Pipe)
        f.colNPK.DefaultCellStyle.Format = ""
        AddHandler f.grdImya.RowsAdded,
            Sub(s, e)
                If e.RowIndex <> 0 OrElse f.grdImya.Rows.Count = 1 Then Return
                f.grdImya.Rows(0).DefaultCellStyle = New DataGridViewCellStyle(f.grdImya.Rows(0).DefaultCellStyle)
                For Each c In {f.colNID, f.colNewName, f.colNTip, f.colNDiam, f.colNForm}
                    f.grdImya(c.Index, 0).Value = Nothing
                Next
            End Sub
        f.TabControl1.SelectedIndex = 3
    End Sub

    Private Shared Function Rows(g As DataGridView, ParamArray cols As DataGridViewColumn()) As String()
        Return g.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", cols.Select(Function(c) CStr(r.Cells(c.Index).Value)))).ToArray()
    End Function

    ' --- Labels tab ---

    <Fact>
    Public Sub LabelsTabListsThePickedPartsLabelsAndSelectsThem()
        Dim f = OpenForm()
        HostSession.Feed("30 33 40 20")
        f.StructL.PerformClick()
        Assert.Equal({Id(&H50), Id(&H51), Id(&H53), Id(&H52)}, f.grdLabel.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CType(r.Cells(f.colIDL.Index).Value, ObjectId)))
        Assert.Equal({"ВК-1|Метка колодца", "ВК-2|Метка колодца", "ВК-2|Метка трубы", "Т1|Метка трубы"}, Rows(f.grdLabel, f.colDescript, f.colNameL))
        Assert.Equal(New Point3d(11, 2, 0), f.grdLabel(f.colStartPointL.Index, 0).Value)
        Assert.Equal({Id(&H50), Id(&H51), Id(&H53), Id(&H52)}, Picked)

        ' All labels of the current row's style.
        f.grdLabel.CurrentCell = f.grdLabel(0, 1)
        f.ВыбратьАналогToolStripMenuItem.PerformClick()
        Assert.Equal({Id(&H50), Id(&H51)}, Picked)

        ' The selected rows become the drawing's selection.
        f.grdLabel.Rows(2).Selected = True
        f.grdLabel.Rows(3).Selected = True
        f.ВыделитьМеткиВЧертежеToolStripMenuItem.PerformClick()
        Assert.Equal({Id(&H52), Id(&H53)}, Picked.OrderBy(Function(i) i.Handle.Value))
        f.Close()
    End Sub

    <Fact>
    Public Sub LabelsTabTakesALabelPickedAloneAndEmptiesOnCancel()
        Dim f = OpenForm()
        HostSession.Feed("52")
        f.cLabel.PerformClick()
        Assert.Equal({"Метка|Метка трубы"}, Rows(f.grdLabel, f.colDescript, f.colNameL))
        Assert.Equal(New Point3d(55, 1, 0), f.grdLabel(f.colStartPointL.Index, 0).Value)

        HostSession.Feed("*Cancel*")
        f.PipeL.PerformClick()
        Assert.Equal(0, f.grdLabel.Rows.Count)
        Using d As New DialogAnswers("OK")
            f.ВыбратьАналогToolStripMenuItem.PerformClick()
            Assert.Equal({"Необходимо что бы в таблице меток были данные"}, d.Shown)
        End Using
        f.Close()
    End Sub

    ' --- Numbering (masks and renaming by pick) ---

    <Fact>
    Public Sub NumberingCountsMasksAndRenamesPickedStructures()
        Dim f = OpenForm()
        f.TabControl1.SelectedIndex = 2
        Assert.Equal("Найдено 6 колодцев", f.grpKolCount.Text)
        Assert.Equal("Найдено 1 колодцев", f.grpUgolCount.Text)
        Assert.Equal("Найдено 1 колодцев", f.grpPointCount.Text)

        ' In plan: the well template 2 with the counter 7.
        f.chkKol.Checked = False
        f.rbtnKol2.Checked = True
        f.txtKolNumb.Text = "7"
        HostSession.Feed("31")
        f.btnKolRename.PerformClick()
        Assert.Equal("ВК-7 ПГ", Descr(&H31))
        Assert.Equal("8", f.txtKolNumb.Text)

        ' In a profile view (its part of structure 31): the bend template 1, counter and value.
        f.txtUgolNumb.Text = "3"
        f.txtUgolVal.Text = "45"
        HostSession.Feed("61")
        f.btnUgolRename.PerformClick()
        Assert.Equal("Уг.-3\P45%%d", Descr(&H31))
        Assert.Equal("4", f.txtUgolNumb.Text)

        ' The point template 3 takes the letter at \@; the letter advances (in the host's
        ' Russian code page, as Asc and Chr use it).
        f.rbtnPoint3.Checked = True
        f.txtPointNumb.Text = "5"
        f.txtPointChr.Text = "К"
        HostSession.Feed("61")
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ru-RU")
        Try
            f.btnPointRename.PerformClick()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal("Т.-К", Descr(&H31))
        Assert.Equal("6", f.txtPointNumb.Text)
        Assert.Equal("Л", f.txtPointChr.Text)

        ' The counts are taken again from the grid when the tab opens.
        f.grdStruct(f.colSPrim.Index, 1).Value = "ВК-9"
        f.TabControl1.SelectedIndex = 0
        f.TabControl1.SelectedIndex = 2
        Assert.Equal("Найдено 7 колодцев", f.grpKolCount.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub NumberingGuardsBadMasksCounterTextAndWrongPicks()
        Dim f = OpenForm()
        f.TabControl1.SelectedIndex = 2
        f.txtUgolMask.Text = "Уг.-(\d"
        Assert.Equal("Ошибка", f.grpUgolCount.Text)

        f.txtKolNumb.Text = "12a"
        Assert.Equal("12", f.txtKolNumb.Text)
        f.txtKolNumb.Text = "abc"
        Assert.Equal("0", f.txtKolNumb.Text)

        ' A cancelled pick changes nothing.
        f.chkKol.Checked = False
        HostSession.Feed("*Cancel*")
        f.btnKolRename.PerformClick()
        Assert.Equal("т.-1", Descr(&H31))
        Assert.Equal("0", f.txtKolNumb.Text)

        ' A pipe's part in the profile view is not a structure: the message shows, the counter
        ' stays.
        HostSession.Feed("62")
        Using d As New DialogAnswers("OK")
            f.btnUgolRename.PerformClick()
            Assert.Single(d.Shown)
        End Using
        Assert.Equal("Т1", CType(Id(&H40).GetObject(OpenMode.ForRead), Pipe).Description)
        Assert.Equal("1", f.txtUgolNumb.Text)
        f.Close()
    End Sub

    ' --- Naming per alignment ---

    <Fact>
    Public Sub NamingTabNamesTheAlignmentsStructuresByStationAndRenames()
        Dim f = OpenForm()
        ShowNamingTab(f)
        f.cmbAligment.SelectedIndex = f.cmbAligment.FindStringExact("К2")
        Assert.Equal("Начальный индекс: колодец - 1, угол - 1, переход - 1", f.lblIndex.Text)
        ' A start row at the alignment's start (0,0), named and deep as structure 36 there.
        Assert.Equal({"|ВК-10|т.-1|0|0|0|0|1.61", "30|ВК-1|ВК-1|10|0|10.0000|0.0000|2.11", "31|т.-1|т.-2|50|0|50.0000|0.0000|",
                      "32|Уг.-1|Уг.-1\P90%%d|100|90|100.0000|0.0000|2.61", "33|ВК-2|ВК-2|160|0|100.0000|60.0000|3.11"},
                     f.grdImya.Rows.Cast(Of DataGridViewRow)().Select(Function(r) If(r.Cells(f.colNID.Index).Value Is Nothing, "", CType(r.Cells(f.colNID.Index).Value, ObjectId).Handle.ToString()) & "|" &
                        String.Join("|", {f.colNImya, f.colNewName, f.colNPK, f.colNUgol, f.colNX, f.colNY, f.colNDeth}.Select(Function(c) CStr(r.Cells(c.Index).Value)))))
        Assert.Equal({Drawing.Color.Yellow, Drawing.Color.LightBlue, Drawing.Color.Yellow, Drawing.Color.LightGreen, Drawing.Color.LightBlue}, f.grdImya.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.DefaultCellStyle.BackColor))
        Assert.Equal({"3", "2", "3"}, {f.txtNKol.Text, f.txtNUgol.Text, f.txtNPerehod.Text})

        f.btnRename.PerformClick()
        Assert.Equal({"ВК-1", "т.-2", "Уг.-1\P90%%d", "ВК-2", "ВК-10"}, {Descr(&H30), Descr(&H31), Descr(&H32), Descr(&H33), Descr(&H36)})
        Assert.True(f.btnRename.Enabled)
        f.Close()
    End Sub

    <Fact>
    Public Sub NamingTabAddsNoStartRowAtStationZeroAndNeedsItsTab()
        Dim f = OpenForm()
        f.txtNKol.Text = "5x"
        Assert.Equal("5", f.txtNKol.Text)
        f.cmbAligment.SelectedIndex = f.cmbAligment.FindStringExact("К2")
        Assert.Equal(0, f.grdImya.Rows.Count)

        ShowNamingTab(f)
        f.cmbAligment.SelectedIndex = f.cmbAligment.FindStringExact("К10")
        Assert.Equal({"ВК-3|ВК-5|0", "ВК-4|ВК-6|50"}, Rows(f.grdImya, f.colNImya, f.colNewName, f.colNPK))
        Assert.Equal("7", f.txtNKol.Text)

        ' No structure on "Сброс": the message shows, the grid stays empty, the counters are kept.
        Using d As New DialogAnswers("OK")
            f.cmbAligment.SelectedIndex = f.cmbAligment.FindStringExact("Сброс")
            Assert.Single(d.Shown)
        End Using
        Assert.Equal(0, f.grdImya.Rows.Count)
        Assert.Equal({"7", "1", "1"}, {f.txtNKol.Text, f.txtNUgol.Text, f.txtNPerehod.Text})
        f.Close()
    End Sub

    ' --- Alignment list ---

    <Fact>
    Public Sub AlignmentListMovesSortsAndExportsCheckedAlignments()
        Dim f = OpenForm()
        ShowNamingTab(f)
        Assert.Equal({"Б1", "К10", "К2", "Сброс"}, Rows(f.grdAlign, f.colTrassa))
        f.grdAlign.ClearSelection()
        f.grdAlign.Rows(3).Selected = True
        f.ToolStripButton1.PerformClick()
        Assert.Equal({"Б1", "К10", "Сброс", "К2"}, Rows(f.grdAlign, f.colTrassa))

        ' The key: the leading letter and the first number padded to the longest; no digits give 0.
        f.ToolStripButton3.PerformClick()
        Assert.Equal({"Б1|Б01", "К2|К02", "К10|К10", "Сброс|С00"}, Rows(f.grdAlign, f.colTrassa, f.colNAS))

        f.grdAlign(0, 1).Value = True
        f.grdAlign(0, 2).Value = True
        ' "Сброс" (no structures) ticked last, as by the mouse: its box is still being edited.
        f.grdAlign.CurrentCell = f.grdAlign(0, 3)
        f.grdAlign.BeginEdit(False)
        CType(f.grdAlign(0, 3), DataGridViewCheckBoxCell).EditingCellFormattedValue = True
        f.grdAlign.NotifyCurrentCellDirty(True)
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "pipetabs-" & Guid.NewGuid().ToString("N") & ".csv")
        Dim t As New Timer() With {.Interval = 50}
        Dim d As DialogAnswers = Nothing
        AddHandler t.Tick,
            Sub()
                ' Mono's save dialog: type the name into its file name box and press Save.
                Dim dlg = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Modal)
                If dlg Is Nothing Then Return
                t.Stop()
                dlg.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                CType(dlg.AcceptButton, Button).PerformClick()
                d = New DialogAnswers("OK")
            End Sub
        t.Start()
        f.ToolStripButton4.PerformClick()
        t.Dispose()
        d.Dispose()
        ' "Сброс" has no structures: its naming fails with a message, its section stays empty.
        Assert.Single(d.Shown)
        Assert.Equal("Участок К2" & vbCrLf & "ВК-10;0;;1.61;1.61" & vbCrLf & "ВК-1;10;1;2.11;2.11" & vbCrLf & "т.-1;50;0;;" & vbCrLf &
                     "Уг.-1;100;0;2.61;2.61" & vbCrLf & "ВК-2;160;1;3.11;3.11" & vbCrLf & "Итого по участку" & vbCrLf & vbCrLf &
                     "Участок К10" & vbCrLf & "ВК-3;0;1;2.11;2.11" & vbCrLf & "ВК-4;50;1;2.31;2.31" & vbCrLf & "Итого по участку" & vbCrLf & vbCrLf &
                     "Участок Сброс" & vbCrLf & "Итого по участку" & vbCrLf,
                     IO.File.ReadAllText(path))
        IO.File.Delete(path)
        f.Close()
    End Sub

    <Fact>
    Public Sub AlignmentListMoveNeedsARowAndRoom()
        Dim f = OpenForm()
        ShowNamingTab(f)
        f.grdAlign.ClearSelection()
        Using d As New DialogAnswers("OK", "OK")
            f.ToolStripButton2.PerformClick()
            f.grdAlign.Rows(0).Selected = True
            f.ToolStripButton1.PerformClick()
            Assert.Equal({"Пожалуйста, выберите строку для перемещения.", "Невозможно переместить строку дальше."}, d.Shown)
        End Using
        Assert.Equal({"Б1", "К10", "К2", "Сброс"}, Rows(f.grdAlign, f.colTrassa))
        f.Close()
    End Sub
End Class
