' Issue 6: the alignments form F_Align (command CAlign, licensed: the form is opened directly) on
' tests/data/alignform.drawing: alignments T1 (4 lines, 250), T12 (2 lines from station 1000, 110) and
' A3 (a line and a quarter arc of radius 10, 25.71); point groups Шурфы (points 1-3) and Пустая; a TIN surface; a structure К1.
Imports System.Collections.Specialized
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.Civil.DatabaseServices
Imports CData

''' <summary>
''' xUnit tests that drive F_Align as a user would: each opens the drawing afresh through Open, sets
''' controls or invokes handlers, then checks the grids and reads the results back from the drawing,
''' the settings and the editor, closing the form at the end.
''' </summary>
Public Class AlignFormTests
    Inherits HostTest

    ''' <summary>
    ''' Station format for custom numeric formatting: the digit placeholders take the whole number
    ''' and the literal + falls before its last two integer digits, so 210 gives ПК2+10.00, 150
    ''' gives ПК1+50.00 and 1000 gives ПК10+00.00.
    ''' </summary>
    Private Const Station = "ПК##0+#0.00"
    ''' <summary>
    ''' Database of the drawing opened by the latest Open; Align, Points and Handle read back from
    ''' it what the form wrote.
    ''' </summary>
    Private Drawing As Database

    ''' <summary>Opens the drawing and the form with the given label variants in the settings.
    ''' Mono's DataGridView.Sort parses a numeric column's formatted text (.NET compares the
    ''' values), so the station column's format is cleared before UpdAlign sorts by it.</summary>
    Private Function Open(ParamArray labels As String()) As F_Align
        Drawing = HostSession.OpenDrawing(IO.Path.Combine(AppContext.BaseDirectory, "data", "alignform.drawing")).Database
        ' MySettings.Default is shared by all tests, so Varianty is replaced, not added to, before
        ' each form is built; otherwise a variant saved by one test would show up in the next.
        Global.CData.My.MySettings.Default.Varianty = New StringCollection()
        Global.CData.My.MySettings.Default.Varianty.AddRange(labels)
        Dim f As New F_Align
        ' Guards the designer's station format, which the tests still apply by hand through
        ' Station.
        Assert.Equal(Station, f.colAPiket.DefaultCellStyle.Format)
        f.colAPiket.DefaultCellStyle.Format = ""
        ' Show raises the form's Load and DoEvents runs the queued messages, so the grids are
        ' filled before any assertion reads them.
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Sets the point group first, when one is given, so the segment list is built with that
    ''' group's points; a group of -1 leaves the combo as it is. Making a cell of the name column
    ''' current is what selects that row's alignment.
    ''' </summary>
    Private Shared Sub Pick(f As F_Align, row As Integer, Optional group As Integer = -1)
        If group >= 0 Then f.cmbPointGroup.SelectedIndex = group
        f.grdData.CurrentCell = f.grdData.Item(1, row)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Calls a private event handler by name, with the form as sender; setting a cell's Value in
    ''' code ends no edit, so CellEndEdit would not run on its own.
    ''' </summary>
    Private Shared Sub Handler(f As F_Align, name As String, e As EventArgs)
        GetType(F_Align).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f, e})
    End Sub

    ''' <summary>
    ''' The grid's trailing new-row placeholder is skipped; an empty cell comes back as Nothing, not
    ''' as an empty string, which is why some expected lists hold Nothing.
    ''' </summary>
    Private Shared Function Column(g As DataGridView, c As Integer) As List(Of String)
        Return g.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(c).Value)).ToList()
    End Function

    ''' <summary>
    ''' Single throws unless exactly one alignment carries the name.
    ''' </summary>
    Private Function Align(name As String) As Alignment
        Return Drawing.IdsOf(Of Alignment)().Select(Function(i) CType(i.GetObject(OpenMode.ForRead), Alignment)).Single(Function(a) a.Name = name)
    End Function

    ''' <summary>
    ''' Ordered by point number, so index 0 is point 1, index 1 point 2 and so on.
    ''' </summary>
    Private Function Points() As List(Of CogoPoint)
        Return Drawing.IdsOf(Of CogoPoint)().Select(Function(i) CType(i.GetObject(OpenMode.ForRead), CogoPoint)).OrderBy(Function(p) p.PointNumber).ToList()
    End Function

    ''' <summary>
    ''' Handle, as text, of the one object of type T; tests feed it to HostSession as the user's
    ''' pick, and Single throws if the drawing holds none or several.
    ''' </summary>
    Private Function Handle(Of T As DBObject)() As String
        Return Drawing.IdsOf(Of T)().Single().Handle.ToString()
    End Function

    <Fact>
    Public Sub LoadListsAlignmentsLabelVariantsAndPointGroups()
        Dim f = Open("Труба", "Кабель")
        ' The caption sums all three lengths: 250 + 110 + 25.71 = 385.71.
        Assert.Equal("Суммарная длина - 385.71", f.Text)
        Assert.Equal({"T1", "T12", "A3"}, Column(f.grdData, 1))
        Assert.Equal({"250.00", "110.00", "25.71"}, Column(f.grdData, 2))
        Assert.Equal({"Основной", "Основной", "Основной"}, Column(f.grdData, 3))
        ' Column 0 keeps each alignment's ObjectId.
        Assert.Equal(Align("T12").ObjectId, f.grdData.Item(0, 1).Value)
        ' The label column's list is sorted, so it is compared in alphabetical order, while grdVar
        ' keeps the settings' order.
        Assert.Equal({"Кабель", "Труба"}, f.colAMetka.Items.Cast(Of String)().OrderBy(Function(x) x))
        Assert.True(f.colAMetka.Sorted)
        Assert.Equal({"Труба", "Кабель"}, Column(f.grdVar, 0))
        Assert.Equal({"Шурфы", "Пустая"}, f.cmbPointGroup.Items.Cast(Of String)())
        f.Close()
    End Sub

    <Fact>
    Public Sub SelectingAnAlignmentListsItsSegmentsWithStationsAnglesPitsAndPoints()
        Dim f = Open("Труба", "Кабель")
        Pick(f, 0, 0)
        Assert.Equal("Выбрана трасса T1, длиной 250.00м", f.lblSelectAlignInfo.Text)
        Dim g = f.grdLine
        Assert.Equal(4, g.RowCount)
        Assert.True(g.Rows.Cast(Of DataGridViewRow)().All(Function(r) CType(r.Cells(f.colAClass.Index).Value, AlignmentEntityType) = AlignmentEntityType.Line))
        Assert.Equal({"Труба", "", "Кабель", "Труба"}, Column(g, f.colAMetka.Index))
        Assert.Equal({"7", "", "", ""}, Column(g, f.colAMetkaG.Index))
        ' T1 runs from (0,0) to (100,0), north to (100,50), then east to (160,50) and (200,50);
        ' its last two segments go on in one line.
        Assert.Equal({"100.00", "50.00", "60.00", "40.00"}, Column(g, f.colALenght.Index))
        Assert.Equal({"0.00", "100.00", "100.00", "160.00"}, Column(g, f.colASX.Index))
        Assert.Equal({"0.00", "0.00", "50.00", "50.00"}, Column(g, f.colASY.Index))
        Assert.Equal({"100.00", "100.00", "160.00", "200.00"}, Column(g, f.colAEX.Index))
        Assert.Equal({"0.00", "50.00", "50.00", "50.00"}, Column(g, f.colAEY.Index))
        ' Stations add up the lengths before each segment: 0, 100, 100 + 50 = 150, 150 + 60 = 210.
        Assert.Equal({"0", "100", "150", "210"}, Column(g, f.colAPiket.Index))
        Assert.Equal("ПК2+10.00", CDbl(g.Item(f.colAPiket.Index, 3).Value).ToString(Station))
        ' The angle between a segment and the one before it is 180 when they go on in a straight
        ' line; the first segment has none, and the straight joint is the cell shown in
        ' LightCoral.
        Assert.Equal({Nothing, "90", "90", "180"}, Column(g, f.colAlign.Index))
        Assert.Equal(System.Drawing.Color.LightCoral, g.Item(f.colAlign.Index, 3).Style.BackColor)
        ' Nearest pit of each start among the group's points: (0,0) Ш-1, (160,52) Ш-2.
        Assert.True(f.colShurf.Visible)
        Assert.Equal({"Ш-1", "Ш-2", "Ш-2", "Ш-2"}, Column(g, f.colShurf.Index))
        ' Distances from each start to its pit: (100,0) to (160,52) is √(60² + 52²) = √6304 ≈
        ' 79.398, and (100,50) to it is √(60² + 2²) ≈ 60.033.
        Assert.Equal({0, 79.398, 60.033, 2}, g.Rows.Cast(Of DataGridViewRow)().Select(Function(r) Math.Round(CDbl(r.Cells(f.colLightShurf.Index).Value), 3)))
        ' Point 1 stands at the labelled first start; (160,52) is 2 off the last one.
        Assert.Equal({True, False, False, False}, g.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(f.colAPoint.Index).Value = True))
        Assert.Equal(Points()(0).ObjectId, g.Item(f.colAIDP.Index, 0).Value)
        ' colPName holds the point number as a UInteger.
        Assert.Equal(1UI, g.Item(f.colPName.Index, 0).Value)
        f.Close()
    End Sub

    <Fact>
    Public Sub WithoutPointsThePitColumnsHideAndStationsStartAtTheAlignmentsOwn()
        Dim f = Open()
        Pick(f, 1)
        ' No group is chosen here, so no pit can be found and both pit columns are hidden.
        Assert.False(f.colShurf.Visible)
        Assert.False(f.colLightShurf.Visible)
        ' T12 begins at station 1000, so its second segment starts at 1000 + 50.
        Assert.Equal({"1000", "1050"}, Column(f.grdLine, f.colAPiket.Index))
        ' T12 turns from direction (30,40) to (0,60), about 36.87°, so the joint shows 180 - 36.87
        ' ≈ 143.
        Assert.Equal({Nothing, "143"}, Column(f.grdLine, f.colAlign.Index))
        f.Close()
    End Sub

    <Fact>
    Public Sub EditedLabelsAndNumberingAreWrittenToTheAlignment()
        Dim f = Open("Труба", "Кабель")
        Pick(f, 0)
        Dim g = f.grdLine
        g.CurrentCell = g.Item(f.colAMetka.Index, 1)
        g.CurrentCell.Value = "Кабель"
        Handler(f, "grdLine_CellEndEdit", New DataGridViewCellEventArgs(f.colAMetka.Index, 1))
        g.CurrentCell = g.Item(f.colAMetka.Index, 0)
        g.CurrentCell.Value = Nothing
        Handler(f, "grdLine_CellEndEdit", New DataGridViewCellEventArgs(f.colAMetka.Index, 0))
        g.CurrentCell = g.Item(f.colAMetkaG.Index, 2)
        g.CurrentCell.Value = "Г"
        Handler(f, "grdLine_CellEndEdit", New DataGridViewCellEventArgs(f.colAMetkaG.Index, 2))
        Dim a = Align("T1")
        ' The label column is written to each line's CurveGroupIndex and the numbering column to
        ' its CurveGroupSubEntityIndex; a cleared label is stored as an empty string.
        Assert.Equal({"", "Кабель", "Кабель", "Труба"}, a.Entities.Cast(Of AlignmentLine)().Select(Function(l) l.CurveGroupIndex))
        Assert.Equal({"7", "", "Г", ""}, a.Entities.Cast(Of AlignmentLine)().Select(Function(l) l.CurveGroupSubEntityIndex))
        ' Renumbering writes 0 to 3 in segment order to both the entities and the grid, replacing
        ' the 7 and Г typed before.
        f.tsNumericLine.PerformClick()
        Assert.Equal({"0", "1", "2", "3"}, a.Entities.Cast(Of AlignmentLine)().Select(Function(l) l.CurveGroupSubEntityIndex))
        Assert.Equal({"0", "1", "2", "3"}, Column(g, f.colAMetkaG.Index))
        f.Close()
    End Sub

    <Fact>
    Public Sub LabelVariantsEditedInTheGridAreKeptInSettings()
        Dim f = Open("Труба")
        ' Rows.Add puts Дренаж in row 1, after Труба.
        f.grdVar.Rows.Add("Дренаж")
        f.grdVar.CurrentCell = f.grdVar.Item(1, 0)
        ' Ending an edit in column 1 of the first row leaves the stored variants as they were.
        Handler(f, "grdVar_CellEndEdit", New DataGridViewCellEventArgs(1, 0))
        Assert.Equal({"Труба"}, Global.CData.My.MySettings.Default.Varianty.Cast(Of String)())
        f.grdVar.CurrentCell = f.grdVar.Item(0, 1)
        ' Ending the edit in column 0 of the new row stores Дренаж after Труба and adds it to the
        ' label column's list.
        Handler(f, "grdVar_CellEndEdit", New DataGridViewCellEventArgs(0, 1))
        Assert.Equal({"Труба", "Дренаж"}, Global.CData.My.MySettings.Default.Varianty.Cast(Of String)())
        Assert.Equal({"Дренаж", "Труба"}, f.colAMetka.Items.Cast(Of String)().OrderBy(Function(x) x))
        f.Close()
    End Sub

    <Fact>
    Public Sub ChoosingAPointGroupFillsItsPointTable()
        Dim f = Open()
        f.cmbPointGroup.SelectedIndex = 0
        Dim p = Points()
        ' Point rows come in descending number, 3, 2, 1, and column 0 holds each point's ObjectId.
        Assert.Equal({p(2).ObjectId, p(1).ObjectId, p(0).ObjectId}, f.grdPoint.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CType(r.Cells(0).Value, ObjectId)))
        ' After the id come name, description and number, then X and Y: P3 stands at (31,201) and
        ' P1 at (0,0).
        Assert.Equal({"P3", "Ш-1", "3", "31", "201", "4"}, f.grdPoint.Rows(0).Cells.Cast(Of DataGridViewCell)().Skip(1).Select(Function(c) CStr(c.Value)))
        Assert.Equal({"P1", "Ш-1", "1", "0", "0", "5"}, f.grdPoint.Rows(2).Cells.Cast(Of DataGridViewCell)().Skip(1).Select(Function(c) CStr(c.Value)))
        f.cmbPointGroup.SelectedIndex = 1
        ' The second group has no points, so the table is emptied.
        Assert.Equal(0, f.grdPoint.RowCount)
        f.Close()
    End Sub

    <Fact>
    Public Sub AddPointMarksEachLabelledSegmentStartOnceInTheChosenGroup()
        Dim f = Open("Труба", "Кабель")
        Pick(f, 0, 0)
        f.tsAddPoint.PerformClick()
        Dim p = Points()
        ' Labelled segments 0, 2 and 3 start at (0,0), (100,50) and (160,50); (0,0) already holds
        ' point 1, so only the other two get points, numbered 4 and 5.
        Assert.Equal(5, p.Count)
        ' Each name joins the alignment and its formatted station (150 and 210), and each
        ' description is the segment's label.
        Assert.Equal({"T1-ПК1+50.00", "T1-ПК2+10.00"}, p.Skip(3).Select(Function(x) x.PointName))
        Assert.Equal({"Кабель", "Труба"}, p.Skip(3).Select(Function(x) x.RawDescription))
        Assert.Equal({New Point3d(100, 50, 0), New Point3d(160, 50, 0)}, p.Skip(3).Select(Function(x) x.Location))
        Dim grp = CType(Drawing.IdsOf(Of PointGroup)()(0).GetObject(OpenMode.ForRead), PointGroup)
        ' The new points are added to the chosen group, the first one.
        Assert.Equal({1UI, 2UI, 3UI, 4UI, 5UI}, grp.GetPointNumbers())
        Assert.Equal(5, f.grdPoint.RowCount)
        Assert.Equal({True, False, True, True}, f.grdLine.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(f.colAPoint.Index).Value = True))
        ' A second click finds every labelled start marked and adds nothing.
        f.tsAddPoint.PerformClick()
        Assert.Equal(5, Points().Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub AddPointWithoutAGroupAsksFirst()
        Dim f = Open()
        Pick(f, 1)
        ' DialogAnswers scripts the dialog answers in order: the first No stops the command, and
        ' the second Yes lets it go on without a group.
        Using answers As New DialogAnswers("No", "Yes")
            f.tsAddPoint.PerformClick()
            Assert.Equal(3, Points().Count)
            f.tsAddPoint.PerformClick()
            Assert.Equal({"Не выбрана группа точек, продолжить?", "Не выбрана группа точек, продолжить?"}, answers.Shown)
        End Using
        ' The one point made here is the start of T12's labelled segment at station 1000, and the
        ' first group keeps only points 1 to 3.
        Dim p = Points().Last()
        Assert.Equal({"T12-ПК10+00.00", "Кабель"}, {p.PointName, p.RawDescription})
        Assert.Equal({1UI, 2UI, 3UI}, CType(Drawing.IdsOf(Of PointGroup)()(0).GetObject(OpenMode.ForRead), PointGroup).GetPointNumbers())
        f.Close()
    End Sub

    <Fact>
    Public Sub RenamePointsGivesAllPointsOfTheCurrentDescriptionTheNewOne()
        Dim f = Open()
        f.cmbPointGroup.SelectedIndex = 0
        ' Row 2 is point 1, whose description Ш-1 is the one replaced.
        f.grdPoint.CurrentCell = f.grdPoint.Item(1, 2)
        ' The first input is answered with an empty string, which changes nothing; the second
        ' gives the new description to points 1 and 3, both Ш-1 before.
        Using answers As New DialogAnswers("", "Ш-10")
            f.tsRenamPoint.PerformClick()
            Assert.Equal({"Ш-1", "Ш-2", "Ш-1"}, Points().Select(Function(p) p.RawDescription))
            f.tsRenamPoint.PerformClick()
        End Using
        Assert.Equal({"Ш-10", "Ш-2", "Ш-10"}, Points().Select(Function(p) p.RawDescription))
        Assert.Equal({"Ш-10", "Ш-2", "Ш-10"}, Column(f.grdPoint, 2))
        f.Close()
    End Sub

    ''' <summary>Checks grdVar's columns 1-3 (count, pair repeats, area) on the rows named.</summary>
    Private Shared Sub Mark(f As F_Align, label As String, ParamArray cols As Integer())
        ' Throws if no variant row carries the label.
        Dim row = f.grdVar.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = label)
        For Each c In cols
            row.Cells(c).Value = True
        Next
    End Sub

    <Fact>
    Public Sub VolumesOfTheCurrentAlignmentAreWidthTimesLengthWithTotalsPerLabel()
        Dim f = Open("Труба", "Кабель")
        ' Труба is counted and gets an area, without pair repeats.
        Mark(f, "Труба", 1, 3)
        Pick(f, 0)
        f.TabControl1.SelectedIndex = 3
        Assert.True(f.tsSumObyom.Visible)
        Using answers As New DialogAnswers("Yes")
            ' Yes limits the count to the selected T1.
            f.tsSumObyom.PerformClick()
            Assert.Equal({"Анализировать только трассу - T1?"}, answers.Shown)
        End Using
        ' Only Труба segments are listed: T1's first one (station 0, length 100) and its last
        ' (station 210, length 40).
        Assert.Equal({"T1", "T1"}, Column(f.grdObyom, 0))
        Assert.Equal({"0", "210"}, Column(f.grdObyom, 3))
        Assert.Equal({"100.00", "40.00"}, Column(f.grdObyom, 4))
        ' The area is length times the width 1.25: 100 × 1.25 = 125 and 40 × 1.25 = 50.
        Assert.Equal({"125.00", "50.00"}, Column(f.grdObyom, 6))
        ' grdVar's columns 4 to 6 keep Труба's totals: 2 segments, 100 + 40 = 140 long, 125 + 50 =
        ' 175 in area.
        Assert.Equal({"2", "140", "175"}, {4, 5, 6}.Select(Function(c) CStr(f.grdVar.Item(c, 0).Value)))
        f.grdObyom.CurrentCell = f.grdObyom.Item(5, 1)
        f.grdObyom.CurrentCell.Value = "2x"
        Handler(f, "grdObyom_CellEndEdit", New DataGridViewCellEventArgs(5, 1))
        ' The width typed as 2x is taken as 2, so the area becomes 40 × 2 = 80 and the total 125 +
        ' 80 = 205.
        Assert.Equal("80.00", f.grdObyom.Item(6, 1).Value)
        Assert.Equal({"2", "140", "205"}, {4, 5, 6}.Select(Function(c) CStr(f.grdVar.Item(c, 0).Value)))
        f.Close()
    End Sub

    <Fact>
    Public Sub VolumesOfAllAlignmentsPairRepeatsAndClearAreaOfUnmarkedLabels()
        Dim f = Open("Труба", "Кабель")
        Mark(f, "Труба", 2, 3)
        Mark(f, "Кабель", 1)
        Pick(f, 2)
        f.TabControl1.SelectedIndex = 3
        ' No takes every alignment, not only the selected A3.
        Using answers As New DialogAnswers("No")
            f.tsSumObyom.PerformClick()
        End Using
        ' With pair repeats marked, Труба rows carry the alignment's name after 0-, while Кабель
        ' rows show it plain.
        Assert.Equal({"0-T1", "T1", "0-T1", "T12"}, Column(f.grdObyom, 0))
        Assert.Equal({"Труба", "Кабель", "Труба", "Кабель"}, Column(f.grdObyom, 2))
        ' Width is filled only for Труба, the label marked for area.
        Assert.Equal({"1.25", Nothing, "1.25", Nothing}, Column(f.grdObyom, 5))
        Assert.Equal({"2", "140", "175"}, {4, 5, 6}.Select(Function(c) CStr(f.grdVar.Item(c, 0).Value)))
        ' Кабель counts T1's 60 and T12's 50 segment, 110 in all; its area stays 0 because area is
        ' not marked for it.
        Assert.Equal({"2", "110", "0"}, {4, 5, 6}.Select(Function(c) CStr(f.grdVar.Item(c, 1).Value)))
        f.Close()
    End Sub

    <Fact>
    Public Sub PitsAnalysisListsTheNearestPitOfEachNodeOfTheFilteredAlignments()
        Dim f = Open()
        f.cmbPointGroup.SelectedIndex = 0
        ' The filter keeps alignments whose names contain T, so A3 drops out.
        f.txtShurfFiltr.Text = "T"
        f.tsAnaliz.PerformClick()
        ' Running the analysis switches to tab 4, the pit table.
        Assert.Equal(4, f.TabControl1.SelectedIndex)
        Dim rows = f.grdShurf.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value))).ToList()
        ' The start of each first segment, then each segment's end at its station; A3 is filtered out.
        Assert.Equal({"T1 0.00 0.00 Ш-1 0.00 0", "T1 100.00 0.00 Ш-2 79.40 100", "T1 100.00 50.00 Ш-2 60.03 150", "T1 160.00 50.00 Ш-2 2.00 210", "T1 200.00 50.00 Ш-2 40.05 250",
                      "T12 0.00 100.00 Ш-1 100.00 1000", "T12 30.00 140.00 Ш-1 61.01 1050", "T12 30.00 200.00 Ш-1 1.41 1110"}, rows.OrderBy(Function(s) s))
        ' Rows come ordered by pit name, hence the sort above. As a check, T1's end (200,50) lies
        ' √(40² + 2²) ≈ 40.05 from Ш-2 at (160,52), and T12's end (30,200) lies √2 ≈ 1.41 from Ш-1
        ' at (31,201).
        Assert.Equal({"Ш-1", "Ш-1", "Ш-1", "Ш-1", "Ш-2", "Ш-2", "Ш-2", "Ш-2"}, Column(f.grdShurf, f.colShurfName.Index))
        ' Row headers hold the row number with a leading space.
        Assert.Equal(" 8", f.grdShurf.Rows(7).HeaderCell.Value)
        ' A3's arc is left out, as the segment list leaves it out.
        f.txtShurfFiltr.Text = "A3"
        f.tsAnaliz.PerformClick()
        ' A3's line runs from station 0 to 10; the quarter arc, 10 × π / 2 ≈ 15.71 long, brings
        ' the total to 25.71 but gives no node.
        Assert.Equal({"0", "10"}, Column(f.grdShurf, f.colShPK.Index).OrderBy(Function(s) s))
        f.Close()
    End Sub

    <Fact>
    Public Sub PitsAnalysisNeedsAPointGroupWithPoints()
        Dim f = Open()
        ' Both calls show the same message: first with no group chosen, then with the empty second
        ' group.
        Using answers As New DialogAnswers("OK", "OK")
            f.tsAnaliz.PerformClick()
            f.cmbPointGroup.SelectedIndex = 1
            f.tsAnaliz.PerformClick()
            Assert.Equal({"Необходимо выбрать не пустую группу точек", "Необходимо выбрать не пустую группу точек"}, answers.Shown)
        End Using
        Assert.Equal(0, f.grdShurf.RowCount)
        f.Close()
    End Sub

    <Fact>
    Public Sub PitPointsTakeTheirElevationFromThePickedSurfaceAndZeroOffIt()
        Dim f = Open()
        f.cmbPointGroup.SelectedIndex = 0
        ' The filter T1 also matches T12, so all 5 nodes of T1 and 3 of T12 get points.
        f.txtShurfFiltr.Text = "T1"
        f.tsAnaliz.PerformClick()
        ' Feeding the TIN surface's handle answers the form's surface prompt.
        HostSession.Feed(Handle(Of TinSurface)())
        f.tsShurfPlyne.PerformClick()
        ' Skip(3) drops the three points the drawing starts with.
        Dim p = Points().Skip(3).ToList()
        Assert.Equal(8, p.Count)
        Dim z = p.ToDictionary(Function(x) New Point2d(x.Location.X, x.Location.Y), Function(x) Math.Round(x.Location.Z, 4))
        Assert.Equal(10 + 60 / 7, z(New Point2d(100, 50)), 4)
        Assert.Equal(10 + 10 / 7, z(New Point2d(100, 0)), 4)
        ' (30,200) lies off the surface, so its point gets elevation 0.
        Assert.Equal(0, z(New Point2d(30, 200)))
        ' Each point's description is the name of its nearest pit, and its name is left empty.
        Assert.Equal("Ш-1", p.Single(Function(x) x.Location.Y = 200).RawDescription)
        Assert.True(p.All(Function(x) x.PointName = ""))
        f.Close()
    End Sub

    <Fact>
    Public Sub PitPointsNeedRowsAndASurface()
        Dim f = Open()
        Using answers As New DialogAnswers("OK")
            ' With the pit table still empty, the command stops at a message.
            f.tsShurfPlyne.PerformClick()
            Assert.Equal({"Таблица не содержит точек трасс"}, answers.Shown)
        End Using
        f.cmbPointGroup.SelectedIndex = 0
        f.txtShurfFiltr.Text = "T12"
        f.tsAnaliz.PerformClick()
        ' Feeding *Cancel* ends the surface prompt as cancelled, so the log records it and no
        ' point is added.
        HostSession.Feed("*Cancel*")
        f.tsShurfPlyne.PerformClick()
        Assert.Contains("Отменено пользователем.", HostSession.Log.ToString())
        Assert.Equal(3, Points().Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub StructureMovesToTheSegmentStartAndZoomFramesIt()
        Dim f = Open()
        Pick(f, 0)
        f.grdLine.CurrentCell = f.grdLine.Item(f.colASX.Index, 2)
        ' The structure's handle answers the form's pick; the current row 2 starts at (100,50).
        HostSession.Feed(Handle(Of [Structure])())
        f.tsMoveStruct.PerformClick()
        Dim s = CType(Drawing.IdsOf(Of [Structure])().Single().GetObject(OpenMode.ForRead), [Structure])
        ' X and Y come from the segment's start.
        Assert.Equal(New Point3d(100, 50, 12), s.Location)
        f.tsView.PerformClick()
        Dim v = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetCurrentView()
        ' The view is centred on that start, 4 units wide and 4 high.
        Assert.Equal({100.0, 50.0, 4.0, 4.0}, {v.CenterPoint.X, v.CenterPoint.Y, v.Width, v.Height})
        f.Close()
    End Sub

    <Fact>
    Public Sub SelectSortAndMarkTheSegmentEnd()
        Dim f = Open()
        f.cmbPointGroup.SelectedIndex = 0
        Pick(f, 0)
        Dim ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        f.grdData.Rows(0).Selected = True
        ' Selected grdData rows become the editor's implied selection.
        f.tsSelAlign.PerformClick()
        Assert.Equal({Align("T1").ObjectId}, ed.ImpliedSelection)
        f.grdPoint.Rows(0).Selected = True
        f.grdPoint.Rows(2).Selected = True
        f.tsSelectPoint.PerformClick()
        ' grdPoint rows 0 and 2 are points 3 and 1; ids are compared by handle, as the selection's
        ' order is not checked.
        Assert.Equal(Points().Where(Function(p) p.PointNumber <> 2).Select(Function(p) p.ObjectId).OrderBy(Function(i) i.Handle.Value), ed.ImpliedSelection.OrderBy(Function(i) i.Handle.Value))
        ' After sorting, column 4 holds the keys 01, 03 and 12 for T1, A3 and T12, and the rows
        ' follow them, while T1's segment list stays filled.
        f.tsSortAligm.PerformClick()
        Assert.Equal({"T1", "A3", "T12"}, Column(f.grdData, 1))
        Assert.Equal({"01", "03", "12"}, Column(f.grdData, 4))
        Assert.Equal(4, f.grdLine.RowCount)
        ' Clearing the transients first makes Last the circle drawn for the new current cell.
        TransientManager.CurrentTransientManager.Transients.Clear()
        f.grdLine.CurrentCell = f.grdLine.Item(f.colASX.Index, 1)
        Dim c = CType(TransientManager.CurrentTransientManager.Transients.Last(), Circle)
        ' Row 1 ends at (100,50), where a circle of radius 0.75 and colour index 3 is drawn.
        Assert.Equal({New Point3d(100, 50, 0), New Point3d(0.75, 3, 0)}, {c.Center, New Point3d(c.Radius, c.ColorIndex, 0)})
        f.Close()
    End Sub
End Class
