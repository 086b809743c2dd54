' Fills the form with the active drawing's TIN surfaces, shown in a combo box, and its pipe
' networks, shown as stacked item controls. On load and on the toolbar button, LoadSurfaces runs
' before LoadNetworks, and each reads the drawing database in its own transaction. The combo
' selection is copied into the shared SelectedSurfaceId field, which is readable without a form
' instance. Load errors are reported in a message box instead of being rethrown.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmPipeNetworks

    ''' <summary>
    ''' Shared by all instances of the form. It is Null when the placeholder item is selected or
    ''' when nothing is selected.
    ''' </summary>
    Public Shared SelectedSurfaceId As ObjectId = ObjectId.Null

    Private Sub frmPipeNetworks_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadSurfaces()
        LoadNetworks()
    End Sub

    Private Sub LoadNetworks()
        Try
            ' Clearing first stops a refresh from adding a second copy of every network item.
            Panel1.Controls.Clear()

            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim civDoc = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

            ' Получаем ID всех сетей
            Dim networkIdList As New List(Of ObjectId)()
            Using tx As Transaction = db.TransactionManager.StartTransaction()
                Dim networkIds = civDoc.GetPipeNetworkIds()
                For Each id As ObjectId In networkIds
                    networkIdList.Add(id)
                Next
                tx.Commit()
            End Using

            ' Сортируем по имени системы
            Dim sortedNetworkIds = networkIdList.OrderByDescending(Function(id) GetNetworkName(id)).ToList()

            For Each netId In sortedNetworkIds
                ' Each item gets only the network id, so reading the network's contents is left to
                ' the item control.
                Dim netItem As New ucPipeNetworkItem()
                netItem.NetworkId = netId
                Panel1.Controls.Add(netItem)
                netItem.Dock = DockStyle.Top
            Next

        Catch ex As Exception
            System.Windows.MessageBox.Show("Ошибка загрузки сетей: " & ex.Message)
        End Try
    End Sub

    Private Sub LoadSurfaces()
        Try
            cboSurfaces.Items.Clear()

            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Dim civDoc = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

            Using tx As Transaction = db.TransactionManager.StartTransaction()
                ' Добавляем пустую опцию
                cboSurfaces.Items.Add(New ComboItem("(Нет поверхности)", ObjectId.Null))

                Dim sIDs = civDoc.GetSurfaceIds()
                For Each sId As ObjectId In sIDs
                    ' TryCast returns Nothing for surfaces that are not TIN surfaces, so those are
                    ' left out of the list.
                    Dim tinSurface = TryCast(tx.GetObject(sId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.TinSurface)
                    If tinSurface IsNot Nothing Then
                        Dim name As String = tinSurface.Name
                        Dim item As New ComboItem(name, sId)
                        cboSurfaces.Items.Add(item)
                    End If
                Next
                tx.Commit()
            End Using

            ' The placeholder makes the count at least 1 here, so the selection always resets to
            ' "no surface" after a reload.
            If cboSurfaces.Items.Count > 0 Then
                cboSurfaces.SelectedIndex = 0
            End If

        Catch ex As Exception
            System.Windows.MessageBox.Show("Ошибка загрузки поверхностей: " & ex.Message)
        End Try
    End Sub

    Private Sub cboSurfaces_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSurfaces.SelectedIndexChanged
        Dim selectedItem As ComboItem = TryCast(cboSurfaces.SelectedItem, ComboItem)

        If selectedItem Is Nothing Then
            SelectedSurfaceId = ObjectId.Null
        Else
            SelectedSurfaceId = selectedItem.Id
        End If
    End Sub

    ''' <summary>
    ''' Returns "" when the id is not a Network or when any exception occurs.
    ''' </summary>
    Private Function GetNetworkName(netId As ObjectId) As String
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tx As Transaction = db.TransactionManager.StartTransaction()
                Dim network = TryCast(tx.GetObject(netId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Network)
                If network IsNot Nothing Then
                    Return network.Name
                End If
                tx.Commit()
            End Using
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Reloads both lists, so the surface choice drops back to the placeholder.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        LoadSurfaces()
        LoadNetworks()
    End Sub
End Class
