' Issue 11: SEWER_OPTIMIZER (SewerForm), CorEdit (UC_Corridor) and AddPipe's network deletion
' (ucPipeNetworkItem), on tests/data/networktools.drawing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Sewer = EvdeFen.EvdeFen.SewerOptimizerPlugin

''' <summary>
''' Exercises network forms and controls directly on one fixture drawing, reaching their private
''' controls by reflection. Member looks a name up as a non-public property first and falls back to
''' a field. Click presses a form button while answering and recording its modal dialogs. The sewer
''' tests fill the form, feed a start point and read back the circle, 3D polylines and closed
''' outline it draws. The corridor tests read the grid of the palette opened by its command. The
''' network tests fill combo boxes by hand and delete a network through the item control.
''' </summary>
Public Class NetworkToolsTests
    Inherits HostTest

    ''' <summary>
    ''' Non-public instance members, used for the forms' private fields, designer properties and
    ''' event handlers.
    ''' </summary>
    Private Const Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    Private Shared Function OpenData() As Database
        ' Each test opens the drawing afresh as the active document, so edits from one test do not
        ' carry into another.
        Return HostSession.OpenDrawing(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "networktools.drawing")).Database
    End Function

    Private Shared Function Objs(Of T As DBObject)(db As Database) As List(Of T)
        Return db.IdsOf(Of T)().Select(Function(i) CType(i.GetObject(OpenMode.ForRead), T)).ToList()
    End Function

    ''' <summary>A control or component the form keeps in a private field (or a designer property).</summary>
    Private Shared Function Member(o As Object, name As String) As Object
        Dim p = o.GetType().GetProperty(name, Flags)
        ' GetField returns Nothing for an unknown name, so a misspelt member makes GetValue throw
        ' and fails the test.
        Return If(p IsNot Nothing, p.GetValue(o), o.GetType().GetField(name, Flags).GetValue(o))
    End Function

    Private Shared Function Click(f As Form, text As String, ParamArray answers As String()) As List(Of String)
        Using d As New DialogAnswers(answers)
            ' Single needs exactly one button with that caption among the form's direct controls;
            ' a button inside a container would not be found.
            f.Controls.OfType(Of Button)().Single(Function(b) b.Text = text).PerformClick()
            ' The list is read after PerformClick returns, so it holds every dialog shown during
            ' the handler; Dispose then stops the timer.
            Return d.Shown
        End Using
    End Function

    <Fact>
    Public Sub SewerFormDrawsTheLongestCoveredRoutesOverTheTin()
        Dim db = OpenData()
        Dim f As New Sewer.SewerForm(New Sewer.Settings())
        Try
            f.Show()
            Dim cmbLayer = CType(Member(f, "cmbLayer"), ComboBox), cmbSurface = CType(Member(f, "cmbSurface"), ComboBox)
            ' The layer and surface combos must list the drawing's names in exactly this order.
            Assert.Equal({"0", "Defpoints", "ROUTES", "TRACKS"}, cmbLayer.Items.Cast(Of String)())
            Assert.Equal({"Base", "EG"}, cmbSurface.Items.Cast(Of String)())
            Dim track = Objs(Of Line)(db).First(Function(l) l.Layer = "TRACKS")
            ' The track's handle answers the pick started by the V button, which then sets the
            ' layer combo to that entity's layer.
            HostSession.Feed(track.ObjectId.Handle.ToString())
            Click(f, "V")
            Assert.Equal("TRACKS", cmbLayer.Text)
            cmbSurface.SelectedItem = "EG"
            ' The slope is typed with a decimal comma and read as 0.0045, the value the expected
            ' inverts use.
            CType(Member(f, "txtSlope"), TextBox).Text = "0,0045"
            CType(Member(f, "txtMinDepth"), TextBox).Text = "1.2"
            CType(Member(f, "txtRadius"), TextBox).Text = "10"
            ' The fed 0,0 answers the start point prompt, which comes only after the fields pass
            ' their checks.
            HostSession.Feed("0,0")
            Assert.Empty(Click(f, "Проанализировать"))
        Finally
            f.Dispose()
        End Try
        ' 9 nodes (one column end merged 0.94 off), 12 edges; the line on layer 0 is not read.
        Dim log = HostSession.Log.ToString()
        Assert.Contains("Чтение трасс со слоя: TRACKS", log)
        Assert.Contains("Nodes=9, Edges=12", log)
        Assert.EndsWith("Готово.", log.TrimEnd())
        Dim c = Objs(Of Circle)(db).Single()
        ' The start marker sits at 0,0 at z 100, the ground there and 3 above the first invert 97.
        Assert.Equal(New Point3d(0, 0, 100), c.Center)
        Assert.Equal(10, c.Radius)
        Assert.Equal("ROUTES", c.Layer)
        ' Cover 3 + 0.01 y - 0.012 x - 0.0045 L must exceed 1.2: x = 200 is never reached, (100,0)
        ' only first. The longest route (500) is found, its first edge banned, the next (400) found,
        ' then the start has no edge left. Inverts rise 0.45 per 100 from 97.
        Dim routes = Objs(Of Polyline3d)(db)
        ' Each route as flat x,y pairs in vertex order: six vertices over 500 for the first, five
        ' over 400 for the second.
        Dim expected = {({0, 0, 100, 0, 100, 100, 0, 100, 0, 200, 100, 200}), ({0, 0, 0, 100, 100, 100, 100, 200, 0, 200})}
        Assert.Equal(2, routes.Count)
        For r = 0 To 1
            Assert.Equal("ROUTES", routes(r).Layer)
            Dim pl = routes(r)
            ' Vertices are separate database objects, so each route's count is taken by matching
            ' their owner to the polyline.
            Assert.Equal(expected(r).Length \ 2, db.IdsOf(Of PolylineVertex3d)().Where(Function(v) v.GetObject(OpenMode.ForRead).OwnerId = pl.ObjectId).Count())
            For i = 0 To expected(r).Length \ 2 - 1
                ' Vertex i sits at 97 + 0.45 i, since each edge is 100 long and rises 0.0045 per
                ' unit.
                Dim p As New Point3d(expected(r)(2 * i), expected(r)(2 * i + 1), 97 + 0.45 * i)
                Assert.True(pl.GetClosestPointTo(p, False).DistanceTo(p) < 0.000001, p.ToString())
            Next
        Next
        ' The closed ROUTES polyline outlines the route vertices: the rectangle 0..100 by 0..200,
        ' listed from the origin.
        Dim hull = Objs(Of Polyline)(db).Single(Function(p) p.Layer = "ROUTES")
        Assert.True(hull.Closed)
        Assert.Equal({New Point2d(0, 0), New Point2d(100, 0), New Point2d(100, 200), New Point2d(0, 200)},
                     Enumerable.Range(0, hull.NumberOfVertices).Select(Function(i) hull.GetPoint2dAt(i)))
    End Sub

    <Fact>
    Public Sub SewerFormChecksItsFieldsBeforeAskingForAStart()
        Dim db = OpenData()
        Dim settings As New Sewer.Settings()
        Dim f As New Sewer.SewerForm(settings)
        Try
            f.Show()
            ' Shorthand for a form text box by its field name.
            Dim box = Function(n As String) CType(Member(f, n), TextBox)
            Dim cmbLayer = CType(Member(f, "cmbLayer"), ComboBox), cmbSurface = CType(Member(f, "cmbSurface"), ComboBox)
            ' An unparsable depth must stop the run with one message naming the field.
            box("txtStartDepth").Text = "abc"
            Assert.Equal({"Неверное значение: StartDepth"}, Click(f, "Проанализировать", "OK"))
            ' Values parsed before a failed check stay in the shared settings.
            box("txtStartDepth").Text = "1,5"
            Assert.Equal({"StartDepth должен быть больше MinDepth."}, Click(f, "Проанализировать", "OK"))
            Assert.Equal(1.5, settings.StartDepth)
            box("txtStartDepth").Text = "3"
            box("txtTopCount").Text = "51"
            Assert.Equal({"TopCount должен быть от 1 до 50."}, Click(f, "Проанализировать", "OK"))
            box("txtTopCount").Text = "5"
            ' Index -1 empties the selection, which must trigger the missing-layer check.
            cmbLayer.SelectedIndex = -1
            Assert.Equal({"Выберите слой трасс."}, Click(f, "Проанализировать", "OK"))
            cmbLayer.SelectedItem = "Defpoints"
            cmbSurface.SelectedIndex = -1
            Assert.Equal({"Выберите поверхность."}, Click(f, "Проанализировать", "OK"))
            ' A layer without tracks fails after the start point, drawing nothing.
            cmbSurface.SelectedItem = "EG"
            HostSession.Feed("0,0")
            Assert.Equal({"Не найдено трасс на выбранном слое."}, Click(f, "Проанализировать", "OK"))
        Finally
            f.Dispose()
        End Try
        ' None of the failed runs may draw a start circle or a route.
        Assert.Empty(Objs(Of Circle)(db))
        Assert.Empty(Objs(Of Polyline3d)(db))
    End Sub

    <Fact>
    Public Sub CorEditListsEachRegionsWidthByStation()
        OpenData()
        ' The plugin is loaded only if CorEdit is not yet a known command.
        If Not HostSession.CommandNames.Contains("CorEdit") Then HostSession.LoadPlugin(GetType(CData.CData.MyPlugin).Assembly.Location)
        HostSession.RunCommand("CorEdit")
        ' The command shows the palette as an open form, found here by its title.
        Dim palette = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Single(Function(x) x.Text = "Данные коридоров")
        Try
            ' The control tree is flattened recursively, so the user control is found at any depth
            ' under the palette.
            Dim all As Func(Of Control, IEnumerable(Of Control)) = Function(c) c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(all(x)))
            Dim uc = all(palette).OfType(Of CData.UC_Corridor)().Single()
            Dim tsLoad = CType(Member(uc, "tsLoad"), ToolStripSplitButton)
            Assert.Equal("Получить данные коридоров", tsLoad.Text)
            ' The corridor item in the split button's drop-down starts the load.
            tsLoad.DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "Коридор").PerformClick()
            ' Each row is read as "region station width"; the query is lazy, so the later check
            ' re-reads the grid after the second load.
            Dim rows = CType(Member(uc, "grdCorridor"), DataGridView).Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).
                Select(Function(r) $"{r.Cells(0).Value} {r.Cells(1).Value} {r.Cells(2).Value}")
            ' Step 50 from each region's start; the width spans the outermost offsets there.
            Assert.Equal({"Road 0 7", "Road 50 8.5", "Road 100 12", "Road 100 12", "Road 150 8", "Ramp 10 6.5", "Ramp 60 8"}, rows)
            ' The progress bar must be hidden again once loading has finished.
            Assert.False(CType(Member(uc, "tsProgr"), ToolStripProgressBar).Visible)
            ' A step of 1.5 lists every station up to each region's end.
            CType(Member(uc, "tsShag"), ToolStripTextBox).Text = "1.5"
            tsLoad.DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "Коридор").PerformClick()
            ' The fine-step load must write no error text to the log.
            Assert.DoesNotContain("Ошибка", HostSession.Log.ToString())
            ' Ramp starts at 10 and its last step inside it is 10 + 33 × 1.5 = 59.5, as the
            ' earlier rows show Ramp ending by 60.
            Assert.Equal("Ramp 59.5 8", rows.Last())
        Finally
            palette.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub CorridorStepFallsBackTo50WhenNotANumberOrZero()
        Using uc As New CData.UC_Corridor()
            Dim tsShag = CType(Member(uc, "tsShag"), ToolStripTextBox)
            ' Each pair reads typed=expected: text and zero fall back to 50, a positive number
            ' stays.
            For Each t In {"abc=50", "0=50", "25=25"}
                tsShag.Text = t.Split("="c)(0)
                ' The Leave handler is invoked by reflection because the control never takes or
                ' loses focus in the test.
                uc.GetType().GetMethod("tsShag_Leave", Flags).Invoke(uc, {tsShag, EventArgs.Empty})
                Assert.Equal(t.Split("="c)(1), tsShag.Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingTheDefaultFamiliesListsTheirSizes()
        ' What AddPipe's LoadNetworkInfo (it names WPF) does once the family lists are filled.
        Dim db = OpenData()
        ' Family ids are looked up by their handles in the fixture.
        Dim fam = Function(h As Long) db.GetObjectId(False, New Handle(h), 0)
        Using item As New CData.ucPipeNetworkItem()
            Dim combo = Function(n As String) CType(Member(item, n), ComboBox)
            combo("cboPipeFamily").Items.Add(New CData.ComboItem("PVC Pipe", fam(&H51)))
            combo("cboStructFamily").Items.Add(New CData.ComboItem("Manhole", fam(&H53)))
            ' Selecting each family must fill its size combo and store its id in the item's
            ' private field, as the next checks read.
            combo("cboPipeFamily").SelectedIndex = 0
            combo("cboStructFamily").SelectedIndex = 0
            Assert.Equal("PVC 200", combo("cboPipePart").Text)
            Assert.Equal("MH 1000", combo("cboStructPart").Text)
            Assert.Equal({fam(&H51), fam(&H53)}, {Member(item, "_pipeFamilyId"), Member(item, "_structFamilyId")})
        End Using
    End Sub

    <Fact>
    Public Sub DeletingANetworkErasesItsPipesStructuresAndLabels()
        Dim db = OpenData()
        Dim storm = Objs(Of Network)(db).Single(Function(n) n.Name = "Storm")
        Using item As New CData.ucPipeNetworkItem()
            ' The delete runs through an item control that is created but never shown.
            item.DeleteNetworkWithAllParts(storm.ObjectId)
        End Using
        ' storm was read before the delete; its id must now report erased.
        Assert.True(storm.ObjectId.IsErased)
        Assert.Equal({"Sewer"}, Objs(Of Network)(db).Select(Function(n) n.Name))
        ' What is left are the other network's parts, one pipe and one structure.
        Dim sewer = Objs(Of Network)(db).Single()
        ' OrderBy on a Boolean puts False first, so pipes precede structures to match the expected
        ' pipe-then-structure ids.
        Assert.Equal(sewer.GetPipeIds().Cast(Of ObjectId)().Concat(sewer.GetStructureIds().Cast(Of ObjectId)()), db.IdsOf(Of Part)().OrderBy(Function(i) TypeOf i.GetObject(OpenMode.ForRead) Is [Structure]))
        Assert.Equal(2, db.IdsOf(Of Part)().Count)
        ' No label of any kind may remain in the drawing.
        Assert.Empty(Objs(Of Core.Label)(db))
    End Sub
End Class
