' Issue 9: plan commands (PipeCentre, ScaleAndMaybeRotate, CreateTwoDims, OverlapAreasAndOutline,
' LevelBlock with its SurfaceBlockPanel palette) and MyCommands.FindClosestPoints.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports CivilPipe = Autodesk.Civil.DatabaseServices.Pipe

Public Class PlanCommandTests
    Inherits HostTest

    ''' <summary>
    ''' Set after the first Run loads the plug-in assembly. It is shared, so every later test of
    ''' this class skips loading it again.
    ''' </summary>
    Private Shared loaded As Boolean

    ''' <summary>Runs the command as the host does, its prompts answered in turn; returns what it printed.</summary>
    Private Shared Function Run(name As String, ParamArray answers As String()) As String
        ' The two statements after Then run together, and only while loaded is False.
        If Not loaded Then HostSession.LoadPlugin(GetType(CData.CData.MyPlugin).Assembly.Location) : loaded = True
        ' The log is cleared before the answers are queued, so the returned text holds only this
        ' command's output. The tests match its last message with EndsWith.
        HostSession.Log.Clear()
        ' "*Cancel*" among the answers stands for cancelling the prompt it falls on. The tests use
        ' it to check each command's cancel message.
        HostSession.Feed(answers)
        ' A False result from RunCommand fails the test before the log is read.
        Assert.True(HostSession.RunCommand(name))
        Return HostSession.Log.ToString()
    End Function

    Private Shared Function Count(text As String, part As String) As Integer
        ' Splitting on the whole substring gives one more piece than there are matches. For
        ' example, "a,b,c" split on "," gives 3 pieces, so the count is 2. Overlapping matches
        ' count once, so "aaa" holds one "aa".
        Return text.Split({part}, StringSplitOptions.None).Length - 1
    End Function

    Private Shared Function H(id As ObjectId) As String
        ' The tests answer entity-pick prompts with this handle text, and the command picks the
        ' object that carries it.
        Return id.Handle.ToString()
    End Function

    Private Function AddPipe(a As Point3d, b As Point3d) As ObjectId
        Return Add(New CivilPipe() With {.StartPoint = a, .EndPoint = b})
    End Function

    Private Function AddPoly(closed As Boolean, ParamArray xy As Double()) As ObjectId
        Dim pl As New Polyline()
        For i = 0 To xy.Length - 1 Step 2
            ' Each (x, y) pair becomes a vertex at the end of the polyline, with no bulge and no
            ' width. The values must come in pairs: (0,0, 10,0) gives two vertices.
            pl.AddVertexAt(pl.NumberOfVertices, New Point2d(xy(i), xy(i + 1)), 0, 0, 0)
        Next
        pl.Closed = closed
        Return Add(pl)
    End Function

    ''' <summary>tests/data/plan.drawing: blocks (dynamic, its anonymous copy, a plain empty one),
    ''' their references and the TIN "EG" (Z = 100 + 0.1 X + 0.1 Y over 0..100 x 0..100).</summary>
    Private Shared Function OpenPlan() As Database
        ' The file sits in the data folder beside the test assembly. Commands run after this act
        ' on it, as the tests read their changes back through this Database.
        Return HostSession.OpenDrawing(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(PlanCommandTests).Assembly.Location), "data", "plan.drawing")).Database
    End Function

    Private Shared Function Ref(d As Database, handle As Long) As BlockReference
        ' The handle is given as a number, such as &H43. The object is opened for read to check
        ' its Position after a command.
        Return CType(d.GetObjectId(False, New Handle(handle), 0).GetObject(OpenMode.ForRead), BlockReference)
    End Function

    Private Shared Function Palette() As Form
        ' The palette is found by its window title. Single fails if it is not open or if a second
        ' copy exists, which the reuse test relies on.
        Return Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = "Панель Civil Tools")
    End Function

    Private Shared Function Panel(f As Form) As CData.SurfaceBlockPanel
        ' The panel lies in the only page of the only tab control. Each Single fails if that
        ' layout changes.
        Return f.Controls.OfType(Of TabControl)().Single().TabPages.Cast(Of TabPage)().Single().Controls.OfType(Of CData.SurfaceBlockPanel)().Single()
    End Function

    <Fact>
    Public Sub PipeCentreMovesTheNearestEndOfTheEditedPipe()
        Dim main = AddPipe(New Point3d(0, 0, 10), New Point3d(50, 0, 9))
        Dim edit = AddPipe(New Point3d(80, 5, 8), New Point3d(51, 1, 8.5))
        ' The nearest pair of ends is the edited pipe's (51,1,8.5) and the main pipe's (50,0,9),
        ' 1.5 apart. So only that end moves, taking Z 9 as well, and the main pipe stays as it
        ' was.
        Run("PipeCentre", H(main), H(edit))
        Dim p = CType(edit.GetObject(OpenMode.ForRead), CivilPipe)
        Assert.Equal(New Point3d(80, 5, 8), p.StartPoint)
        Assert.Equal(New Point3d(50, 0, 9), p.EndPoint)
        Assert.Equal(New Point3d(50, 0, 9), CType(main.GetObject(OpenMode.ForRead), CivilPipe).EndPoint)
    End Sub

    <Fact>
    Public Sub PipeCentreTakesTheFirstPairOnATieAndReportsACancelledPick()
        ' All four pairs of ends lie sqrt(26) apart: the first (start to start) wins.
        Dim main = AddPipe(New Point3d(0, 0, 0), New Point3d(10, 0, 0))
        Dim edit = AddPipe(New Point3d(5, 1, 0), New Point3d(5, -1, 0))
        Run("PipeCentre", H(main), H(edit))
        Dim p = CType(edit.GetObject(OpenMode.ForRead), CivilPipe)
        ' The edited pipe's start is the end that moves onto the main pipe's start. Its other end
        ' keeps (5,-1,0).
        Assert.Equal(New Point3d(0, 0, 0), p.StartPoint)
        Assert.Equal(New Point3d(5, -1, 0), p.EndPoint)

        Dim line = Add(New Line(New Point3d(0, 5, 0), New Point3d(9, 5, 0)))
        ' A line is not taken as the main pipe. The cancel that follows ends the command, and the
        ' main-pipe prompt is in the log.
        Dim log = Run("PipeCentre", H(line), "*Cancel*")
        Assert.Contains("Выберите основную трубу.", log)
        Assert.EndsWith("Выбор примитива отменен.", log)
        ' Cancelling the second pick also ends the command. The pipe moved by the first run keeps
        ' its start.
        Assert.EndsWith("Выбор примитива отменен.", Run("PipeCentre", H(main), "*Cancel*"))
        Assert.Equal(New Point3d(0, 0, 0), p.StartPoint)
    End Sub

    <Fact>
    Public Sub ScaleAndMaybeRotateScalesAboutTheCentreThenTurns()
        Dim sq = AddPoly(True, 0, 0, 10, 0, 10, 10, 0, 10)
        Dim log = Run("ScaleAndMaybeRotate", H(sq), "2", "90")
        ' Twice as large about (5,5), so -5..15, then a quarter turn counter-clockwise.
        Dim pl = CType(sq.GetObject(OpenMode.ForRead), Polyline)
        ' Vertex 0 goes from (0,0) to (-5,-5) by scaling. Turned 90° about (5,5), its offset
        ' (-10,-10) becomes (10,-10), giving (15,-5). Vertex 1 goes from (10,0) to (15,-5), then
        ' to (15,15).
        Dim a = pl.GetPoint2dAt(0), b = pl.GetPoint2dAt(1)
        ' Rounding to 9 places absorbs the floating error the rotation leaves in the coordinates.
        Assert.Equal({15.0, -5, 15, 15}, {a.X, a.Y, b.X, b.Y}.Select(Function(v) Math.Round(v, 9)))
        Assert.EndsWith("Операция завершена. Масштаб: 2, Поворот (°): 90", log)
    End Sub

    <Fact>
    Public Sub ScaleAndMaybeRotateRefusesZeroAndNegativeFactorsAndTakesTheDefaults()
        Dim ln = Add(New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0)))
        Dim log = Run("ScaleAndMaybeRotate", H(ln), "0", "-3", "3", "-90")
        ' The factor prompt shows once before 0, again before -3, and a third time before 3 is
        ' taken.
        Assert.Equal(3, Count(log, "Введите фактор масштаба <2500>"))
        ' Three times as long about (5,0); a negative angle does not turn it.
        Dim l = CType(ln.GetObject(OpenMode.ForRead), Line)
        ' Scaling by 3 about the midpoint (5,0) moves the ends from 0 and 10 to 5 - 15 and 5 + 15.
        Assert.Equal(New Point3d(-10, 0, 0), l.StartPoint)
        Assert.Equal(New Point3d(20, 0, 0), l.EndPoint)
        Assert.EndsWith("Масштаб: 3, Поворот (°): -90", log)
        ' With no object picked, the command stops before asking for a factor.
        Assert.EndsWith("Выбор отменён или объект не выбран.", Run("ScaleAndMaybeRotate", "*Cancel*"))

        ' A reference to an empty block has no extents: scaled and turned about its insertion point.
        Dim d = OpenPlan()
        ' "43" is the reference's handle text. The two empty answers take the defaults: a factor
        ' of 2500 and a 180° turn. Both act about the insertion point, so Position stays at
        ' (15,15,0).
        log = Run("ScaleAndMaybeRotate", "43", "", "")
        Dim p = Ref(d, &H43).Position
        Assert.Equal({15.0, 15, 0}, {p.X, p.Y, p.Z}.Select(Function(v) Math.Round(v, 6)))
        Assert.EndsWith("Масштаб: 2500, Поворот (°): 180", log)
    End Sub

    <Fact>
    Public Sub CreateTwoDimsAddsTwoChainedDimensionsInTheCurrentStyle()
        Dim style As ObjectId
        Using tr = Db.TransactionManager.StartTransaction()
            ' A named style is added and made current. The saved dimensions can then be checked to
            ' point at its handle.
            style = CType(tr.GetObject(Db.DimStyleTableId, OpenMode.ForWrite), DimStyleTable).Add(New DimStyleTableRecord() With {.Name = "ГОСТ"})
            tr.Commit()
        End Using
        Db.Dimstyle = style
        ' Cancelling the third point leaves the drawing without either dimension.
        Run("CreateTwoDims", "0,0,0", "10,0,0", "*Cancel*")
        Assert.Empty(Entities(Of AlignedDimension)())

        ' The second dimension starts at the first one's end point (10,0,0). Each dimension's
        ' DimLinePoint lands midway along its points: (5,0,0) and (10,2.5,0).
        Run("CreateTwoDims", "0,0,0", "10,0,0", "10,5,0")
        Dim dims = Entities(Of AlignedDimension)()
        Assert.Equal(2, dims.Count)
        Assert.All(dims, Sub(x) Assert.Equal(Db.CurrentSpaceId, x.OwnerId))
        Dim file = IO.Path.GetTempFileName()
        HostSession.SaveDrawing(file)
        ' The saved text puts each property of an object on a new line indented by two spaces.
        ' Turning that break into " | " puts one dimension's properties on a single line, so one
        ' Contains checks them in order.
        Dim text = IO.File.ReadAllText(file).Replace(vbLf & "  ", " | ")
        IO.File.Delete(file)
        Dim st = "DimensionText = """" | DimensionStyle = #" & H(style)
        Assert.Contains("XLine1Point = P(0,0,0) | XLine2Point = P(10,0,0) | DimLinePoint = P(5,0,0) | " & st, text)
        Assert.Contains("XLine1Point = P(10,0,0) | XLine2Point = P(10,5,0) | DimLinePoint = P(10,2.5,0) | " & st, text)
    End Sub

    <Fact>
    Public Sub OverlapAreasAndOutlineIntersectsTheUnitedGroups()
        Dim a1 = AddPoly(True, 0, 0, 10, 0, 10, 10, 0, 10)
        Dim a2 = AddPoly(True, 10, 0, 20, 0, 20, 10, 10, 10)
        Dim open = AddPoly(False, 0, 0, 30, 30)
        Dim notCurve = Add(New AlignedDimension(New Point3d(0, 0, 0), New Point3d(1, 0, 0), New Point3d(0, 1, 0), "", Db.Dimstyle))
        Dim disk = Add(New Circle(New Point3d(10, 10, 0), Vector3d.ZAxis, 2))
        ' Group A is one answer naming four handles. The open polyline draws the skip message. The
        ' dimension is dropped without a message, as only one skip line is counted.
        Dim log = Run("OverlapAreasAndOutline", String.Join(" ", H(a1), H(a2), H(open), H(notCurve)), H(disk))
        ' The lower half of the disk lies in the united squares (only a quarter in either one).
        Assert.Equal(1, Count(log, "Одна из выбранных в A полилиний не замкнута. Пропускаю."))
        ' Either decimal separator is accepted, so the match holds under any culture. The $ pins
        ' the total as the last thing printed.
        Assert.Matches("Готово\. Общая площадь областей наложения: 6[.,]283 \(ед\.²\)$", log)
        Dim r = Entities(Of Region)().Single()
        ' Half of a radius-2 disk has area (π × 4) / 2 = 2π ≈ 6.283.
        Assert.Equal(2 * Math.PI, r.Area, 6)
        Assert.Equal(Db.CurrentSpaceId, r.OwnerId)
        ' The source curves stay: the three polylines and the circle are still there beside the
        ' new region.
        Assert.Equal(3, Entities(Of Polyline)().Count)
        Assert.Single(Entities(Of Circle)())
    End Sub

    <Fact>
    Public Sub OverlapAreasAndOutlineStopsWithoutAClosedCurveInAGroup()
        Dim sq = AddPoly(True, 0, 0, 10, 0, 10, 10, 0, 10)
        Dim open = AddPoly(False, 0, 0, 10, 0, 10, 10)
        ' Group B holds only an open polyline. After skipping it, B has no closed curve, so the
        ' command stops before making a region.
        Dim log = Run("OverlapAreasAndOutline", H(sq), H(open))
        Assert.Contains("Одна из выбранных в B полилиний не замкнута. Пропускаю.", log)
        Assert.EndsWith("Нет замкнутых полилиний в одной из групп. Прервано.", log)
        Assert.Empty(Entities(Of Region)())
        ' The cancel message names the group whose selection was cancelled: the first here, the
        ' second in the next run.
        Assert.EndsWith("Выбор первой группы отменён.", Run("OverlapAreasAndOutline", "*Cancel*"))
        Assert.EndsWith("Выбор второй группы отменён.", Run("OverlapAreasAndOutline", H(sq), "*Cancel*"))
    End Sub

    <Fact>
    Public Sub LevelBlockSetsTheChosenBlockOnTheSurface()
        Dim d = OpenPlan()
        ' Running the command opens the palette. Its lists stay empty until the refresh button is
        ' pressed.
        Run("LevelBlock")
        Dim p = Panel(Palette())
        Dim combos = p.Controls.OfType(Of ComboBox)().ToList()
        Dim buttons = p.Controls.OfType(Of Button)().ToList()
        buttons.Single(Function(b) b.Text = "Обновить").PerformClick()
        ' The first combo lists surfaces and the second lists block names.
        Assert.Equal({"EG"}, combos(0).Items.Cast(Of String)())
        ' Neither the anonymous copy (*U1) nor the plain block is listed.
        Assert.Equal({"Колодец"}, combos(1).Items.Cast(Of String)())
        combos(0).SelectedIndex = 0
        combos(1).SelectedIndex = 0
        ' DialogAnswers closes each message box with the queued answer and records its text in
        ' Shown.
        Using answers As New DialogAnswers("OK")
            buttons.Single(Function(b) b.Text = "Применить").PerformClick()
            Assert.Equal({"Обновлено блоков: 2"}, answers.Shown)
        End Using
        ' The anonymous copy goes by its dynamic block's name; the one at (500,500) is off the surface.
        Assert.Equal(102, Ref(d, &H40).Position.Z, 9)
        Assert.Equal(102.5, Ref(d, &H41).Position.Z, 9)
        Assert.Equal(New Point3d(500, 500, 0), Ref(d, &H42).Position)
        Assert.Equal(New Point3d(15, 15, 0), Ref(d, &H43).Position)
    End Sub

    <Fact>
    Public Sub LevelBlockShowsTheSamePaletteAgainAndAsksForBothChoices()
        Run("LevelBlock")
        Dim f = Palette()
        ' Its close box only hides it, as the host's does.
        f.Close()
        Assert.False(f.Visible)
        Run("LevelBlock")
        Assert.True(f.Visible)
        Assert.Same(f, Palette())
        Dim p = Panel(f)
        Dim combos = p.Controls.OfType(Of ComboBox)().ToList()
        Dim apply = p.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Применить")
        ' The surface choice is cleared while the block stays named. The first Apply then asks for
        ' both choices. The next Apply names a surface that does not exist.
        combos(0).SelectedIndex = -1 : combos(0).Text = ""
        combos(1).Text = "Колодец"
        Using answers As New DialogAnswers("OK", "OK")
            apply.PerformClick()
            combos(0).Text = "Нет такой"
            apply.PerformClick()
            Assert.Equal({"Выберите и поверхность, и блок.", "Поверхность не найдена."}, answers.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub FindClosestPointsKeepsTheFirstOfEqualPairs()
        Dim c As New CData.CData.MyCommands()
        Dim pts = {New Point3d(0, 0, 0), New Point3d(5, 0, 0), New Point3d(5, 3, 0), New Point3d(8, 3, 0), New Point3d(20, 0, 0)}.ToList()
        ' The pairs 1-2 and 2-3 are both 3 apart, the least distance here. The earlier pair, 1-2,
        ' is returned. One point gives Nothing.
        Dim r = c.FindClosestPoints(pts)
        Assert.Equal(pts(1), r.Item1)
        Assert.Equal(pts(2), r.Item2)
        Assert.Null(c.FindClosestPoints(pts.Take(1).ToList()))
    End Sub
End Class
