' Issue 3: CData_P's network table (F_Pipe), part 1: lists, tables with computed columns, column
' views, selection, zoom, summary, name sort, deletion and export. CData_P itself names a WPF type,
' so the form is opened as it would open behind the licence check. The drawing is
' data/pipetable.drawing: surface z = 100 + x/100, network "Сеть 1" К1 -> К12 -> К3 -> free end
' (pipes Т1 200 mm, Т2 and Т3 300 mm), К2 and Д7 without pipes; network "Сеть 2" without surface.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Each test gets a fresh form through OpenForm, which reloads the drawing from disk, so an erasure
''' or rename made by one test does not reach the next.
''' </summary>
Public Class PipeTableTests
    Inherits HostTest

    ''' <summary>
    ''' Set by OpenForm; Id reads handles from it, so Id gives the intended object only after
    ''' OpenForm has run in the same test.
    ''' </summary>
    Private dwg As Document

    ''' <summary>The test drawing with the form shown as CData_P shows it, refreshed; a network
    ''' picked when one is given.</summary>
    Private Function OpenForm(Optional network As Integer = -1) As CData.F_Pipe
        ' Closing every open document first means the drawing is read again from the file rather
        ' than reused with changes from an earlier test.
        HostSession.CloseAll()
        dwg = HostSession.OpenDrawing(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "pipetable.drawing"))
        Dim f As New CData.F_Pipe
        ' The click on tsUpdate comes after the form is shown because the lists are empty until a
        ' refresh. A network can be picked only after that.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(f)
        f.tsUpdate.PerformClick()
        ' The default of -1 leaves no network chosen. Setting SelectedIndex is what fills the pipe
        ' and structure grids, which later tests rely on.
        If network >= 0 Then f.cmbNetwork.SelectedIndex = network
        Return f
    End Function

    Private Function Id(handle As Long) As ObjectId
        ' The False argument means no id is created for a handle that is absent. The result
        ' belongs to whatever database OpenForm last opened.
        Return dwg.Database.GetObjectId(False, New Handle(handle), 0)
    End Function

    Private Shared Function Col(g As DataGridView, c As DataGridViewColumn) As Object()
        ' Raw cell values are returned in grid row order, so a comparison against an Object array
        ' checks type as well as value. For example, "10.0000" as text is not equal to 10.0 as a
        ' Double.
        Return g.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(c.Index).Value).ToArray()
    End Function

    Private Shared Function Items(c As Object) As String()
        ' Late binding on c.Items lets this work on any control with an Items collection. Each
        ' item is compared as its ToString text.
        Return CType(c.Items, IEnumerable).Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
    End Function

    Private Shared Function Picked(g As DataGridView) As Integer()
        ' Indices are sorted because the order of SelectedRows follows the order in which rows
        ' were selected, not their position in the grid.
        Return g.SelectedRows.Cast(Of DataGridViewRow)().Select(Function(r) r.Index).OrderBy(Function(i) i).ToArray()
    End Function

    <Fact>
    Public Sub RefreshFillsTheListsAndKeepsTheNetworkChoice()
        Using f = OpenForm()
            Assert.Equal({"Сеть 1", "Сеть 2"}, Items(f.cmbNetwork))
            Assert.Equal({"Земля"}, Items(f.cmbSurfase))
            Assert.Equal({"Трасса А", "Трасса Б"}, Items(f.cmbAligment))
            ' The ids run &H41 then &H40 while the names run А then Б, so the grid rows follow
            ' name order rather than handle order.
            Assert.Equal(New Object() {Id(&H41), Id(&H40)}, Col(f.grdAlign, f.Column2))
            Assert.Equal(New Object() {"Трасса А", "Трасса Б"}, Col(f.grdAlign, f.colTrassa))
            Assert.Equal({"Анализ", "Труба"}, Items(f.cmbPstyle))
            Assert.Equal({"Колодец", "Угол"}, Items(f.cmbSstyle))
            f.cmbNetwork.SelectedIndex = 1
            f.tsUpdate.PerformClick()
            Assert.Equal(1, f.cmbNetwork.SelectedIndex)
            Assert.Equal(New Object() {"Т4"}, Col(f.grdPipe, f.colPPrim))
            ' Once "Сеть 2" is gone from the drawing, the refresh leaves no network chosen.
            Using tr = dwg.Database.TransactionManager.StartTransaction()
                ' The erase is committed in its own transaction before the refresh, so the form
                ' reads a drawing that no longer holds "Сеть 2".
                tr.GetObject(Id(&H51), OpenMode.ForWrite).Erase()
                tr.Commit()
            End Using
            f.tsUpdate.PerformClick()
            Assert.Equal({"Сеть 1"}, Items(f.cmbNetwork))
            Assert.Equal(-1, f.cmbNetwork.SelectedIndex)
        End Using
    End Sub

    <Fact>
    Public Sub PickingANetworkFillsBothTablesAndThePartFamilies()
        Using f = OpenForm(0)
            Dim s = f.grdStruct, p = f.grdPipe
            Assert.Equal(New Object() {"К1", "К12", "К2", "К3", "Д7"}, Col(s, f.colSPrim))
            ' К1 sits at x = 10, so its rim is 100 + 10/100 = 100.1. Its depth "2.22" is 100.1
            ' minus Т1's start invert of 97.88. Text and Double values are mixed here, and that
            ' mix is part of what the assert checks.
            Assert.Equal(New Object() {Id(&H60), ObjectId.Null, "Колодец 1", "Колодцы круглые", "КЦ 1000 - Колодец D1000", "Земля", "0.0000",
                                       "Трасса Б", 10.0, 1.0, "Колодец", "10.0000", "0.0000", "100.1000", "2.22", 1.57, "0.50", "90",
                                       "1 диаметры труб 200мм", "0.000"},
                         {f.colSIDS, f.cProfIDS, f.colSName, f.colSFamile, f.colSTip, f.colSSurf, f.colSAdj, f.colSAligm, f.colPK, f.colSSize,
                          f.colSStyle, f.colSX, f.colSY, f.colSZ, f.colGlubina, f.colSRab, f.colSOtstoyn, f.colSRotation, f.colPipeCount,
                          f.colSPerepad}.Select(Function(c) s(c.Index, 0).Value).ToArray())
            ' К12: drawn in the profile view; rim 100.6, lowest bottom 97.575 - 0.175; ends 97.75 and 97.575.
            Assert.Equal(New Object() {Id(&H81), 60.0, "3.20", 2.45, "2 диаметры труб 200мм, 300мм", "0.175"},
                         {f.cProfIDS, f.colPK, f.colGlubina, f.colSRab, f.colPipeCount, f.colSPerepad}.Select(Function(c) s(c.Index, 1).Value).ToArray())

            Assert.Equal(New Object() {"Т1", "Т2", "Т3"}, Col(p, f.colPPrim))
            ' The slope is in per mille: (97.63 − 97.88) / 50 × 1000 = −5. The 3D length is √(50²
            ' + 0.25²) ≈ 50.000625, which shows as "50.0006".
            Assert.Equal(New Object() {Id(&H70), Id(&H82), "Труба 1", "200.0000", "0.0200", "Трубы ПЭ", "ПЭ 200", "Земля", "Трасса Б", "Труба",
                                       "-5.0000", "К1", "10.0000", "0.0000", "97.8800", "100.1000", "К12", "60.0000", "0.0000", "97.6300",
                                       "100.6000", "50.0000", "50.0006"},
                         {f.colPIds, f.pProfIDS, f.colPName, f.colPDiam, f.colPStenka, f.colPFamily, f.colPTip, f.colPSurf, f.colPAligm,
                          f.colPstyle, f.colPUkon, f.colSurN, f.colXN, f.colYN, f.colPOtmN, f.colPSurfN, f.colSurK, f.colXK, f.colYK,
                          f.colPOtmK, f.colPSurfK, f.colPDlina2, f.colDlina3}.Select(Function(c) p(c.Index, 0).Value).ToArray())
            ' The end depths are checked as numbers to nine places. The start depth is 100.1 −
            ' 97.88 = 2.22 and the end depth is 100.6 − 97.63 = 2.97.
            Assert.Equal(2.22, CDbl(p(f.colDethN.Index, 0).Value), 9)
            Assert.Equal(2.97, CDbl(p(f.colDethK.Index, 0).Value), 9)
            ' For Т2, (96.975 − 97.4) / 90 × 1000 ≈ −4.7222, and √(90² + 0.425²) ≈ 90.0010.
            Assert.Equal(New Object() {"-4.7222", "97.4000", "96.9750", "90.0000", "90.0010"},
                         {f.colPUkon, f.colPOtmN, f.colPOtmK, f.colPDlina2, f.colDlina3}.Select(Function(c) p(c.Index, 1).Value).ToArray())
            ' The 2D total of 240 is 50 + 90 + 100 for Т1, Т2 and Т3.
            Assert.Equal("Выбрана сеть - Сеть 1, содержит труб - 3 и колодцев - 5. 2D длина 240.00, 3D длина 240.00", f.lblStatus.Text)

            Assert.Equal({"Трубы ПЭ"}, Items(f.cmbPipeStyle))
            Assert.Equal({"Колодцы круглые", "Колодцы прямоугольные"}, Items(f.cmbStructureStyle))
            ' The size list is filled only once a family is picked, and it holds only that
            ' family's sizes.
            f.cmbPipeStyle.SelectedIndex = 0
            Assert.Equal({"ПЭ 200", "ПЭ 300"}, Items(f.cmbPipeSize))
            f.cmbStructureStyle.SelectedIndex = 1
            Assert.Equal({"КП 1500x1000"}, Items(f.cmbStructSize))
        End Using
    End Sub

    <Fact>
    Public Sub CellsStayBlankWhereThePartHasNoPipeAlignmentOrSurface()
        Using f = OpenForm(0)
            Dim s = f.grdStruct
            ' К2: no pipes and no alignment; К3: past the alignment's end; Д7: no reference surface.
            Assert.Equal(New Object() {Nothing, Nothing, -0.45D, 0, Nothing}, {f.colPK, f.colGlubina, f.colSRab, f.colPipeCount, f.colSPerepad}.Select(Function(c) s(c.Index, 2).Value).ToArray())
            ' For К3 the station is an empty string, while for К2 it is Nothing. The two blank
            ' forms come from different cases and are kept apart.
            Assert.Equal(New Object() {"", "4.60", 3.85, "2 диаметры труб 300мм, 300мм", "0.075"}, {f.colPK, f.colGlubina, f.colSRab, f.colPipeCount, f.colSPerepad}.Select(Function(c) s(c.Index, 3).Value).ToArray())
            Assert.Equal(New Object() {"", Nothing}, {s(f.colSSurf.Index, 4).Value, s(f.colSAdj.Index, 4).Value})
            ' Т3 ends at x = 250, off the surface: its mean elevation stands in.
            Assert.Equal("101.0000", f.grdPipe(f.colPSurfK.Index, 2).Value)
            Assert.Equal(4.275, CDbl(f.grdPipe(f.colDethK.Index, 2).Value), 9)

            ' "Сеть 2" has no surface, so every surface-derived cell of its pipe is blank.
            f.cmbNetwork.SelectedIndex = 1
            Assert.Equal(New Object() {"", Nothing, Nothing, Nothing}, {f.colPSurf, f.colPSurfN, f.colDethN, f.colDethK}.Select(Function(c) f.grdPipe(c.Index, 0).Value).ToArray())

            Using tr = dwg.Database.TransactionManager.StartTransaction()
                For Each h In {&H73, &H74}
                    ' Erasing these two leaves "Сеть 2" with no parts, as the counts below show.
                    tr.GetObject(Id(h), OpenMode.ForWrite).Erase()
                Next
                tr.Commit()
            End Using
            ' Selecting index 0 first forces a change of index. Setting the same index again would
            ' not refill the grids.
            f.cmbNetwork.SelectedIndex = 0
            f.cmbNetwork.SelectedIndex = 1
            Assert.Equal(0, f.grdPipe.RowCount + f.grdStruct.RowCount)
            Assert.Equal("Выбрана сеть - Сеть 2, содержит труб - 0 и колодцев - 0. 2D длина 0.00, 3D длина 0.00", f.lblStatus.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RefreshOnADrawingWithoutCivilObjectsLeavesTheListsEmpty()
        ' No drawing is opened here and dwg is not set, so the refresh runs on whatever document
        ' is active.
        Using f As New CData.F_Pipe
            f.Show()
            f.tsUpdate.PerformClick()
            ' A sum of zero holds only if every one of the five lists is empty.
            Assert.Equal(0, f.cmbNetwork.Items.Count + f.cmbSurfase.Items.Count + f.cmbAligment.Items.Count + f.cmbPstyle.Items.Count + f.cmbSstyle.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ColumnViewsShowGeometryOrPipeData()
        Using f = OpenForm(0)
            Dim geometry = {f.colPUkon, f.colXN, f.colYN, f.colPOtmN, f.colPSurfN, f.colXK, f.colYK, f.colPOtmK, f.colPSurfK, f.colDethN, f.colDethK}
            Dim data = {f.colPPrim, f.colPDiam, f.colPStenka, f.colPFamily, f.colPTip, f.colPSurf, f.colSurN, f.colSurK, f.colPDlina2, f.colDlina3}
            ' Index 1 shows the geometry columns and index 2 shows the data columns. colPName
            ' stays visible in both views.
            f.cmbPView.SelectedIndex = 1
            Assert.True(f.colPName.Visible AndAlso geometry.All(Function(c) c.Visible) AndAlso Not data.Any(Function(c) c.Visible))
            f.cmbPView.SelectedIndex = 2
            Assert.True(f.colPName.Visible AndAlso data.All(Function(c) c.Visible) AndAlso Not geometry.Any(Function(c) c.Visible))
            f.cmbPView.SelectedIndex = 0
            ' Index 0 makes every column visible apart from the first two, which this check leaves
            ' out.
            Assert.True(f.grdPipe.Columns.Cast(Of DataGridViewColumn)().Skip(2).All(Function(c) c.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub PickingInTheDrawingSelectsRowsAndRowsSelectTheDrawing()
        Using f = OpenForm(0)
            ' Т1 by its part, К12 by its profile view part.
            HostSession.Feed("70 81")
            f.tsChert.PerformClick()
            Assert.Equal({0}, Picked(f.grdPipe))
            Assert.Equal({1}, Picked(f.grdStruct))
            ' With tsNewSelect unchecked, a pick adds to the rows already selected. That is why Т1
            ' and К12 stay selected beside the new rows.
            f.tsNewSelect.Checked = False
            HostSession.Feed("72 60")
            f.tsChert.PerformClick()
            Assert.Equal({0, 2}, Picked(f.grdPipe))
            Assert.Equal({0, 1}, Picked(f.grdStruct))
            Assert.Equal("Выбранно 2 колодцев и 2 труб", f.lblSelect.Text)
            f.pSelectD.PerformClick()
            ' pSelectD puts the selected pipe rows' parts into the editor's implied selection. The
            ' ids are sorted by handle because their order is not fixed.
            Assert.Equal({Id(&H70), Id(&H72)}, dwg.Editor.ImpliedSelection.OrderBy(Function(i) i.Handle.Value))
            f.cSelectD.PerformClick()
            Assert.Equal({Id(&H60), Id(&H61)}, dwg.Editor.ImpliedSelection.OrderBy(Function(i) i.Handle.Value))
            ' Checked again, a pick replaces the selection, and a pick holding only a pipe leaves
            ' no structure row selected.
            f.tsNewSelect.Checked = True
            HostSession.Feed("71")
            f.tsChert.PerformClick()
            Assert.Equal({1}, Picked(f.grdPipe))
            Assert.Empty(Picked(f.grdStruct))
        End Using
    End Sub

    <Fact>
    Public Sub SelectingBySameValueDepthOrAllRows()
        Using f = OpenForm(0)
            f.grdPipe.CurrentCell = f.grdPipe(f.colPTip.Index, 1)
            ' This selects every row whose value in the current cell's column matches. Т2 and Т3
            ' share "ПЭ 300".
            f.pSelAnalog.PerformClick()
            Assert.Equal({1, 2}, Picked(f.grdPipe))
            f.grdStruct.CurrentCell = f.grdStruct(f.colSStyle.Index, 0)
            f.cSelAnalog.PerformClick()
            ' К3, styled Угол, is left out. The pipe grid keeps its own selection, so the two
            ' grids are independent.
            Assert.Equal({0, 1, 2, 4}, Picked(f.grdStruct))
            Assert.Equal({1, 2}, Picked(f.grdPipe))

            ' Depths at the ends: Т1 2.22/2.97, Т2 3.2/4.525, Т3 4.6/4.275; earlier rows stay selected.
            f.grdPipe.ClearSelection()
            Using New DialogAnswers("2.5")
                ' The answer 2.5 selects Т1, whose start depth of 2.22 is below it. No end of Т2
                ' or Т3 is below 2.5.
                f.tsDethMin.PerformClick()
            End Using
            Assert.Equal({0}, Picked(f.grdPipe))
            Using New DialogAnswers("4.5")
                f.tsDethMax.PerformClick()
            End Using
            ' At 4.5, Т2 (4.525) and Т3 (4.6) are added, and Т1 stays selected from the step
            ' before.
            Assert.Equal({0, 1, 2}, Picked(f.grdPipe))

            f.grdPipe.ClearSelection()
            f.grdStruct.ClearSelection()
            f.pSelectAll.PerformClick()
            f.cSelectAll.PerformClick()
            Assert.Equal({0, 1, 2}, Picked(f.grdPipe))
            Assert.Equal({0, 1, 2, 3, 4}, Picked(f.grdStruct))
        End Using
    End Sub

    <Fact>
    Public Sub ZoomGoesToTheOneSelectedStructureOrPipe()
        Using f = OpenForm(0)
            f.grdStruct.CurrentCell = f.grdStruct(f.colSName.Index, 0)
            f.grdStruct.Rows(0).Selected = True
            ' Opening and closing the menu runs its opening logic, which sets whether cView is
            ' enabled from the selection.
            f.cmsStruct.Show(f, Drawing.Point.Empty)
            f.cmsStruct.Close()
            Assert.True(f.cView.Enabled)
            f.cView.PerformClick()
            ' К1's body is 1.2 across at (10, 0); the window's top edge is raised by 1.
            Dim v = dwg.Editor.GetCurrentView()
            ' The width of 1.2 matches the body, and the height of 2.2 is 1.2 + 1. Raising only
            ' the top edge by 1 moves the centre up by 0.5.
            Assert.Equal({10.0, 0.5, 1.2, 2.2}, {v.CenterPoint.X, v.CenterPoint.Y, v.Width, v.Height}.Select(Function(x) Math.Round(x, 9)))

            f.grdPipe.CurrentCell = f.grdPipe(f.colPName.Index, 0)
            f.grdPipe.Rows(0).Selected = True
            f.cmsPipe.Show(f, Drawing.Point.Empty)
            f.cmsPipe.Close()
            f.pViev.PerformClick()
            v = dwg.Editor.GetCurrentView()
            ' Т1 runs from x = 10 to x = 60, so the view centres at 35.
            Assert.Equal({35.0, 0.5}, {v.CenterPoint.X, v.CenterPoint.Y}.Select(Function(x) Math.Round(x, 9)))

            ' Row 0 is still selected, so there are now two pipe rows, and zoom stays off unless
            ' exactly one row is selected.
            f.grdPipe.Rows(1).Selected = True
            f.cmsPipe.Show(f, Drawing.Point.Empty)
            f.cmsPipe.Close()
            Assert.False(f.pViev.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CalculationSumsLengthsPerSizeAndCountsStructuresPerStyle()
        Using f = OpenForm(0), d As New DialogAnswers("OK")
            f.КалькуляцияToolStripMenuItem.PerformClick()
            ' ПЭ 300 sums Т2 and Т3: 90 + 100 = 190. Style Угол counts only К3.
            Assert.Equal("Трубы:" & vbCrLf & "ПЭ 200" & vbCrLf & " 2D длина 50.00" & vbCrLf & " 3D длина 50.00м." & vbCrLf &
                         "ПЭ 300" & vbCrLf & " 2D длина 190.00" & vbCrLf & " 3D длина 190.00м." & vbCrLf & vbCrLf &
                         "Колодцы:" & vbCrLf & "Колодец - 4шт." & vbCrLf & "Угол - 1шт.", d.Shown.Single())
        End Using
    End Sub

    <Fact>
    Public Sub SortingNamesOrdersByLeadingLetterThenNumber()
        Using f = OpenForm(0)
            f.СортироватьИменаКолодцевToolStripMenuItem.PerformClick()
            ' Names sort by letter and then by number, so К12 follows К3. The sort key pads each
            ' number to two digits.
            Assert.Equal(New Object() {"Д7", "К1", "К2", "К3", "К12"}, Col(f.grdStruct, f.colSPrim))
            Assert.Equal(New Object() {"Д07", "К01", "К02", "К03", "К12"}, Col(f.grdStruct, f.colSSort))
        End Using
    End Sub

    <Fact>
    Public Sub DeletingANetworkOrSurfaceAsksAndRebuildsTheList()
        Using f = OpenForm(0)
            Using d As New DialogAnswers("No")
                ' Answering No leaves the network in the drawing.
                f.УдалитьСетьToolStripMenuItem.PerformClick()
                Assert.Equal("Удалить сеть Сеть 1", d.Shown.Single())
            End Using
            Assert.False(Id(&H50).IsErased)
            Using New DialogAnswers("Yes")
                f.УдалитьСетьToolStripMenuItem.PerformClick()
            End Using
            ' Answering Yes erases the network together with its pipes and structures, then
            ' rebuilds the list.
            Assert.True(Id(&H50).IsErased AndAlso Id(&H70).IsErased AndAlso Id(&H60).IsErased)
            Assert.Equal({"Сеть 2"}, Items(f.cmbNetwork))
            ' With no network or surface chosen, deleting asks for one.
            Using d As New DialogAnswers("OK", "OK")
                f.УдалитьСетьToolStripMenuItem.PerformClick()
                f.УдалитьПоверхностьToolStripMenuItem.PerformClick()
                Assert.Equal({"Укажите сеть", "Укажите поверхность"}, d.Shown)
            End Using

            f.cmbSurfase.SelectedIndex = 0
            Using New DialogAnswers("No")
                f.УдалитьПоверхностьToolStripMenuItem.PerformClick()
            End Using
            Assert.False(Id(&H30).IsErased)
            Using d As New DialogAnswers("Yes")
                f.УдалитьПоверхностьToolStripMenuItem.PerformClick()
                Assert.Equal("Удалить поверхность Земля", d.Shown.Single())
            End Using
            Assert.True(Id(&H30).IsErased)
            Assert.Empty(Items(f.cmbSurfase))
        End Using
    End Sub

    <Fact>
    Public Sub ExportWritesTheStructuresToMyDocuments()
        ' The code joins the folder and the name with a backslash, as on the host's system.
        Dim file = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\CData_Kolodec.vvk"
        Try
            Using f = OpenForm(0), d As New DialogAnswers()
                f.ОтправитьВВыборкуЖбЭлементовToolStripMenuItem.PerformClick()
                ' К1, К12, К2 (no pipes: its error), К3 (style Угол: left out), Д7 (no pipes); then the file, once.
                Assert.Equal({False, False, True}, d.Shown.Select(Function(m) m = "Файл сохранён - " & file))
            End Using
            Dim tail = "9 баллов;False;;;;;;;;1000;;;;;;;;;;;;;;"
            ' Only К1 and К12 produce lines, and both share the same tail. The depths are in
            ' millimetres: 2.22 m becomes 2220 and 3.20 m becomes 3200.
            Assert.Equal("К1;;;;;;200;2220;" & tail & vbCrLf & "К12;;200;;;;300;3200;" & tail, IO.File.ReadAllText(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub
End Class
