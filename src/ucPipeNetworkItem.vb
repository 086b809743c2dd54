' Shows one Civil 3D pipe network and lets the user pick pipe and structure families and sizes
' from that network's parts list, then add single structures, single pipes, or a chain of
' structures joined by pipes along a polyline, and delete the whole network. Setting NetworkId
' runs LoadNetworkInfo, which fills the family lists. Picking a family stores its id and fills the
' matching size list, and the add buttons read from those lists. Ground elevations come from the
' surface held by frmPipeNetworks: structures sit at ground level and pipe ends sit numDeth below
' it. Each edit opens its own transaction under a document lock.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles


Public Class ucPipeNetworkItem
    ''' <summary>
    ''' Id of the network this control shows and edits; every add and delete button opens it from
    ''' the active document's database.
    ''' </summary>
    Private _networkId As ObjectId
    ''' <summary>
    ''' True while LoadNetworkInfo fills the family lists. The family SelectedIndexChanged handlers
    ''' return at once while it is set.
    ''' </summary>
    Private _isLoading As Boolean = False
    ''' <summary>
    ''' Stays Null until a structure family is chosen. GetOrCreateStructure throws while it is
    ''' Null.
    ''' </summary>
    Private _structFamilyId As ObjectId
    ''' <summary>
    ''' Stays Null until a pipe family is chosen. btnAddPipe_Click refuses to run while it is
    ''' Null.
    ''' </summary>
    Private _pipeFamilyId As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Assigning a value reloads the group title and both family lists at once. Assigning Null
    ''' leaves whatever lists were already shown.
    ''' </summary>
    Public Property NetworkId() As ObjectId
        Get
            Return _networkId
        End Get
        Set(ByVal value As ObjectId)
            _networkId = value
            LoadNetworkInfo()
        End Set
    End Property

    ''' <summary>
    ''' Reads the network and its parts list in one read-only transaction and lists every
    ''' pipe-domain and structure-domain family by name. If the network or parts list cannot be
    ''' opened it returns early, and the Finally block still clears _isLoading.
    ''' </summary>
    Private Sub LoadNetworkInfo()
        If _networkId = ObjectId.Null Then Return

        Try
            _isLoading = True

            Dim doc As Document
            Dim db As Database
            Dim net As Network

            ' The id is opened through the active document, so it must belong to the drawing that
            ' is active when the property is set.
            doc = Core.Application.DocumentManager.MdiActiveDocument
            db = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                net = TryCast(tr.GetObject(_networkId, OpenMode.ForRead), Network)
                If net Is Nothing Then Exit Sub
                ' The group title is set before the parts list is checked, so a network without a
                ' readable parts list still shows its name while its lists stay as before.
                grpNetwork.Text = net.Name

                Dim pipeFamilyIds As ObjectIdCollection
                Dim structFamilyIds As ObjectIdCollection
                Dim parts As PartsList = TryCast(tr.GetObject(net.PartsListId, OpenMode.ForRead), PartsList)
                If parts Is Nothing Then Exit Sub


                'pipes
                cboPipeFamily.Items.Clear()
                ' Ids that do not open as a PartFamily are skipped, so the list can be shorter
                ' than the id collection.
                pipeFamilyIds = parts.GetPartFamilyIdsByDomain(DomainType.Pipe)
                For Each pfid In pipeFamilyIds
                    Dim familyId As ObjectId = CType(pfid, ObjectId)
                    Dim pf As PartFamily = TryCast(tr.GetObject(familyId, OpenMode.ForRead), PartFamily)
                    If pf IsNot Nothing Then
                        cboPipeFamily.Items.Add(New ComboItem(pf.Name, familyId))
                    End If
                Next

                'structures
                cboStructFamily.Items.Clear()
                structFamilyIds = parts.GetPartFamilyIdsByDomain(DomainType.Structure)
                For Each sfid In structFamilyIds
                    Dim familyId As ObjectId = CType(sfid, ObjectId)
                    Dim pf As PartFamily = TryCast(tr.GetObject(familyId, OpenMode.ForRead), PartFamily)
                    If pf IsNot Nothing Then
                        cboStructFamily.Items.Add(New ComboItem(pf.Name, familyId))
                    End If
                Next
                tr.Commit()

            End Using

            ' Defaults are selected after the transaction closes, with _isLoading cleared, so the
            ' family handlers fill the size lists and keep the family ids.
            _isLoading = False
            If cboPipeFamily.Items.Count > 0 Then cboPipeFamily.SelectedIndex = 0
            If cboStructFamily.Items.Count > 0 Then cboStructFamily.SelectedIndex = 0

        Catch ex As System.Exception
            ' Any failure is only reported. The family lists may be left partly filled.
            System.Windows.MessageBox.Show("Ошибка: " & ex.Message)
        Finally
            _isLoading = False
        End Try
    End Sub


    ''' <summary>
    ''' Keeps the chosen pipe family id for the pipe buttons and refills the pipe size list. It
    ''' ignores events raised while LoadNetworkInfo is filling the lists.
    ''' </summary>
    Private Sub cboPipeFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPipeFamily.SelectedIndexChanged
        If _isLoading Then Exit Sub
        If cboPipeFamily.SelectedItem Is Nothing Then Exit Sub

        Dim selectedItem As ComboItem = TryCast(cboPipeFamily.SelectedItem, ComboItem)
        If selectedItem Is Nothing Then Exit Sub
        _pipeFamilyId = selectedItem.Id
        LoadPipeSizes(selectedItem.Id)
    End Sub

    ''' <summary>
    ''' Same as the pipe handler, but for the structure family id and the structure size list.
    ''' </summary>
    Private Sub cboStructFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboStructFamily.SelectedIndexChanged
        If _isLoading Then Exit Sub
        If cboStructFamily.SelectedItem Is Nothing Then Exit Sub

        Dim selectedItem As ComboItem = TryCast(cboStructFamily.SelectedItem, ComboItem)
        If selectedItem Is Nothing Then Exit Sub
        _structFamilyId = selectedItem.Id
        LoadStructSizes(selectedItem.Id)
    End Sub

    ''' <summary>
    ''' Lists every size of the given family by name, reading sizes by index from 0 to PartSizeCount
    ''' - 1. A family with no sizes leaves cboPipePart empty with nothing selected, so the pipe
    ''' buttons then report that no type is chosen.
    ''' </summary>
    Private Sub LoadPipeSizes(familyId As ObjectId)
        Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim family As PartFamily
        Dim partSizeId As ObjectId
        Dim sizeObj As PartSize

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            cboPipePart.Items.Clear()

            family = TryCast(tr.GetObject(familyId, OpenMode.ForRead), PartFamily)
            ' Leaving the Using here disposes the transaction without a commit, which loses
            ' nothing because it only reads.
            If family Is Nothing Then Exit Sub

            For i As Integer = 0 To family.PartSizeCount - 1
                partSizeId = family(i)
                sizeObj = TryCast(tr.GetObject(partSizeId, OpenMode.ForRead), PartSize)
                If sizeObj IsNot Nothing Then
                    cboPipePart.Items.Add(New ComboItem(sizeObj.Name, partSizeId))
                End If
            Next
            tr.Commit()
        End Using

        ' The first size is preselected, so a family change always leaves a usable size when one
        ' exists.
        If cboPipePart.Items.Count > 0 Then cboPipePart.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Mirrors LoadPipeSizes for the structure size list.
    ''' </summary>
    Private Sub LoadStructSizes(familyId As ObjectId)
        Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim family As PartFamily
        Dim partSizeId As ObjectId
        Dim sizeObj As PartSize

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            cboStructPart.Items.Clear()

            family = TryCast(tr.GetObject(familyId, OpenMode.ForRead), PartFamily)
            If family Is Nothing Then Exit Sub

            For i As Integer = 0 To family.PartSizeCount - 1
                partSizeId = family(i)
                sizeObj = TryCast(tr.GetObject(partSizeId, OpenMode.ForRead), PartSize)
                If sizeObj IsNot Nothing Then
                    cboStructPart.Items.Add(New ComboItem(sizeObj.Name, partSizeId))
                End If
            Next
            tr.Commit()
        End Using

        If cboStructPart.Items.Count > 0 Then cboStructPart.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Returns the ground elevation under (x, y) from the TIN surface chosen in frmPipeNetworks. It
    ''' returns 0 when no surface is chosen, when the id is not a TinSurface, or when
    ''' FindElevationAtXY throws, for example for a point outside the surface. With no surface, a
    ''' pipe end with numDeth 2 is therefore placed at Z = -2.
    ''' </summary>
    Private Function GetSurfaceElevation(x As Double, y As Double) As Double
        Dim surfaceId As ObjectId = frmPipeNetworks.SelectedSurfaceId

        If surfaceId = ObjectId.Null Then
            Return 0
        End If

        Try
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim surf As TinSurface = TryCast(tr.GetObject(surfaceId, OpenMode.ForRead), TinSurface)
                If surf Is Nothing Then
                    Return 0
                End If

                Dim elev As Double = surf.FindElevationAtXY(x, y)
                tr.Commit()
                Return elev
            End Using
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Linear scan over the network's structures that returns the first one whose location lies
    ''' within tol of pt, or Null. DistanceTo is measured in 3D, so a structure at the same XY but
    ''' more than tol away in Z is not matched.
    ''' </summary>
    Private Function FindStructureAtPoint(net As Network, pt As Point3d, tol As Double, tr As Transaction) As ObjectId
        For Each sid As ObjectId In net.GetStructureIds()
            Dim st As [Structure] = TryCast(tr.GetObject(sid, OpenMode.ForRead), [Structure])
            If st Is Nothing Then Continue For
            If st.Location.DistanceTo(pt) <= tol Then
                Return sid
            End If
        Next
        Return ObjectId.Null
    End Function


    ''' <summary>
    ''' Reuses a structure already at pt, or else adds a new one of the given family and size there.
    ''' The guard checks the field _structFamilyId, and each caller shown passes that same field as
    ''' structureFamilyId.
    ''' </summary>
    Private Function GetOrCreateStructure(net As Network, structureFamilyId As ObjectId, structureSizeId As ObjectId, pt As Point3d, tr As Transaction) As ObjectId
        If _structFamilyId = ObjectId.Null Then
            Throw New System.Exception($"Не выбрано семейство колодцев")
        End If
        ' With tol 0.01, a pick 0.005 from an existing structure reuses it, while a pick 0.02 away
        ' creates a second structure.
        Dim tol As Double = 0.01 ' КООРДИНАТНЫЙ ДОПУСК ПОИСКА
        Dim existingId As ObjectId = FindStructureAtPoint(net, pt, tol, tr)
        If existingId <> ObjectId.Null Then Return existingId

        Dim stId As ObjectId = ObjectId.Null
        Dim loc As Double = 0.0
        Dim orient As Boolean = True
        ' AddStructure returns the new structure's id through stId.
        net.AddStructure(structureFamilyId, structureSizeId, pt, loc, stId, orient)

        Return stId
    End Function


    ''' <summary>
    ''' Asks for one point and places a structure of the selected size there at ground elevation. An
    ''' existing structure within 0.01 is reused, so nothing new is added in that case.
    ''' </summary>
    Private Sub btnAddStruct_Click(sender As Object, e As EventArgs) Handles btnAddStruct.Click
        If cboStructPart.SelectedItem Is Nothing Then
            System.Windows.MessageBox.Show("Выберите тип колодца")
            Exit Sub
        End If

        Dim sizeItem As ComboItem = TryCast(cboStructPart.SelectedItem, ComboItem)
        If sizeItem Is Nothing Then Exit Sub


        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor

        Dim pts = ed.GetPoint(vbLf & "Укажите точку колодца:")
        If pts.Status <> PromptStatus.OK Then Exit Sub

        Dim sX As Double = pts.Value.X
        Dim sY As Double = pts.Value.Y
        ' Structures take the surface elevation with no depth subtracted. Only pipe ends are
        ' lowered by numDeth.
        Dim sZ As Double = GetSurfaceElevation(sX, sY)
        Dim sPt As New Point3d(sX, sY, sZ)
        Dim db As Database = doc.Database
        ' The handler runs from a control event rather than a command, so the document is locked
        ' while the transaction writes.
        Using docLock = doc.LockDocument(),
              tr = db.TransactionManager.StartTransaction()
            Dim net As Network = TryCast(tr.GetObject(_networkId, OpenMode.ForWrite), Network)
            If net Is Nothing Then Exit Sub

            GetOrCreateStructure(net, _structFamilyId, sizeItem.Id, sPt, tr)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Asks for two points and adds one straight pipe between them. The pipe is not connected to
    ''' any structure.
    ''' </summary>
    Private Sub btnAddPipe_Click(sender As Object, e As EventArgs) Handles btnAddPipe.Click
        If cboPipePart.SelectedItem Is Nothing Then
            System.Windows.MessageBox.Show("Выберите тип трубы")
            Exit Sub
        End If

        If _pipeFamilyId = ObjectId.Null Then
            System.Windows.MessageBox.Show("Не выбрано семейство труб")
            Exit Sub
        End If

        Dim sizeItem As ComboItem = TryCast(cboPipePart.SelectedItem, ComboItem)
        If sizeItem Is Nothing Then Exit Sub

        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor

        Dim p1 = ed.GetPoint(vbLf & "Укажите первую точку трубы:")
        If p1.Status <> PromptStatus.OK Then Exit Sub

        Dim p2 = ed.GetPoint(vbLf & "Укажите вторую точку трубы:")
        If p2.Status <> PromptStatus.OK Then Exit Sub

        ' numDeth is the depth below ground for both ends. For example, ground at 120.5 with
        ' numDeth 2 puts that end at Z = 118.5.
        Dim d As Double = numDeth.Value

        Dim sX1 As Double = p1.Value.X
        Dim sY1 As Double = p1.Value.Y
        Dim sZ1 As Double = GetSurfaceElevation(sX1, sY1) - d
        Dim sPt1 As New Point3d(sX1, sY1, sZ1)

        Dim sX2 As Double = p2.Value.X
        Dim sY2 As Double = p2.Value.Y
        Dim sZ2 As Double = GetSurfaceElevation(sX2, sY2) - d
        Dim sPt2 As New Point3d(sX2, sY2, sZ2)

        Dim db As Database = doc.Database
        Using docLock = doc.LockDocument(),
              tr = db.TransactionManager.StartTransaction()
            Dim net As Network = TryCast(tr.GetObject(_networkId, OpenMode.ForWrite), Network)
            If net Is Nothing Then Exit Sub
            Dim pid As ObjectId = ObjectId.Null

            ' AddLinePipe returns the new pipe's id through pid. The endpoints are then set again
            ' to the two depth-adjusted points.
            net.AddLinePipe(_pipeFamilyId, sizeItem.Id, New LineSegment3d(sPt1, sPt2), pid, True)
            Dim pp As Pipe = TryCast(tr.GetObject(pid, OpenMode.ForWrite), Pipe)
            pp.StartPoint = sPt1
            pp.EndPoint = sPt2
            tr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Builds a run along a picked lightweight polyline: one structure at each vertex, then one
    ''' pipe per segment connected to the structures at both ends. All of it happens in a single
    ''' transaction, so a failure partway leaves none of it in the drawing.
    ''' </summary>
    Private Sub btnBuildByPolyline_Click(sender As Object, e As EventArgs) Handles btnBuildByPolyline.Click
        If cboPipePart.SelectedItem Is Nothing OrElse cboStructPart.SelectedItem Is Nothing Then
            System.Windows.MessageBox.Show("Выберите тип трубы и колодца")
            Exit Sub
        End If

        Dim sizeItem As ComboItem = TryCast(cboPipePart.SelectedItem, ComboItem)
        Dim struItem As ComboItem = TryCast(cboStructPart.SelectedItem, ComboItem)
        If sizeItem Is Nothing OrElse struItem Is Nothing Then Exit Sub

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim peo As New PromptEntityOptions(vbLf & "Выберите полилинию:")
        peo.SetRejectMessage("Нужна полилиния!")
        ' The True flag makes this an exact class match, so only Polyline entities are accepted
        ' and 2D or 3D polylines are rejected.
        peo.AddAllowedClass(GetType(Polyline), True)
        Dim per As PromptEntityResult = ed.GetEntity(peo)
        If per.Status <> PromptStatus.OK Then Exit Sub

        Dim depth As Double = numDeth.Value
        Dim db As Database = doc.Database
        Using docLock = doc.LockDocument(),
              tr As Transaction = db.TransactionManager.StartTransaction()
            Dim net As Network = TryCast(tr.GetObject(_networkId, OpenMode.ForWrite), Network)
            If net Is Nothing Then Exit Sub

            Dim poly As Polyline = TryCast(tr.GetObject(per.ObjectId, OpenMode.ForRead), Polyline)
            If poly Is Nothing Then Exit Sub

            Dim structureIds As New List(Of ObjectId)()
            Dim vertices As New List(Of Point3d)()
            ' Создаем колодцы в каждой вершине полилинии
            For i As Integer = 0 To poly.NumberOfVertices - 1
                Dim pt2d As Point2d = poly.GetPoint2dAt(i)
                Dim elev As Double = GetSurfaceElevation(pt2d.X, pt2d.Y)
                Dim pt3d As New Point3d(pt2d.X, pt2d.Y, elev)
                vertices.Add(pt3d)

                ' Создаем колодец в этой точке
                Dim stId As ObjectId = GetOrCreateStructure(net, _structFamilyId, struItem.Id, pt3d, tr)
                ' structureIds(i) belongs to vertices(i). Two vertices within 0.01 of each other
                ' resolve to the same structure id.
                structureIds.Add(stId)
            Next


            ' Строим трубы только между соседними вершинами
            For i As Integer = 0 To vertices.Count - 2
                Dim pta = vertices(i)
                Dim ptb = vertices(i + 1)

                ' Pipe ends sit depth below the ground elevation stored for each vertex, while the
                ' structures stay at ground level.
                Dim zA As Double = pta.Z - depth
                Dim zB As Double = ptb.Z - depth
                Dim ptA3 As New Point3d(pta.X, pta.Y, zA)
                Dim ptB3 As New Point3d(ptb.X, ptb.Y, zB)

                Dim startStructureId As ObjectId = structureIds(i)
                Dim endStructureId As ObjectId = structureIds(i + 1)

                Dim pid As ObjectId = ObjectId.Null
                net.AddLinePipe(_pipeFamilyId, sizeItem.Id, New LineSegment3d(ptA3, ptB3), pid, True)

                Dim pip As Pipe = TryCast(tr.GetObject(pid, OpenMode.ForWrite), Pipe)
                If pip IsNot Nothing Then
                    pip.StartPoint = ptA3
                    pip.EndPoint = ptB3

                    ' Связываем с колодцами
                    pip.ConnectToStructure(ConnectorPositionType.Start, startStructureId, True)
                    pip.ConnectToStructure(ConnectorPositionType.End, endStructureId, True)
                End If
            Next

            ' Если полилиния замкнута, строим трубу между последней и первой вершиной
            If poly.Closed AndAlso vertices.Count > 2 Then
                Dim pta = vertices(vertices.Count - 1)
                Dim ptb = vertices(0)

                Dim zA As Double = pta.Z - depth
                Dim zB As Double = ptb.Z - depth
                Dim ptA3 As New Point3d(pta.X, pta.Y, zA)
                Dim ptB3 As New Point3d(ptb.X, ptb.Y, zB)

                Dim startStructureId As ObjectId = structureIds(structureIds.Count - 1)
                Dim endStructureId As ObjectId = structureIds(0)

                Dim pid As ObjectId = ObjectId.Null
                net.AddLinePipe(_pipeFamilyId, sizeItem.Id, New LineSegment3d(ptA3, ptB3), pid, True)

                Dim pip As Pipe = TryCast(tr.GetObject(pid, OpenMode.ForWrite), Pipe)
                If pip IsNot Nothing Then
                    pip.StartPoint = ptA3
                    pip.EndPoint = ptB3

                    ' Связываем с колодцами
                    pip.ConnectToStructure(ConnectorPositionType.Start, startStructureId, True)
                    pip.ConnectToStructure(ConnectorPositionType.End, endStructureId, True)
                End If
            End If

            ' Nothing from this click is saved until here. An exception earlier, such as the one
            ' from GetOrCreateStructure when no structure family is chosen, disposes the
            ' transaction without committing.
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Erases every pipe, then every structure, then the network object itself, all in one
    ''' transaction. Items that do not open as an Aec Entity are skipped. If anything throws before
    ''' Commit, the whole transaction is discarded and nothing is erased.
    ''' </summary>
    Public Sub DeleteNetworkWithAllParts(ByVal networkId As ObjectId)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using docLock = doc.LockDocument(),
              tr As Transaction = db.TransactionManager.StartTransaction()
            Dim net As Network = TryCast(tr.GetObject(networkId, OpenMode.ForWrite), Network)
            If net Is Nothing Then Exit Sub
            Dim pipeIds As ObjectIdCollection = net.GetPipeIds()

            For Each pid As ObjectId In pipeIds
                Dim pp As Autodesk.Aec.DatabaseServices.Entity = TryCast(tr.GetObject(pid, OpenMode.ForWrite), Autodesk.Aec.DatabaseServices.Entity)
                If pp IsNot Nothing Then pp.Erase()
            Next

            Dim structures As ObjectIdCollection = net.GetStructureIds()
            For Each s In structures
                Dim sid As ObjectId = CType(s, ObjectId)
                Dim ss As Autodesk.Aec.DatabaseServices.Entity = TryCast(tr.GetObject(sid, OpenMode.ForWrite), Autodesk.Aec.DatabaseServices.Entity)
                If ss IsNot Nothing Then ss.Erase()
            Next


            ' The network is erased last, after the pipe and structure id lists have been read
            ' from it.
            Dim envelope As Autodesk.Aec.DatabaseServices.Entity = TryCast(net, Autodesk.Aec.DatabaseServices.Entity)
            If envelope IsNot Nothing Then envelope.Erase()
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Asks a yes/no question naming the network shown in the group title, and deletes only on Yes.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim ans As MsgBoxResult = MsgBox($"Желаете удалить выбранную сеть {grpNetwork.Text}?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Удаление")
        If ans = MsgBoxResult.Yes Then
            DeleteNetworkWithAllParts(_networkId)
        End If
    End Sub
End Class
