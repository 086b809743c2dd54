' Issue 10: alignment split commands. The drawing (data/alignsplit.drawing): alignment #30 of two
' lines (0,0)-(200,0)-(200,150); structures #40 at (50,3), #41 at (203,80), #42 at (199.5,0.5)
' (0.7 from the node at station 200), #44 at (-30,-30) before the start; circle #43; alignment #31:
' a line, then a quarter arc.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices

''' <summary>
''' Drives the alignment split commands through the host session on a fixture drawing, and checks
''' results by reading alignment #30's nodes back as rounded "x,y" text. The constructor loads the
''' plugin only when its command is not yet registered, then opens the drawing. Each test queues
''' prompt answers before running a command. It sets the plugin's authorization flag only around the
''' run and resets it in Finally, so later tests start unauthorized. It then compares the host log,
''' the node string, the stations or the circles the command drew.
''' </summary>
Public Class AlignmentSplitTests
    Inherits HostTest

    Private dwg As Database

    Public Sub New()
        ' The check is keyed on the SPLITALIGN command name, so the assembly is loaded at most
        ' once per session; it is found through a type it defines.
        If Not HostSession.CommandNames.Contains("SPLITALIGN") Then HostSession.LoadPlugin(GetType(CData.CData.MyPlugin).Assembly.Location)
        ' The drawing is resolved next to the test assembly, so the data folder must sit beside
        ' the built tests.
        dwg = HostSession.OpenDrawing(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(AlignmentSplitTests).Assembly.Location), "data", "alignsplit.drawing")).Database
    End Sub

    Private Function Align() As Alignment
        ' Alignment #30 is fetched by its fixed handle, read-only, each time, so every call sees
        ' the latest committed state.
        Return CType(dwg.GetObjectId(False, New Handle(&H30), 0).GetObject(OpenMode.ForRead), Alignment)
    End Function

    ''' <summary>The alignment's nodes in chain order, "x,y" each.</summary>
    Private Function Nodes() As String
        Dim segs = Align().Entities.Cast(Of AlignmentEntity)().ToList()
        ' Each segment gives its start point and the last one adds its end, so n segments yield
        ' n+1 nodes; the fixture's two lines give 0,0 200,0 200,150.
        Dim pts = segs.Select(Function(g) g.StartPoint).Concat({segs.Last().EndPoint})
        ' Rounding to six places hides floating-point noise from the split, so exact strings can
        ' be compared.
        Return String.Join(" ", pts.Select(Function(p) Math.Round(p.X, 6) & "," & Math.Round(p.Y, 6)))
    End Function

    Private Sub Run(name As String, ParamArray answers As String())
        ' Answers are queued before the command starts, so its prompts consume them in order.
        HostSession.Feed(answers)
        HostSession.RunCommand(name)
    End Sub

    ''' <summary>The circles the command drew (all but #43).</summary>
    Private Function Circles() As List(Of Circle)
        ' Circle #43 already exists in the fixture, so it is dropped by its handle text and only
        ' circles added by a command remain.
        Return dwg.IdsOf(Of Circle)().Where(Function(i) i.Handle.ToString() <> "43").Select(Function(i) CType(i.GetObject(OpenMode.ForRead), Circle)).ToList()
    End Function

    <Fact>
    Public Sub SplitAlignReplacesTheCrossedLineByTwo()
        ' While unauthorized, the command must show exactly one dialog, pressed OK here, and leave
        ' the alignment untouched.
        Using answers As New DialogAnswers("OK")
            Run("SPLITALIGN", "30", "100,-10", "100,10")
            Assert.Contains("активировать", answers.Shown.Single())
        End Using
        Assert.Equal("0,0 200,0 200,150", Nodes())
        ' The flag is reset in Finally so a failing run cannot leave later tests authorized.
        CData.CData.MyPlugin.IsAuthorized = True
        Try
            Run("SPLITALIGN", "30", "100,-10", "100,10")
        Finally
            CData.CData.MyPlugin.IsAuthorized = False
        End Try
        Assert.Contains("Разрез выполнен успешно.", HostSession.Log.ToString())
        ' The vertical line at x=100 crosses the first line (0,0)-(200,0), which becomes two lines
        ' meeting at 100,0.
        Assert.Equal("0,0 100,0 200,0 200,150", Nodes())
        Dim a = Align()
        ' Start stations follow the lengths: 0, 100 for the second half, 200 for the vertical
        ' line; the total 200 + 150 = 350 is unchanged by the split.
        Assert.Equal({0.0, 100.0, 200.0}, a.Entities.Cast(Of AlignmentEntity)().Select(Function(g) g.StartStation))
        Assert.Equal(350.0, a.EndingStation)
    End Sub

    <Fact>
    Public Sub SplitAlignFailsWhenTheLineMissesHitsANodeOrRunsAlongTheAlignment()
        CData.CData.MyPlugin.IsAuthorized = True
        Try
            ' On #30, (50,10)-(60,20) misses the alignment, (195,-5)-(205,5) crosses y=0 exactly
            ' at the node (200,0), and (10,0)-(50,0) runs along the first line.
            Run("SPLITALIGN", "30", "50,10", "60,20")
            Run("SPLITALIGN", "30", "195,-5", "205,5")
            Run("SPLITALIGN", "30", "10,0", "50,0")
            ' Across #31's arc: the arc is not replaced by lines.
            Run("SPLITALIGN", "31", "160,340", "180,320")
        Finally
            CData.CData.MyPlugin.IsAuthorized = False
        End Try
        ' Splitting on the failure text and subtracting one counts its occurrences, so all four
        ' runs must have failed.
        Assert.Equal(4, HostSession.Log.ToString().Split({"Разрез не выполнен."}, StringSplitOptions.None).Length - 1)
        Assert.Equal("0,0 200,0 200,150", Nodes())
        ' #31 is read by its own handle to show its line and arc kept their types.
        Dim arcAlign = CType(dwg.GetObjectId(False, New Handle(&H31), 0).GetObject(OpenMode.ForRead), Alignment)
        Assert.Equal({"Line", "Arc"}, arcAlign.Entities.Cast(Of AlignmentEntity)().Select(Function(g) g.EntityType.ToString()))
    End Sub

    <Fact>
    Public Sub SplitAlignStepMarksAndCutsAtEachStepStation()
        CData.CData.MyPlugin.IsAuthorized = True
        Try
            ' Enter takes the default step 160 and marks the nodes (Да).
            Run("SPLITALIGN_STEP", "30", "", "", "2")
        Finally
            CData.CData.MyPlugin.IsAuthorized = False
        End Try
        ' Stations 160 and 320 are cut: 160 lies on the first line, and 320 is 120 along the
        ' vertical line that starts at station 200, giving 200,120.
        Assert.Equal("0,0 160,0 200,0 200,120 200,150", Nodes())
        Assert.Contains("Разбиение завершено. Разрезов: 2", HostSession.Log.ToString())
        Assert.Equal({"160,0,2", "200,120,2"}, Circles().Select(Function(c) c.Center.X & "," & c.Center.Y & "," & c.Radius).OrderBy(Function(s) s))
        ' Every marker circle must be owned by the current space.
        Assert.True(Circles().All(Function(c) c.OwnerId = dwg.CurrentSpaceId))
    End Sub

    <Fact>
    Public Sub SplitAlignStepStopsAtAnExistingNodeAndNeedsAStationInside()
        CData.CData.MyPlugin.IsAuthorized = True
        Try
            ' Stations 300, 200 (the node) and 100: the cut at 300 is kept, 100 is never reached.
            Run("SPLITALIGN_STEP", "30", "100", "Нет")
            ' A step of 400 exceeds the length 350, so no station lies inside and the command only
            ' logs that there is none.
            Run("SPLITALIGN_STEP", "30", "400", "Нет")
        Finally
            CData.CData.MyPlugin.IsAuthorized = False
        End Try
        Dim log = HostSession.Log.ToString()
        Assert.Contains("Разбиение отменено. Вблизи пикета 200.000 уже существует узел (радиус 1.5м).", log)
        Assert.DoesNotContain("Разбиение завершено", log)
        Assert.Contains("Нет станций для разбиения.", log)
        ' Only the cut at station 300 remains, 100 along the vertical line at 200,100; answering
        ' Нет draws no circles.
        Assert.Equal("0,0 200,0 200,100 200,150", Nodes())
        Assert.Empty(Circles())
    End Sub

    <Fact>
    Public Sub SplitByStructCutsAtProjectedStructuresAndSkipsNearNodes()
        ' Structures are picked by handle text; 43 is the fixture's circle rather than a
        ' structure.
        Run("SPLIT_BY_STRUCT", "30", "40 41 42 43 44")
        Dim log = HostSession.Log.ToString()
        Assert.Contains("Колодец Колодец 3 пропущен: узел уже есть в радиусе 1м.", log)
        Assert.Contains("Колодец Колодец 4 пропущен: вне трассы.", log)
        Assert.Contains("Обработка завершена. Добавлено узлов: 2", log)
        ' #40 at (50,3) projects to 50,0 and #41 at (203,80) to 200,80; #42 lies 0.7 from the node
        ' at 200, inside the 1 m radius, and #44 lies before the start, so two nodes are added.
        Assert.Equal("0,0 50,0 200,0 200,80 200,150", Nodes())
    End Sub
End Class
