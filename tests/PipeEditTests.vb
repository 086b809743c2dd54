' Issue 4: CData_P's network table (F_Pipe), part 2: the edits on selected rows. Each test opens
' tests/data/pipeedit.drawing, refreshes the form and picks its network as the user does, selects
' rows, clicks the menu item and answers its dialogs and prompts.
' Grid rows: structures К1 (10,10), К2 (50,10), К3 (150,10), К4 (200,10); pipes К1-К2, К2-К3, К3-К4.
' Surface "Земля" is z = 100 + 0.01x + 0.01y up to x 100; К3 and К4 lie off it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports CData

''' <summary>
''' Presses the network form's edit menu items on the fixture network and checks both the parts in
''' the drawing and the grid cells. OpenForm opens the drawing, shows the form, refreshes it and
''' picks the first network, so every test starts from the same grid. S and P map grid numbers to
''' part handles, Sel replaces a grid's selection, and Click presses an item while answering its
''' dialogs in order. Command-line picks are fed beforehand as handle text, ending with a cancel
''' that stops pick loops. Expected elevations follow from the surface formula and the pipe sizes.
''' </summary>
Public Class PipeEditTests
    Inherits HostTest

    Private dwg As Database

    Private Function OpenForm() As F_Pipe
        ' dwg is set here, so Part, S and P work only after OpenForm has run.
        dwg = HostSession.OpenDrawing(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(PipeEditTests).Assembly.Location), "data", "pipeedit.drawing")).Database
        Dim f As New F_Pipe()
        f.Show()
        ' The refresh fills the network combo; selecting index 0 then loads that network's rows
        ' into both grids.
        f.tsUpdate.PerformClick()
        f.cmbNetwork.SelectedIndex = 0
        Return f
    End Function

    Private Function Part(Of T As DBObject)(h As Long) As T
        Return CType(dwg.GetObjectId(False, New Handle(h), 0).GetObject(OpenMode.ForRead), T)
    End Function
    Private Function S(n As Integer) As [Structure]
        ' Structure n maps to its handle: К1..К3 are #51..#53 and К4 is #56.
        Return Part(Of [Structure])({&H51, &H52, &H53, &H56}(n - 1))
    End Function
    Private Function P(n As Integer) As Pipe
        ' Pipe n maps to its handle: К1-К2 #54, К2-К3 #55, К3-К4 #57.
        Return Part(Of Pipe)({&H54, &H55, &H57}(n - 1))
    End Function

    Private Shared Sub Sel(g As DataGridView, ParamArray rows As Integer())
        ' Clearing first leaves exactly the given rows selected.
        g.ClearSelection()
        For Each r In rows
            g.Rows(r).Selected = True
        Next
    End Sub

    ''' <summary>Clicks the item with the dialogs answered in order; returns the dialogs' texts.</summary>
    Private Shared Function Click(item As ToolStripItem, ParamArray answers As String()) As List(Of String)
        Using d As New DialogAnswers(answers)
            item.PerformClick()
            Return d.Shown
        End Using
    End Function

    Private Shared Function Cell(g As DataGridView, col As DataGridViewColumn, row As Integer) As Object
        ' The grid indexer takes the column index first, then the row.
        Return g(col.Index, row).Value
    End Function

    <Fact>
    Public Sub SumpDepthOfSelectedStructures()
        Using f = OpenForm()
            Sel(f.grdStruct, 0, 1)
            ' The single answer fills the depth input box.
            Click(f.cDeth, "1")
            Assert.Equal(1.0, S(1).SumpDepth)
            Assert.Equal(1.0, S(2).SumpDepth)
            ' К3 was not selected and keeps the fixture depth 0.5.
            Assert.Equal(0.5, S(3).SumpDepth)
            Assert.Equal("1", Cell(f.grdStruct, f.colSOtstoyn, 0))
        End Using
    End Sub

    <Fact>
    Public Sub TextInsteadOfANumberChangesNothing()
        Using f = OpenForm()
            Sel(f.grdStruct, 0)
            Sel(f.grdPipe, 0)
            ' Each item opens its input box, gets text, and must end with the not-a-number message
            ' as its last dialog.
            For Each item In {f.cDeth, f.pDeth, f.pUpDown, f.pLevel, f.cUpDown, f.cLevel, f.УголПоворотаToolStripMenuItem}
                Assert.Equal("Не число", Click(item, "abc").Last())
            Next
            ' The profile edit first asks for picks: 62 is the pipe's profile part, and the cancel
            ' ends the pick loop.
            HostSession.Feed("62", "*Cancel*")
            Assert.Equal("Не число", Click(f.РедактироватьНаПрофилеToolStripMenuItem, "abc").Last())
            ' Nothing may have moved: depth, position, rotation and both pipe ends keep their
            ' fixture values.
            Assert.Equal(0.5, S(1).SumpDepth)
            Assert.Equal(New Point3d(10, 10, 100.5), S(1).Position)
            Assert.Equal(0.0, S(1).Rotation)
            Assert.Equal(New Point3d(10, 10, 98.12), P(1).StartPoint)
            Assert.Equal(New Point3d(50, 10, 97.92), P(1).EndPoint)
        End Using
    End Sub

    <Fact>
    Public Sub PipeDepthUnderItsSurface()
        Using f = OpenForm()
            Sel(f.grdPipe, 0)
            Click(f.pDeth, "2")
            ' surface - depth + D/2 + wall: 100.2 - 2 + 0.1 + 0.02 and 100.6 - 2 + 0.1 + 0.02
            Assert.Equal(98.32, P(1).StartPoint.Z, 9)
            Assert.Equal(98.72, P(1).EndPoint.Z, 9)
            ' Only z changes; the start keeps its x and y.
            Assert.Equal(New Point3d(10, 10, 0), New Point3d(P(1).StartPoint.X, P(1).StartPoint.Y, 0))
        End Using
    End Sub

    <Fact>
    Public Sub PipeOffItsSurfaceAsksOnce()
        Using f = OpenForm()
            ' Both pipes end off the surface: the first failure asks, the second is only coloured.
            Sel(f.grdPipe, 1, 2)
            ' Mono's rows share their template's style, .NET's have one each.
            For Each r As DataGridViewRow In f.grdPipe.Rows
                ' Giving each row its own style lets one row be coloured without colouring the
                ' rest.
                r.DefaultCellStyle = New DataGridViewCellStyle(r.DefaultCellStyle)
            Next
            ' Answers: 2 for the depth box, then Retry for the first off-surface message.
            Dim shown = Click(f.pDeth, "2", "Retry")
            ' The three dialogs are the depth box, the surface error and the follow-up message;
            ' the second failure raises none.
            Assert.Equal(3, shown.Count)
            Assert.Equal("The point is outside the surface.", shown(1))
            Assert.Equal("Надо выбрать другую поверхность", shown(2))
            ' К3-К4's end at 200,10 lies off the surface and keeps z 97.1.
            Assert.Equal(New Point3d(200, 10, 97.1), P(3).EndPoint)
            ' Only the second failure is coloured.
            Assert.Single(f.grdPipe.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.DefaultCellStyle.ForeColor.IsEmpty))
            ' К2-К3's start (on the surface) was moved before its end failed, and stays moved.
            Assert.Equal(98.72, P(2).StartPoint.Z, 9)
            ' К2-К3's end at 150,10 lies off the surface and keeps z 97.4.
            Assert.Equal(97.4, P(2).EndPoint.Z)
            Sel(f.grdPipe, 2)
            ' Abort stops the run, and the message about interruption by the user is the last
            ' dialog.
            Assert.Equal("Прервано пользователем", Click(f.pDeth, "2", "Abort").Last())
        End Using
    End Sub

    <Fact>
    Public Sub ReferenceSurfaceFromTheCombo()
        Using f = OpenForm()
            Sel(f.grdStruct, 0)
            Sel(f.grdPipe, 1)
            ' With no surface chosen in the combo, each item only shows one request for it.
            Assert.Equal({"Укажите поверхность"}, Click(f.cSurf))
            Assert.Equal({"Укажите поверхность"}, Click(f.pSurf))
            ' Index 1 holds the surface with handle #31.
            f.cmbSurfase.SelectedIndex = 1
            Click(f.cSurf)
            Click(f.pSurf)
            Dim proekt = Part(Of TinSurface)(&H31).ObjectId
            Assert.Equal(proekt, S(1).RefSurfaceId)
            Assert.Equal(proekt, P(2).RefSurfaceId)
            ' К2 was not selected and keeps surface #30.
            Assert.Equal(Part(Of TinSurface)(&H30).ObjectId, S(2).RefSurfaceId)
            Assert.Equal("Проект", Cell(f.grdStruct, f.colSSurf, 0))
            ' The pipe cell carries the surface id in its Tag.
            Assert.Equal(proekt, f.grdPipe(f.colPSurf.Index, 1).Tag)
        End Using
    End Sub

    <Fact>
    Public Sub MoveStructuresOntoTheirSurface()
        Using f = OpenForm()
            Sel(f.grdStruct, 0, 1)
            ' Both structures lie on the surface, so no dialog appears.
            Assert.Empty(Click(f.cSurfMove))
            ' The surface gives 100 + 0.01·10 + 0.01·10 = 100.2 at К1 and 100 + 0.5 + 0.1 = 100.6
            ' at К2.
            Assert.Equal(New Point3d(10, 10, 100.2), S(1).Position)
            Assert.Equal(100.6, S(2).Position.Z, 9)
            Assert.Equal(100.2, CDbl(Cell(f.grdStruct, f.colSZ, 0)), 9)
        End Using
    End Sub

    <Fact>
    Public Sub StructureOffItsSurfaceAsksEachTime()
        Using f = OpenForm()
            Sel(f.grdStruct, 2, 3)
            ' Each off-surface structure shows the error, and Ignore brings a continue prompt;
            ' answers run out at the fourth dialog, which DialogAnswers closes with Cancel.
            Assert.Equal({"The point is outside the surface.", "Продолжить", "The point is outside the surface.", "Продолжить"}, Click(f.cSurfMove, "Ignore", "OK", "Ignore"))
            ' Abort on the first error ends the run with the interruption message.
            Assert.Equal({"The point is outside the surface.", "Прервано пользователем"}, Click(f.cSurfMove, "Abort"))
            ' К3 keeps z 99 through both runs.
            Assert.Equal(99.0, S(3).Position.Z)
        End Using
    End Sub

    <Fact>
    Public Sub SwapFamilyAndSizeKeepsStyleAndDescription()
        Using f = OpenForm()
            Sel(f.grdPipe, 0)
            Sel(f.grdStruct, 0)
            ' With no family size chosen, each item refuses with a single message.
            Assert.Equal({"Необходимо указать семейство и типоразмер"}, Click(f.pFemaly))
            Assert.Equal({"Необходимо указать семейство и типоразмер"}, Click(f.cFemaly))
            f.cmbPipeStyle.SelectedIndex = 0
            ' Both combos of each pair must be set before the swap can run.
            f.cmbPipeSize.SelectedIndex = 1
            f.cmbStructureStyle.SelectedIndex = 0
            f.cmbStructSize.SelectedIndex = 1
            Assert.Empty(Click(f.pFemaly))
            Assert.Empty(Click(f.cFemaly))
            Assert.Equal("ПЭ 300", P(1).PartSizeName)
            Assert.Equal(0.3, P(1).InnerDiameterOrWidth)
            ' The outer diameter 0.35 for the inner 0.3 is compared to nine places to allow
            ' rounding.
            Assert.Equal(0.35, P(1).OuterDiameterOrWidth, 9)
            Assert.Equal("Труба", P(1).StyleName)
            Assert.Equal("ПЭ 300", Cell(f.grdPipe, f.colPTip, 0))
            Assert.Equal("КЦ-15", S(1).PartSizeName)
            Assert.Equal(1.7, S(1).DiameterOrWidth)
            ' The description and the style survive the part swap.
            Assert.Equal("К1", S(1).Description)
            Assert.Equal("Колодец", S(1).StyleName)
            Assert.Equal("Колодцы ЖБ", Cell(f.grdStruct, f.colSFamile, 0))
            ' К2-К3 was not selected and keeps its size.
            Assert.Equal("ПЭ 200", P(2).PartSizeName)
        End Using
    End Sub

    <Fact>
    Public Sub RaiseAndLowerPipesAndStructures()
        Using f = OpenForm()
            Sel(f.grdPipe, 0)
            Sel(f.grdStruct, 0)
            ' +1 raises both pipe ends by 1 (98.12 to 99.12) and -1 lowers the structure from
            ' 100.5 to 99.5.
            Click(f.pUpDown, "1")
            Click(f.cUpDown, "-1")
            Assert.Equal(99.12, P(1).StartPoint.Z, 9)
            Assert.Equal(98.92, P(1).EndPoint.Z, 9)
            Assert.Equal(New Point3d(10, 10, 99.5), S(1).Position)
            Assert.Equal(99.5, CDbl(Cell(f.grdStruct, f.colSZ, 0)), 9)
        End Using
    End Sub

    <Fact>
    Public Sub SetPipeBottomAndStructureElevation()
        Using f = OpenForm()
            Sel(f.grdPipe, 0)
            Sel(f.grdStruct, 1)
            ' Both ends get the same invert, so the pipe becomes level.
            Click(f.pLevel, "97")
            Click(f.cLevel, "101")
            ' The bottom at 97: the centre line at 97 + 0.1 + 0.02 at both ends.
            Assert.Equal(97.12, P(1).StartPoint.Z, 9)
            Assert.Equal(97.12, P(1).EndPoint.Z, 9)
            ' The structure takes the given elevation and keeps its x and y.
            Assert.Equal(New Point3d(50, 10, 101), S(2).Position)
        End Using
    End Sub

    <Fact>
    Public Sub CopyElevationsFromAPickedPipe()
        Using f = OpenForm()
            Sel(f.grdPipe, 2)
            ' Cancelling the pick leaves К3-К4 unchanged.
            HostSession.Feed("*Cancel*")
            f.pLevelPipe.PerformClick()
            Assert.Equal(New Point3d(150, 10, 97.4), P(3).StartPoint)
            ' A structure is refused; the pipe К1-К2 gives its start and end elevations.
            HostSession.Feed("51", "54")
            f.pLevelPipe.PerformClick()
            Assert.Contains("Должна быть труба", HostSession.Log.ToString())
            ' К3-К4 takes К1-К2's 98.12 and 97.92 at its own x and y.
            Assert.Equal(New Point3d(150, 10, 98.12), P(3).StartPoint)
            Assert.Equal(New Point3d(200, 10, 97.92), P(3).EndPoint)
        End Using
    End Sub

    <Fact>
    Public Sub RotationOfStructuresInDegrees()
        Using f = OpenForm()
            Sel(f.grdStruct, 0)
            Click(f.УголПоворотаToolStripMenuItem, "90")
            ' 90 degrees is stored as π/2 radians, while the grid shows degrees.
            Assert.Equal(Math.PI / 2, S(1).Rotation, 12)
            Assert.Equal("90", Cell(f.grdStruct, f.colSRotation, 0))
        End Using
    End Sub

    <Fact>
    Public Sub StylesFromTheStyleCombos()
        Using f = OpenForm()
            Sel(f.grdPipe, 0)
            Sel(f.grdStruct, 0)
            Assert.Equal({"Необходимо указать стиль трубы"}, Click(f.ПоменятьСтильToolStripMenuItem))
            Assert.Equal({"Необходимо указать стиль колодца"}, Click(f.ПоменятьСтильКолодцаToolStripMenuItem))
            ' Index 1 of each style combo gives the dashed pipe style and the corner structure
            ' style checked below.
            f.cmbPstyle.SelectedIndex = 1
            f.cmbSstyle.SelectedIndex = 1
            Click(f.ПоменятьСтильToolStripMenuItem)
            Click(f.ПоменятьСтильКолодцаToolStripMenuItem)
            Assert.Equal("Труба пунктир", P(1).StyleName)
            Assert.Equal("Угол", S(1).StyleName)
            Assert.Equal("Угол", Cell(f.grdStruct, f.colSStyle, 0))
            ' К2-К3 was not selected and keeps its style.
            Assert.Equal("Труба", P(2).StyleName)
        End Using
    End Sub

    <Fact>
    Public Sub AlignmentForStructuresAndPipes()
        Using f = OpenForm()
            Sel(f.grdStruct, 0, 1)
            Sel(f.grdPipe, 0)
            For Each item In {f.НазначитьТрассуToolStripMenuItem, f.НазначитьТрассуToolStripMenuItem1, f.НазначитьТрассуЕслиНеНазначенаToolStripMenuItem}
                ' Each of the three items asks for an alignment while none is chosen in the combo.
                Assert.Equal({"Укажите трассу"}, Click(item))
            Next
            f.cmbAligment.SelectedIndex = 1
            ' This item assigns the pipes and the other one the structures, as the checks show.
            Click(f.НазначитьТрассуToolStripMenuItem1)
            Assert.Equal("Трасса 2", P(1).RefAlignmentName)
            Assert.Equal("Трасса 2", Cell(f.grdPipe, f.colPAligm, 0))
            Click(f.НазначитьТрассуToolStripMenuItem)
            Assert.Equal("Трасса 2", S(1).RefAlignmentName)
            Assert.Equal("Трасса 2", S(2).RefAlignmentName)
        End Using
    End Sub

    <Fact>
    Public Sub AlignmentOnlyWhereEmpty()
        Using f = OpenForm()
            Sel(f.grdStruct, 0, 1)
            f.cmbAligment.SelectedIndex = 1
            Click(f.НазначитьТрассуЕслиНеНазначенаToolStripMenuItem)
            ' К1 already had Трасса 1 and keeps it; only the unassigned К2 takes Трасса 2.
            Assert.Equal("Трасса 1", S(1).RefAlignmentName)
            Assert.Equal("Трасса 2", S(2).RefAlignmentName)
            Assert.Equal("Трасса 2", Cell(f.grdStruct, f.colSAligm, 1))
        End Using
    End Sub

    <Fact>
    Public Sub RenameStructuresByPickUntilCancelled()
        Using f = OpenForm()
            ' A pipe is refused; an empty answer keeps the description.
            HostSession.Feed("54", "51", "52", "*Cancel*")
            ' Input answers: А-1 for К1 and an empty string for К2; the cancel ends the pick loop.
            Click(f.ПереименоватьКолодецToolStripMenuItem, "А-1", "")
            Assert.Contains("Должен быть колодец", HostSession.Log.ToString())
            Assert.Equal("А-1", S(1).Description)
            Assert.Equal("К2", S(2).Description)
            Assert.Equal("А-1", Cell(f.grdStruct, f.colSPrim, 0))
        End Using
    End Sub

    <Fact>
    Public Sub AppendTextToDescriptions()
        Using f = OpenForm()
            Sel(f.grdStruct, 0, 1)
            Click(f.ТекстToolStripMenuItem, "-н")
            ' An empty suffix changes nothing, so the descriptions carry -н once.
            Click(f.ТекстToolStripMenuItem, "")
            Assert.Equal("К1-н", S(1).Description)
            Assert.Equal("К2-н", S(2).Description)
            Assert.Equal("К3", S(3).Description)
        End Using
    End Sub

    <Fact>
    Public Sub DescriptionToName()
        Using f = OpenForm()
            Sel(f.grdStruct, 1)
            ' Only the selected К2 takes its description as its name; К1 keeps its default name.
            Click(f.tsDescrToName)
            Assert.Equal("К2", S(2).Name)
            Assert.Equal("К2", Cell(f.grdStruct, f.colSName, 1))
            Assert.Equal("Structure - (1)", S(1).Name)
        End Using
    End Sub

    <Fact>
    Public Sub NumberedDescriptionsInGridOrder()
        Using f = OpenForm()
            Sel(f.grdStruct, 3, 1)
            ' An empty prefix stops the run with the no-data message.
            Assert.Equal("Нет данных", Click(f.НазначитьИменаКолодцевToolStripMenuItem, "").Last())
            Click(f.НазначитьИменаКолодцевToolStripMenuItem, "Н")
            ' Numbers follow grid order, not selection order: К2 in row 1 gets 1 and К4 in row 3
            ' gets 2.
            Assert.Equal("Н1", S(2).Description)
            Assert.Equal("Н2", S(4).Description)
            Assert.Equal("К1", S(1).Description)
            Assert.Equal("Н2", Cell(f.grdStruct, f.colSPrim, 3))
        End Using
    End Sub

    <Fact>
    Public Sub EditOnProfileRenamesStructuresAndSlopesPipes()
        Using f = OpenForm()
            ' The profile-view parts of К1 (61) and of the pipe К1-К2 (62).
            HostSession.Feed("61", "62", "*Cancel*")
            ' Answers: the new description for the structure pick, then the slope in per mille for
            ' the pipe pick.
            Click(f.РедактироватьНаПрофилеToolStripMenuItem, "К1-п", "10")
            Assert.Equal("К1-п", S(1).Description)
            Assert.Equal("К1-п", Cell(f.grdStruct, f.colSPrim, 0))
            ' 10 per mille over 40 m from the start: the end 0.4 below the start.
            Assert.Equal(98.12, P(1).StartPoint.Z, 9)
            Assert.Equal(97.72, P(1).EndPoint.Z, 9)
            ' A negative slope runs from the end: the start 0.4 below the end.
            HostSession.Feed("62", "*Cancel*")
            Click(f.РедактироватьНаПрофилеToolStripMenuItem, "-10")
            ' The end stays at 97.72 and the start goes 0.4 below it, to 97.32.
            Assert.Equal(97.32, P(1).StartPoint.Z, 9)
        End Using
    End Sub

    <Fact>
    Public Sub MarkSelectedStructuresWithCircles()
        Using f = OpenForm()
            Sel(f.grdStruct, 0, 1)
            ' A non-number draws no circle.
            Click(f.tscMark, "abc")
            Assert.Empty(dwg.IdsOf(Of Circle)())
            Click(f.tscMark, "2")
            Dim circles = dwg.IdsOf(Of Circle)().Select(Function(i) CType(i.GetObject(OpenMode.ForRead), Circle)).ToList()
            ' One circle per selected structure, at its x and y with z 0.
            Assert.Equal({New Point3d(10, 10, 0), New Point3d(50, 10, 0)}, circles.Select(Function(c) c.Center).OrderBy(Function(c) c.X))
            Assert.All(circles, Sub(c)
                                    Assert.Equal(2.0, c.Radius)
                                    ' Every circle has colour index 50 and lies on Defpoints.
                                    Assert.Equal(50, c.ColorIndex)
                                    Assert.Equal("Defpoints", c.Layer)
                                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub DescriptionCellEditAndPasteWriteTheStructure()
        Using f = OpenForm()
            Dim g = f.grdStruct
            g.CurrentCell = g(f.colSPrim.Index, 0)
            ' The cell edit is committed with EndEdit and must write К1's description.
            g.BeginEdit(True)
            g.EditingControl.Text = "Р1"
            g.EndEdit()
            Assert.Equal("Р1", S(1).Description)
            Clipboard.SetText("П2" & vbCrLf & "П3")
            g.CurrentCell = g(f.colSPrim.Index, 1)
            ' Ctrl+V is delivered by calling the KeyDown handler directly; the two clipboard lines
            ' fill rows 1 and 2 of the description column.
            GetType(F_Pipe).GetMethod("grdStruct_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {g, New KeyEventArgs(Keys.Control Or Keys.V)})
            Assert.Equal("П2", S(2).Description)
            Assert.Equal("П3", S(3).Description)
            Assert.Equal("П3", Cell(g, f.colSPrim, 2))
            ' Spreadsheet text ends in a line break, which pastes nothing; a block that starts left
            ' of the description column still writes the description.
            Dim paste = Sub(text As String, col As DataGridViewColumn, row As Integer)
                            Clipboard.SetText(text)
                            g.CurrentCell = g(col.Index, row)
                            GetType(F_Pipe).GetMethod("grdStruct_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {g, New KeyEventArgs(Keys.Control Or Keys.V)})
                        End Sub
            ' Kept to show the pastes below leave row 1's name and К4's description alone.
            Dim name1 = Cell(g, f.colSName, 1), last = S(4).Description
            ' Only А1 reaches К1's description, and the trailing line break adds no second row.
            paste("Н1" & vbTab & vbTab & "А1" & vbCrLf, f.colSName, 0)
            paste("Н3" & vbCrLf, f.colSPrim, 2)
            Assert.Equal({"А1", "П2", "Н3", last}, {S(1).Description, S(2).Description, S(3).Description, S(4).Description})
            Assert.Equal(name1, Cell(g, f.colSName, 1))
            ' The pipe grid's paste takes the line break the same way.
            Dim gp = f.grdPipe, next1 = Cell(gp, f.colPName, 1)
            Clipboard.SetText("Т1" & vbCrLf)
            gp.CurrentCell = gp(f.colPName.Index, 0)
            GetType(F_Pipe).GetMethod("grdPipe_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {gp, New KeyEventArgs(Keys.Control Or Keys.V)})
            Assert.Equal({"Т1", next1}, {Cell(gp, f.colPName, 0), Cell(gp, f.colPName, 1)})
        End Using
    End Sub

    <Fact>
    Public Sub CannotAssignStructuresSaysSo()
        Using f = OpenForm()
            ' The item answers with a single message that the structures cannot be assigned.
            Assert.Equal({"Не получается назначить колодцы"}, Click(f.pRevers))
        End Using
    End Sub
End Class
