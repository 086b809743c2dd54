' Issue 7: Vybor (F_Vybor, the structure schedule) and Collision_Find (F_Collisions with
' CollisionAnalyzer and CollisionStorage). Both commands are licensed and name WPF types, so the
' tests open their forms directly.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.Civil.DatabaseServices

Public Class VyborCollisionTests
    Inherits HostTest

    ' === F_Vybor on tests/data/vybor.drawing ===

    Private Function OpenVybor() As CData.F_Vybor
        ' The drawing is opened before the form is built, so the form reads this drawing.
        HostSession.OpenDrawing(IO.Path.Combine(AppContext.BaseDirectory, "data", "vybor.drawing"))
        Dim f As New CData.F_Vybor()
        ' The grids and combos are read right after Show returns, so the form fills them while it
        ' loads.
        f.Show()
        Return f
    End Function

    ''' <summary>Ticks network "Сеть А" and style "Колодец", then collects.</summary>
    Private Shared Sub Collect(f As CData.F_Vybor)
        ' Column 0 holds the check box and column 1 the name. Single fails if the name is missing
        ' or appears twice.
        f.grdNetwork.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(1).Value) = "Сеть А").Cells(0).Value = True
        f.grdStyle.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(1).Value) = "Колодец").Cells(0).Value = True
        ' The Go button fills grdData from the checked network and style only.
        f.tsGo.PerformClick()
    End Sub

    ''' <summary>Column col of each row but the new-row placeholder; col -1 joins all cells with "|".</summary>
    Private Shared Function Cells(grid As DataGridView, col As Integer) As String()
        ' IsNewRow skips the blank editing row a grid adds at its end. Convert.ToString turns an
        ' empty cell into "", so empty cells show as empty segments between the bars.
        Return grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).
            Select(Function(r) If(col >= 0, Convert.ToString(r.Cells(col).Value), String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value))))).ToArray()
    End Function

    <Fact>
    Public Sub VyborListsNetworksAndStylesSortedWithDefaultChoices()
        Using f = OpenVybor()
            Assert.Equal({"Сеть А", "Сеть Б"}, Cells(f.grdNetwork, 1))
            Assert.Equal({"Камера", "Колодец", "Решётка"}, Cells(f.grdStyle, 1))
            Assert.Equal({"9 баллов", "I - непросадочные сухие грунты", "4,9кПа", "Зеленая зона", "КСП", "КСУ-1", "КСУ-2", "У-1", "У-9", "У-11"},
                         {f.cmbS.Text, f.cmbTip.Text, f.cmbN.Text, f.cmbRL.Text, f.cmbS1.Text, f.cmbS3.Text, f.cmbS4.Text, f.cmbU1.Text, f.cmbU3.Text, f.cmbU4.Text})
            ' Update reads the drawing again.
            Dim netId = CType(f.grdNetwork.Rows(1).Cells(2).Value, ObjectId)
            Using tr = netId.Database.TransactionManager.StartTransaction()
                CType(tr.GetObject(netId, OpenMode.ForWrite), Network).Name = "Сеть 0"
                tr.Commit()
            End Using
            f.tsUpd.PerformClick()
            ' The renamed network now sorts first, because "0" comes before "А". This shows the
            ' Update button re-reads the names and sorts them again.
            Assert.Equal({"Сеть 0", "Сеть А"}, Cells(f.grdNetwork, 1))
        End Using
    End Sub

    <Fact>
    Public Sub VyborCollectsStructuresOfCheckedNetworksAndStyles()
        Using f = OpenVybor()
            Collect(f)
            ' No., name, description, pipes, 5 x "diameter x wall", well diameter, working height,
            ' depth, above ground, sump, the four settings, scheme and hatch by pipe count.
            Const Settings = "9 баллов|I - непросадочные сухие грунты|4,9кПа|Зеленая зона|"
            ' Rows are numbered in collection order. Structure 4 has no pipes, so its diameter,
            ' depth and height cells stay empty.
            Assert.Equal({
                "1|Колодец 1|К12|1|300x20|||||1500|1200|1850|200|300|" & Settings & "КСП|У-1|",
                "2|Колодец 2|К7|4|300x20|400x30|150x10|200x15||1000|2100|2610|700|0|" & Settings & "КСУ-2|У-11|",
                "3|Колодец 3|К101|3|400x30|200x15|200x15|||2000|2400|2900|900|500|" & Settings & "КСУ-1|У-9|",
                "4|Колодец 4|Выпуск|0||||||1000|1500|||0|" & Settings & "КСП|У-1|"}, Cells(f.grdData, -1))
        End Using
    End Sub

    <Fact>
    Public Sub VyborSortsByNumberInDescriptionOrName()
        Using f = OpenVybor()
            Collect(f)
            f.tsSort.PerformClick()
            ' Keys: first letter + first number padded; "Выпуск" has no number and sorts as В000.
            Assert.Equal({"В000", "К007", "К012", "К101"}, Cells(f.grdData, 20))
            ' The rows follow the keys, so "Колодец 4" with key В000 comes first.
            Assert.Equal({"Колодец 4", "Колодец 2", "Колодец 1", "Колодец 3"}, Cells(f.grdData, 1))
            ' The second radio button takes the key from the name's number, unpadded.
            f.RadioButton2.Checked = True
            f.tsSort.PerformClick()
            Assert.Equal({"К1", "К2", "К3", "К4"}, Cells(f.grdData, 20))
        End Using
    End Sub

    <Fact>
    Public Sub VyborExportsWaterAndSewerLayouts()
        Dim vvk = IO.Path.Combine(IO.Path.GetTempPath(), "cdata-i7.vvk"), vkk = IO.Path.ChangeExtension(vvk, ".vkk")
        ' Every exported line ends with these 13 empty fields.
        Dim tail = New String(";"c, 13)
        Try
            Using f = OpenVybor()
                Collect(f)
                ' PerformClick blocks in the modal save dialog. SaveAnswer's timer fills it in
                ' with the path and filter 1, and presses save.
                Using New SaveAnswer(vvk, 1)
                    f.tsExport.PerformClick()
                End Using
                ' Water: the working height 1200 is written as 1500.
                Dim water = IO.File.ReadAllText(vvk).Split({vbCrLf}, StringSplitOptions.None)
                Assert.Equal(4, water.Length)
                ' Water lines start with the description. Each "diameter x wall" cell is written
                ' as its diameter only. The last field before the padding is the well diameter.
                Assert.Equal("К12;;300;;;;;1850;9 баллов;False;300;У-1;;I - непросадочные сухие грунты;4,9кПа;Зеленая зона;1500;1500" & tail, water(0))
                Assert.Equal("К7;;300;400;150;200;;2610;9 баллов;False;0;У-11;;I - непросадочные сухие грунты;4,9кПа;Зеленая зона;2100;1000" & tail, water(1))
                ' The second radio button switches to the sewer layout. Its dialog gets filter 2
                ' and the .vkk path.
                f.RadioButton2.Checked = True
                Using New SaveAnswer(vkk, 2)
                    f.tsExport.PerformClick()
                End Using
                Dim sewer = IO.File.ReadAllText(vkk).Split({vbCrLf}, StringSplitOptions.None)
                ' Sewer lines start with the name instead. They keep the working height of 1200
                ' unchanged, unlike the water layout.
                Assert.Equal("Колодец 1;300;;;;;;1850;False;300;9 баллов;КСП;I - непросадочные сухие грунты;4,9кПа;Зеленая зона;1200;1500" & tail, sewer(0))
                Assert.Equal("Колодец 4;;;;;;;;False;0;9 баллов;КСП;I - непросадочные сухие грунты;4,9кПа;Зеленая зона;1500;1000" & tail, sewer(3))
            End Using
        Finally
            ' Both files are removed even when an assertion fails. File.Delete does nothing for a
            ' path that does not exist.
            IO.File.Delete(vvk) : IO.File.Delete(vkk)
        End Try
    End Sub

    <Fact>
    Public Sub VyborExportWithoutRowsSavesNothing()
        ' With no rows collected, Export shows a message instead of a save dialog. The single "OK"
        ' answers that message.
        Using f = OpenVybor(), d As New DialogAnswers("OK")
            f.tsExport.PerformClick()
            Assert.Equal({"Не чего сохранять"}, d.Shown)
        End Using
    End Sub

    ''' <summary>Answers the next save dialog (Mono's file dialog form) with the path and the
    ''' filter, 1-based.</summary>
    Private Class SaveAnswer
        Implements IDisposable
        ''' <summary>
        ''' A Windows Forms timer ticks through the message loop the modal dialog runs. So the
        ''' handler fires on the UI thread while PerformClick is still blocked.
        ''' </summary>
        Private ReadOnly timer As New Timer() With {.Interval = 30}
        Public Sub New(path As String, filter As Integer)
            AddHandler timer.Tick,
                Sub()
                    ' Until a modal form of that type name is open, each tick returns and polls
                    ' again.
                    Dim form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Modal AndAlso x.GetType().Name = "DialogForm")
                    If form Is Nothing Then Return
                    ' The timer is stopped first, so the dialog is answered only once.
                    timer.Stop()
                    Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                    ' Reflection reads the dialog form's private owner field, which holds the
                    ' FileDialog. It then reads that dialog's own private controls.
                    Dim dlg = form.GetType().GetField("owner", flags).GetValue(form)
                    Dim field = Function(n As String) GetType(FileDialog).GetField(n, flags).GetValue(dlg)
                    ' The filter argument is 1-based and SelectedIndex is 0-based, so 1 picks the
                    ' first filter.
                    CType(field("fileTypeComboBox"), ComboBox).SelectedIndex = filter - 1
                    CType(field("fileNameComboBox"), ComboBox).Text = path
                    CType(field("openSaveButton"), Button).PerformClick()
                End Sub
            timer.Start()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Stopping the timer ends any polling when no dialog ever opened.
            timer.Stop()
        End Sub
    End Class

    ' === F_Collisions on a drawing built here ===

    ''' <summary>Alignment 0,0 - 100,0; a line on Газ 3 m off it (stations 10-90), a circle on
    ''' Деревья 7 m off (station 50), a COGO point on Деревья 0.5 m off (station 20), a polyline on
    ''' Кабель 20 m off. Returns the alignment.</summary>
    Private Function BuildCollisionDrawing() As ObjectId
        Using tr = Db.TransactionManager.StartTransaction()
            ' The layers are created first, so the entities below can be placed on them.
            Dim lt = CType(tr.GetObject(Db.LayerTableId, OpenMode.ForWrite), LayerTable)
            For Each n In {"Кабель", "Газ", "Деревья"}
                lt.Add(New LayerTableRecord() With {.Name = n})
            Next
            tr.Commit()
        End Using
        Dim al As New Alignment() With {.Name = "Трасса"}
        Dim id = Add(al)
        al.Entities.AddFixedLine(New Point3d(0, 0, 0), New Point3d(100, 0, 0))
        Add(New Line(New Point3d(10, 3, 0), New Point3d(90, 3, 0)) With {.Layer = "Газ"})
        ' The circle's nearest point to the alignment is (50,-7): its centre is 8 off, less the
        ' radius 1, which gives 7.
        Add(New Circle(New Point3d(50, -8, 0), Vector3d.ZAxis, 1) With {.Layer = "Деревья"})
        Add(New CogoPoint() With {.Location = New Point3d(20, 0.5, 0), .Layer = "Деревья"})
        Dim pl As New Polyline() With {.Layer = "Кабель"}
        pl.AddVertexAt(0, New Point2d(0, 20), 0, 0, 0)
        pl.AddVertexAt(1, New Point2d(100, 20), 0, 0, 0)
        Add(pl)
        Return id
    End Function

    Private Shared Function OpenCollisions(ParamArray rules As String()()) As CData.F_Collisions
        Dim f As New CData.F_Collisions()
        f.Show()
        For Each r In rules
            ' Each string array fills one row's layer, distance and note cells in order.
            f.dgvRules.Rows.Add(r)
        Next
        Return f
    End Function

    Private Shared Function Markers() As List(Of Circle)
        ' Markers are found as transient circles. The tests compare their count before and after
        ' each action.
        Return TransientManager.CurrentTransientManager.Transients.OfType(Of Circle)().ToList()
    End Function

    <Fact>
    Public Sub CollisionLayersFillTheLayerColumnOnLoadAndReload()
        BuildCollisionDrawing()
        Using f = OpenCollisions()
            ' The layer column lists every layer in the drawing, "0" included, sorted by name.
            Assert.Equal({"0", "Газ", "Деревья", "Кабель"}, f.colLayer.Items.Cast(Of String)())
            Using tr = Db.TransactionManager.StartTransaction()
                CType(tr.GetObject(Db.LayerTableId, OpenMode.ForWrite), LayerTable).Add(New LayerTableRecord() With {.Name = "Вода"})
                tr.Commit()
            End Using
            ' The reload handler is joined to the tool strip's own Click.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.btnReloadLayers, {EventArgs.Empty})
            Assert.Equal({"0", "Вода", "Газ", "Деревья", "Кабель"}, f.colLayer.Items.Cast(Of String)())
            Assert.Equal("Слои обновлены.", f.lblStatus.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CollisionPickLayerFillsTheOneSelectedRow()
        BuildCollisionDrawing()
        Dim circle = Entities(Of Circle)().Single()
        Using f = OpenCollisions({"Газ", "5", ""}, {"Кабель", "10", ""})
            f.dgvRules.ClearSelection()
            f.dgvRules.Rows(1).Selected = True
            HostSession.Feed(circle.ObjectId.Handle.ToString())
            ' The fed handle answers the pick prompt. The picked circle's layer goes into the one
            ' selected row, which is row 1.
            f.btnPickLayer.PerformClick()
            Assert.Equal("Деревья", f.dgvRules.Rows(1).Cells("colLayer").Value)
            Assert.Contains("Выберите объект, чтобы взять его слой: ", HostSession.Log.ToString())
            Assert.True(f.Visible)
            ' Two rows selected: a message, and nothing is asked.
            f.dgvRules.Rows(0).Selected = True
            Using d As New DialogAnswers("OK")
                f.btnPickLayer.PerformClick()
                Assert.Equal({"Выберите одну строку в таблице."}, d.Shown)
            End Using
            ' Row 0 keeps its layer, because the refused pick changes no row.
            Assert.Equal("Газ", f.dgvRules.Rows(0).Cells("colLayer").Value)
        End Using
    End Sub

    <Fact>
    Public Sub CollisionRulesSaveToTheDrawingAndItsFileAndLoadBack()
        BuildCollisionDrawing()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "cdata-i7.drawing")
        Try
            Using f = OpenCollisions(), d As New DialogAnswers("OK", "OK")
                ' Loading from a drawing that holds no saved rules gives 0 rows. The first message
                ' reports that 0 rules were loaded.
                f.btnLoadFromDWG.PerformClick()
                Assert.Equal(0, f.dgvRules.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow))
                f.dgvRules.Rows.Add("Газ", "5", "труба")
                f.dgvRules.Rows.Add("Деревья", "2.5", "")
                f.btnSaveToDWG.PerformClick()
                Assert.Equal({"Загружено правил: 0", "Сохранено в чертеж."}, d.Shown)
            End Using
            Dim nod = CType(Db.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
            Dim dict = CType(nod.GetAt("CData_CollisionRules").GetObject(OpenMode.ForRead), DBDictionary)
            ' The rules are kept under the named objects dictionary, as JSON text in the first
            ' value of an Xrecord. A whole distance is written as 5, not 5.0.
            Dim json = CStr(CType(dict.GetAt("RulesJson").GetObject(OpenMode.ForRead), Xrecord).Data.AsArray()(0).Value)
            Assert.Equal("[{""LayerName"":""Газ"",""Distance"":5,""Note"":""труба""},{""LayerName"":""Деревья"",""Distance"":2.5,""Note"":""""}]", json)
            HostSession.SaveDrawing(path)
            ' Saving and reopening the file shows the rules travel with the drawing.
            HostSession.OpenDrawing(path)
            Using f = OpenCollisions(), d As New DialogAnswers("OK")
                f.btnLoadFromDWG.PerformClick()
                Assert.Equal({"Загружено правил: 2"}, d.Shown)
                Assert.Equal({"Газ|5|труба", "Деревья|2.5|"}, Cells(f.dgvRules, -1))
            End Using
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub CollisionRulesReadCommaDecimalsAndDropRowsWithoutLayerOrPositiveDistance()
        BuildCollisionDrawing()
        ' On save, "1,5" is read as 1.5. The rows with text, zero or negative distances, or no
        ' layer are dropped, which leaves only the first row.
        Using f = OpenCollisions({"Газ", "1,5", "запятая"}, {"Кабель", "abc", ""}, {"Деревья", "0", ""}, {Nothing, "3", ""}, {"Кабель", "-2", ""}), d As New DialogAnswers("OK")
            f.btnSaveToDWG.PerformClick()
        End Using
        Dim rules = CData.CollisionStorage.LoadRules(Db)
        ' Formatting the distance with the invariant culture keeps the expected "1.5" the same on
        ' any machine.
        Assert.Equal({"Газ 1.5 запятая"}, rules.Select(Function(r) r.LayerName & " " & r.Distance.ToString(Globalization.CultureInfo.InvariantCulture) & " " & r.Note))
    End Sub

    <Fact>
    Public Sub CollisionAnalysisLogsObjectsWithinEachRuleWithSeverity()
        Dim alId = BuildCollisionDrawing()
        Dim line = Entities(Of Line)().Single()
        Using f = OpenCollisions({"Газ", "5", ""}, {"Деревья", "10", ""}, {"Кабель", "10", ""})
            ' A line is refused; the alignment is taken.
            HostSession.Feed(line.ObjectId.Handle.ToString(), alId.Handle.ToString())
            f.btnAnalyze.PerformClick()
            Assert.Contains("Это не Alignment!", HostSession.Log.ToString())
            ' Ratio actual/required: 0.6 WARNING, 0.7 INFO, 0.05 CRITICAL; the cable at 20 m is clear.
            Assert.Equal({
                "[0] [WARNING] Слой=Газ Факт=3.00м Треб=5.00м Пикет=10.00 X=10.000 Y=3.000",
                "[1] [INFO] Слой=Деревья Факт=7.00м Треб=10.00м Пикет=50.00 X=50.000 Y=-7.000",
                "[2] [CRITICAL] Слой=Деревья Факт=0.50м Треб=10.00м Пикет=20.00 X=20.000 Y=0.000",
                "", "Всего коллизий: 3", ""}, f.rtbLog.Lines)
            Assert.Equal("Готово", f.lblStatus.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CollisionAnalysisWithoutRulesOrWithoutFindings()
        Dim alId = BuildCollisionDrawing()
        Using f = OpenCollisions({"Кабель", "10", ""}, {"Газ", "0", ""})
            HostSession.Feed(alId.Handle.ToString())
            f.btnAnalyze.PerformClick()
            ' No rule matches here. The cable lies 20 m off against a 10 m limit, and the gas rule
            ' has a distance of 0.
            Assert.Equal("Коллизий не найдено." & vbLf, f.rtbLog.Text.Replace(vbCr, ""))
            f.dgvRules.Rows.Clear()
            Using d As New DialogAnswers("OK")
                ' With no rules, the button shows a message and asks for no alignment, so nothing
                ' is fed.
                f.btnAnalyze.PerformClick()
                Assert.Equal({"Нет правил для анализа."}, d.Shown)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub CollisionLogDoubleClickZoomsAndMarksThenMarkersShowAndHide()
        Dim alId = BuildCollisionDrawing()
        Using f = OpenCollisions({"Газ", "5", ""}, {"Деревья", "10", ""})
            HostSession.Feed(alId.Handle.ToString())
            f.btnAnalyze.PerformClick()
            Dim before = Markers().Count
            ' A narrow log wraps each entry onto several display lines.
            f.rtbLog.Width = 150
            ' The click spot is taken from the character index of "[1]". The +2 offsets place it
            ' inside that first character.
            Dim pos = f.rtbLog.GetPositionFromCharIndex(f.rtbLog.Text.IndexOf("[1]"))
            GetType(Control).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(f.rtbLog, {New MouseEventArgs(MouseButtons.Left, 2, pos.X + 2, pos.Y + 2, 0)})
            ' Entry 1: the circle's collision at 50,-7; a 60 m window there and a red 10 m marker.
            Dim v = Doc.Editor.GetCurrentView()
            ' The view is centred on the collision point (50,-7), with a width of 60.
            Assert.Equal(New Point2d(50, -7), v.CenterPoint)
            Assert.Equal(60, v.Width, 6)
            Dim m = Markers().Last()
            Assert.Equal(before + 1, Markers().Count)
            Assert.Equal(New Point3d(50, -7, 0), m.Center)
            Assert.Equal(10, m.Radius)
            Assert.Equal(1, m.ColorIndex)
            ' Show adds one marker for each of the three logged collisions. The marker from the
            ' double-click is not counted a second time.
            f.btnShowMarkers.PerformClick()
            Assert.Equal(before + 3, Markers().Count)
            f.btnHideMarkers.PerformClick()
            ' Hide removes every marker the form added, including the one from the double-click.
            Assert.Equal(before, Markers().Count)
        End Using
    End Sub
End Class
