' Loads a Civil plugin for AutoCAD. Once a drawing is active, it runs a licence check and, if the
' check passes, builds a ribbon tab of command buttons. Initialize only subscribes to the
' application Idle event. OnAppReady does the work on the first Idle that has an active document:
' it stores the result in the shared IsAuthorized flag, then calls CreateMyRibbon. CreateMyRibbon
' assembles the panels with three button builders. Each builder wires its button to
' RibbonCommandHandler, which sends the button's CommandParameter to the active document as typed
' command text.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.Windows
Imports System.Drawing
Imports Autodesk.Civil.ApplicationServices

Namespace CData
''' <summary>
''' Extension entry point. The shared IsAuthorized flag is written only in OnAppReady, and it stays
''' False until the check there returns True.
''' </summary>
Public Class MyPlugin
    Implements IExtensionApplication
    ' 1. Флаг доступа
    Public Shared IsAuthorized As Boolean = False


    ' 2. То, что случится, когда рабочий стол будет готов
    Private Sub OnAppReady(sender As Object, e As EventArgs)
        ' Idle can fire before any drawing is open, so the handler stays subscribed and tries
        ' again on a later Idle until MdiActiveDocument is not Nothing.
        Dim docMgr As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docMgr.MdiActiveDocument
        If doc Is Nothing Then Exit Sub

        ' Unsubscribing before the check means the licence test and the ribbon build run once,
        ' even when they throw. If the handler stayed subscribed, every Idle would rerun them and
        ' append the panels again.
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.Idle, AddressOf OnAppReady

        Try
            Dim ed As Editor = doc.Editor
            ed.WriteMessage(vbLf & "--- CData Loading (Civil Mode) ---")

            ' 3. Запуск проверки
            Dim authResult As Boolean = LicenseManager.RunTest(ed)

            ' 4. Блокировка лент
            IsAuthorized = authResult
            ' When the check fails, no tab or panel is created; the only visible result is the
            ' alert.
            If IsAuthorized Then
                CreateMyRibbon()
            Else
                Autodesk.AutoCAD.ApplicationServices.Core.Application.ShowAlertDialog("CData: Лицензия не активна. Ваш ID в командной строке.")
            End If
        Catch ex As System.Exception
            ' Any failure is shown here, so no exception escapes the Idle handler.
            System.Windows.Forms.MessageBox.Show("Ошибка инициализации: " & ex.Message)
        End Try
    End Sub
    Public Sub Initialize() Implements IExtensionApplication.Initialize

        ' The work is deferred to Idle because it needs an active document's editor, which
        ' OnAppReady waits for before doing anything.
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.Idle, AddressOf OnAppReady

    End Sub
    Private Sub CreateMyRibbon()
        ' The tab lookup goes by title, so an existing tab with this title is reused and the five
        ' panels below are appended to it. The id is applied only when a new tab is created.
        Dim ribCntrl As RibbonControl = ComponentManager.Ribbon

        ' 1. Вкладка: Работа с сетями
        Dim TabWork As RibbonTab = GetOrCreateRibbonTab(ribCntrl, "Работа с сетями", "RibbonExample_ID")

        ' Панель: Массив данных
        Dim panelSrc As New RibbonPanelSource() With {.Title = "Массив данных"}
        ' The panel is added to the tab before its source is filled. Items added to panelSrc
        ' afterwards still show because the panel refers to that same source object.
        Dim ribPan As New RibbonPanel() With {.Source = panelSrc}
        TabWork.Panels.Add(ribPan)


        panelSrc.Items.Add(CreateSmallButton("Сети таблица", "CData_P", "s_main.png", "Таблица сетей"))

        ' A RibbonRowBreak starts a new row in the panel, so the small buttons stack vertically
        ' instead of sitting side by side.
        panelSrc.Items.Add(New RibbonRowBreak())
        panelSrc.Items.Add(CreateSmallButton("Трассы", "CAlign", "s_main.png", "Работа с трассами"))

        panelSrc.Items.Add(New RibbonRowBreak())
        panelSrc.Items.Add(CreateSmallButton("Коридоры (не готов)", "CorEdit", "s_cdata.png", "Данные коридоров"))

        Dim panelSrc2 As New RibbonPanelSource() With {.Title = "Вид профиля"}
        Dim ribPan2 As New RibbonPanel() With {.Source = panelSrc2}
        TabWork.Panels.Add(ribPan2)

        ' Большие кнопки ( к другому большому )
        Dim panelRow2 As New RibbonRowPanel()
        ' panelRow2 holds two sub-rows. panelRow0 has the two large vertical buttons and panelRow1
        ' has three small buttons stacked by row breaks, so the stacked column sits beside the
        ' large buttons.
        Dim panelRow0 As New RibbonRowPanel()
        ' The vbCrLf inside the caption splits it over two lines under the large icon.
        panelRow0.Items.Add(CreateBigButton("Пикеты" & vbCrLf & "вида профиля", "CProf", "prof.png", "Редактирование диапазона пикетов вида профиля - начальный и конечный"))
        panelRow0.Items.Add(CreateBigButton("Изменить" & vbCrLf & "глубину", "RenPipeProf", "p_edit.png", "Изменение глубины или отметки трубы"))

        Dim panelRow1 As New RibbonRowPanel()
        panelRow1.Items.Add(CreateSmallButton("Подтянуть трубы к профилю", "SnapPipesToSelectedProfile", "s_cdata.png", "Подтягивает трубы к профилю на виде профиля"))
        panelRow1.Items.Add(New RibbonRowBreak())
        panelRow1.Items.Add(CreateSmallButton("Edit Struct & Pipe in Profile", "RenStrProf", "cdata.png", "Переименовать колодец в профиле либо изменить уклон трубы"))
        panelRow1.Items.Add(New RibbonRowBreak())
        panelRow1.Items.Add(CreateSmallButton("Добавить элементы на вид профиля", "ADD_PARTS_TO_PV", "s_cdata.png", "Добавит элементы сети на выбранный вид профиля"))
        panelRow2.Items.Add(panelRow0)


        panelRow2.Items.Add(panelRow1)
        panelSrc2.Items.Add(panelRow2)

        Dim panelSrc3 As New RibbonPanelSource() With {.Title = "Работа с сетями"}
        Dim ribPan3 As New RibbonPanel() With {.Source = panelSrc3}
        TabWork.Panels.Add(ribPan3)


        Dim panelRow3 As New RibbonRowPanel()
        panelRow3.Items.Add(CreateBigButton("Выбрать" & vbCrLf & "только сеть", "SelElem", "sel_elem.png", "Выбирает только сеть на плане"))

        ' This uses the same layout as the profile panel: one large button followed by a nested
        ' row of three stacked small buttons.
        Dim panelRow3_S As New RibbonRowPanel()
        panelRow3_S.Items.Add(CreateSmallButton("Анализ трасс", "SEWER_OPTIMIZER", "s_optimus.png", "В случае плоского рельефа, позволяет просчитать максимальный охват и трассировки"))
        panelRow3_S.Items.Add(New RibbonRowBreak())
        panelRow3_S.Items.Add(CreateSmallButton("Пересечки", "AddPipe", "add_pipe.png", "Упрощённое создание трубопроводных сетей"))
        panelRow3_S.Items.Add(New RibbonRowBreak())
        panelRow3_S.Items.Add(CreateSmallButton("Пометить" & vbLf & "вершины", "PMArk", "PM.png", "Помечает кругом вершины полилинии"))
        panelRow3.Items.Add(panelRow3_S)
        panelSrc3.Items.Add(panelRow3)

        Dim panelSrc4 As New RibbonPanelSource() With {.Title = "Разбить трассу"}
        Dim ribPan4 As New RibbonPanel() With {.Source = panelSrc4}
        TabWork.Panels.Add(ribPan4)

        panelSrc4.Items.Add(CreateSmallButton("Добавить точку на трассу", "SPLITALIGN", "split_alignment.png", "Добавить точку на трассе на линии между двух точек"))
        panelSrc4.Items.Add(New RibbonRowBreak())
        panelSrc4.Items.Add(CreateSmallButton("Разбить трассу с шагом", "SPLITALIGN_STEP", "cdata.png", "Разбить трассу с шагом"))
        panelSrc4.Items.Add(New RibbonRowBreak())
        panelSrc4.Items.Add(CreateSmallButton("Узел трассы на колодец", "SPLIT_BY_STRUCT", "cdata.png", "добавить точку трассы по координатам колодца"))

        Dim panelSrc5 As New RibbonPanelSource() With {.Title = "Элементы сети"}
        Dim ribPan5 As New RibbonPanel() With {.Source = panelSrc5}
        TabWork.Panels.Add(ribPan5)

        ' AddRibbonButton puts large buttons straight into the panel source. The final True adds a
        ' separator after that button, so separators follow Vybor, PipeCentre,
        ' ScaleAndMaybeRotate, CreateTwoDims and OverlapAreasAndOutline.
        AddRibbonButton(panelSrc5, "Поиск" & vbLf & "коллизий", "Collision_Find", "cdata.png", "Поиск и отображение коллизий пересечения трассы и элементов на слое.", False)
        AddRibbonButton(panelSrc5, "Rename" & vbLf & "Struct", "RenStrPlan", "cdata.png", "Переименовать колодец на плане", False)
        AddRibbonButton(panelSrc5, "Колодцы" & vbLf & "для выборки", "Vybor", "vyborka.png", "Сбор сведений для выборки", True)
        AddRibbonButton(panelSrc5, "Подтянет" & vbCrLf & "трубы", "PipeCentre", "cdata.png", "Подтягивает одну трубу к другой", True)
        AddRibbonButton(panelSrc5, "Масштабировать и" & vbCrLf & "повернуть элемент", "ScaleAndMaybeRotate", "scale_rotate.png", "Масштабировать и повернуть выбранный элемент (создано для стрелки Север на листах", True)
        AddRibbonButton(panelSrc5, "Два размера" & vbCrLf & "по трём точкам", "CreateTwoDims", "two_dims.png", "Привязка элементов на плане, будет создано два размера по трём точкам", True)
        AddRibbonButton(panelSrc5, "Площадь" & vbCrLf & "наложения", "OverlapAreasAndOutline", "cdata.png", "Выбираем две полилинии и в областях их пересечения будет создана область и посчитана общая площадь. Подсчёт асфальта.", True)
        AddRibbonButton(panelSrc5, "Отметка" & vbCrLf & "блокам", "LevelBlock", "cdata.png", "Задаёт отметку блокам если они в плоскости поверхности", False)
        '===========конец=============

    End Sub


    ''' <summary>
    ''' Builds a large vertical button without placing it; the caller adds it to a row panel. The id
    ''' prefix "ID_B_" turns command "CProf" into "ID_B_CProf", which keeps it distinct from the ids
    ''' the other two builders give the same command.
    ''' </summary>
    Private Function CreateBigButton(text As String, cmd As String, iconFileName As String, tooltip As String) As RibbonButton

        Dim newBtn As New RibbonButton()
        newBtn.Id = "ID_B_" & cmd

        newBtn.Text = text
        newBtn.CommandParameter = cmd
        newBtn.CommandHandler = New RibbonCommandHandler()
        ' Icons are loaded from the Icon folder beside the assembly. A missing file makes the
        ' Bitmap constructor throw ArgumentException, which the catch in OnAppReady reports.
        newBtn.LargeImage = BitmapToImage(New Bitmap(My.Application.Info.DirectoryPath & "\Icon\" & iconFileName))
        newBtn.ShowImage = True
        newBtn.ShowText = True

        newBtn.Size = RibbonItemSize.Large

        newBtn.Orientation = System.Windows.Controls.Orientation.Vertical
        '=====тултип======
        Dim tooltipObj As New RibbonToolTip()
        ' The tooltip title shows the command name, the same string that is typed on click, with
        ' the description as its body.
        tooltipObj.Title = cmd
        tooltipObj.Content = tooltip
        newBtn.ToolTip = tooltipObj
        Return newBtn
    End Function


    ''' <summary>
    ''' The small-button counterpart of CreateBigButton. It sets Image rather than LargeImage, uses
    ''' standard size and horizontal layout, and uses the "ID_S_" prefix.
    ''' </summary>
    Private Function CreateSmallButton(text As String, cmd As String, iconFileName As String, tooltip As String) As RibbonButton

        Dim newBtn As New RibbonButton()
        newBtn.Id = "ID_S_" & cmd

        newBtn.Text = text
        newBtn.CommandParameter = cmd
        newBtn.CommandHandler = New RibbonCommandHandler()
        newBtn.Image = BitmapToImage(New Bitmap(My.Application.Info.DirectoryPath & "\Icon\" & iconFileName))
        newBtn.ShowImage = True
        newBtn.ShowText = True
        newBtn.Size = RibbonItemSize.Standard

        newBtn.Orientation = System.Windows.Controls.Orientation.Horizontal
        '=====тултип======
        Dim tooltipObj As New RibbonToolTip()
        tooltipObj.Title = cmd
        tooltipObj.Content = tooltip
        newBtn.ToolTip = tooltipObj
        Return newBtn
    End Function


    ' Вспомогательный метод для вставки больших кнопок в панели
    Private Sub AddRibbonButton(panel As RibbonPanelSource, text As String, cmd As String, iconFileName As String, tooltip As String, separ As Boolean)
        ' Unlike the two builders above, this adds the button to the given panel source itself and
        ' uses the "ID_BIG_" prefix. Its button settings otherwise match CreateBigButton.
        Dim newBtn As New RibbonButton()
        newBtn.Id = "ID_BIG_" & cmd

        newBtn.Text = text
        newBtn.CommandParameter = cmd
        newBtn.CommandHandler = New RibbonCommandHandler()
        newBtn.LargeImage = BitmapToImage(New Bitmap(My.Application.Info.DirectoryPath & "\Icon\" & iconFileName))
        newBtn.ShowImage = True
        newBtn.ShowText = True
        newBtn.Orientation = System.Windows.Controls.Orientation.Vertical

        newBtn.Size = RibbonItemSize.Large

        Dim tooltipObj As New RibbonToolTip()
        tooltipObj.Title = cmd
        tooltipObj.Content = tooltip
        newBtn.ToolTip = tooltipObj
        panel.Items.Add(newBtn)
        ' The separator is inserted after the button, so it divides it from whatever is added to
        ' the panel next.
        If separ = True Then panel.Items.Add(New RibbonSeparator)
    End Sub


    ''' <summary>
    ''' Nothing is undone on unload; the ribbon tab and its panels are left in place.
    ''' </summary>
    Public Sub Terminate() Implements IExtensionApplication.Terminate
    End Sub

    ''' <summary>
    ''' A linear scan by Title: if two tabs share the title, the one at the lowest index wins. When
    ''' none matches, a new tab is appended at the end of the tab list.
    ''' </summary>
    Private Function GetOrCreateRibbonTab(ribCntrl As RibbonControl, title As String, id As String) As RibbonTab
        For i As Integer = 0 To ribCntrl.Tabs.Count - 1
            If ribCntrl.Tabs.Item(i).Title = title Then Return ribCntrl.Tabs.Item(i)
        Next
        Dim tab As New RibbonTab() With {.Title = title, .Id = id}
        ribCntrl.Tabs.Add(tab)
        Return tab
    End Function

End Class

''' <summary>
''' A new instance is created for every button. It keeps no state, so the instances behave
''' identically.
''' </summary>
Public Class RibbonCommandHandler
    Implements System.Windows.Input.ICommand

    ''' <summary>
    ''' This event is never raised, so the ribbon gets no signal to query CanExecute again.
    ''' </summary>
    Public Event CanExecuteChanged(ByVal sender As Object, ByVal e As EventArgs) Implements System.Windows.Input.ICommand.CanExecuteChanged

    ''' <summary>
    ''' Returning True keeps every button enabled, whatever IsAuthorized holds and whether or not a
    ''' drawing is open.
    ''' </summary>
    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute
        Return True
    End Function

    Public Sub Execute(ByVal parameter As Object) Implements System.Windows.Input.ICommand.Execute
        ' Execute acts only when the parameter is a RibbonButton; any other value makes the click
        ' do nothing.
        If TypeOf parameter Is RibbonButton Then

            ' CommandParameter holds the command name set by the builders. For example, "CData_P"
            ' is sent as "CData_P " with the trailing space.
            Dim button As RibbonButton = TryCast(parameter, RibbonButton)
            ' The trailing space acts as Enter so the command runs. The arguments activate the
            ' document, do not wrap up an inactive document, and echo the command. The string runs
            ' after this handler returns. With no drawing open there is nothing to run it in.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument?.SendStringToExecute(button.CommandParameter & " ", True, False, True)


        End If
    End Sub


End Class

End Namespace
