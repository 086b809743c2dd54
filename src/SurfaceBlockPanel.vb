Imports System
Imports System.Windows.Forms
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Docked panel that lets the user pick a Civil 3D surface and a block name, then sets the Z of
''' every matching model-space block reference to the surface elevation under its insertion point.
''' </summary>
Public Class SurfaceBlockPanel
    Inherits UserControl

    ''' <summary>
    ''' Builds a fixed absolute layout; the combo boxes and buttons are fields wired to the click
    ''' handlers through Handles.
    ''' </summary>
    Public Sub New()
        ' 250 by 150 pixels fits two 200-pixel combo boxes stacked above one row of buttons.
        Me.Width = 250 ' ширина панели
        Me.Height = 150 ' высота панели

        ' Лейбл Поверхности
        Dim lblSurfaces As New Label() With {
        .Text = "Поверхности",
        .Top = 10,
        .Left = 10
    }

        ' Поверхности
        cmbSurfaces.Top = 30
        cmbSurfaces.Left = 10
        cmbSurfaces.Width = 200

        ' Лейбл Блоки
        Dim lblBlocks As New Label() With {
        .Text = "Динамические блоки",
        .Top = 60,
        .Left = 10
    }

        ' Блоки
        cmbBlocks.Top = 80
        cmbBlocks.Left = 10
        cmbBlocks.Width = 200

        ' Обновить
        btnRefresh.Text = "Обновить"
        btnRefresh.Top = 110
        btnRefresh.Left = 10

        ' Применить
        btnApply.Text = "Применить"
        ' Both buttons share the row at y 110, with Apply 110 pixels to the right of Refresh.
        btnApply.Top = 110
        btnApply.Left = 120

        ' Добавляем элементы на панель
        Me.Controls.Add(lblSurfaces)
        Me.Controls.Add(cmbSurfaces)
        Me.Controls.Add(lblBlocks)
        Me.Controls.Add(cmbBlocks)
        Me.Controls.Add(btnRefresh)
        Me.Controls.Add(btnApply)
    End Sub

    ' Обработчики событий
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ' Lists stay empty until Refresh is pressed; both are reloaded from the active drawing
        ' each time.
        LoadSurfaces()
        LoadDynamicBlocks()
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ' Text is read instead of SelectedItem, so a typed name also works as long as it matches
        ' exactly.
        Dim selectedSurface As String = cmbSurfaces.Text
        Dim selectedBlock As String = cmbBlocks.Text

        If String.IsNullOrWhiteSpace(selectedSurface) OrElse String.IsNullOrWhiteSpace(selectedBlock) Then
            MessageBox.Show("Выберите и поверхность, и блок.")
            Return
        End If

        Dim civilDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim acDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' The document lock is needed because the panel runs outside a command while the
        ' transaction modifies block references.
        Using docLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument(),
              tr As Transaction = acDb.TransactionManager.StartTransaction()
            ' Найдём ID выбранной поверхности по имени
            Dim selectedSurfaceId As ObjectId = ObjectId.Null
            ' Linear search by exact, case-sensitive name; the first surface with that name is
            ' used.
            For Each id As ObjectId In civilDoc.GetSurfaceIds()
                Dim surf As Autodesk.Civil.DatabaseServices.Surface = TryCast(tr.GetObject(id, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                If surf IsNot Nothing AndAlso surf.Name = selectedSurface Then
                    selectedSurfaceId = id
                    Exit For
                End If
            Next

            If selectedSurfaceId = ObjectId.Null Then
                MessageBox.Show("Поверхность не найдена.")
                Return
            End If

            ' Получаешь объект поверхности
            Dim surfaceObj As TinSurface = TryCast(tr.GetObject(selectedSurfaceId, OpenMode.ForRead), TinSurface)
            ' Only TIN surfaces are processed; another surface type with the chosen name is
            ' rejected here.
            If surfaceObj Is Nothing Then
                MessageBox.Show("Поверхность не является TIN.")
                Return
            End If

            ' Находим блоки
            Dim bt As BlockTable = tr.GetObject(acDb.BlockTableId, OpenMode.ForRead)
            ' Only model space is scanned; references in paper space or inside other blocks are
            ' not moved.
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            Dim updatedCount As Integer = 0

            For Each objId As ObjectId In btr
                Dim blockRef As BlockReference = TryCast(tr.GetObject(objId, OpenMode.ForRead), BlockReference)
                If blockRef Is Nothing Then Continue For

                ' Проверяем является ли блок динамическим и соответствует ли обычному
                Dim blockName As String
                ' A dynamic block with changed parameters points to an anonymous definition, so
                ' DynamicBlockTableRecord gives the name listed by LoadDynamicBlocks.
                If blockRef.IsDynamicBlock Then
                    Dim dynBlockDef As BlockTableRecord = tr.GetObject(blockRef.DynamicBlockTableRecord, OpenMode.ForRead)
                    blockName = dynBlockDef.Name
                Else
                    Dim btrCurrent As BlockTableRecord = tr.GetObject(blockRef.BlockTableRecord, OpenMode.ForRead)
                    blockName = btrCurrent.Name
                End If

                ' Case-insensitive, unlike the surface lookup; static blocks with the chosen name
                ' also match.
                If Not blockName.Equals(selectedBlock, StringComparison.OrdinalIgnoreCase) Then Continue For

                Dim elev As Double
                Try
                    elev = surfaceObj.FindElevationAtXY(blockRef.Position.X, blockRef.Position.Y)
                Catch ex As Autodesk.Civil.SurfaceException
                    ' A point outside the surface boundary throws, so that reference is skipped
                    ' and not counted.
                    Continue For
                End Try

                blockRef.UpgradeOpen()
                ' Only Z changes: a block at (100, 200, 0) over a surface height of 153.2 moves to
                ' (100, 200, 153.2).
                blockRef.Position = New Point3d(blockRef.Position.X, blockRef.Position.Y, elev)
                updatedCount += 1
            Next

            ' The early Returns above leave the Using without a commit, so the transaction is
            ' rolled back; they occur before any edit.
            tr.Commit()
            MessageBox.Show($"Обновлено блоков: {updatedCount}")
        End Using
    End Sub

    Private Sub LoadSurfaces()
        cmbSurfaces.Items.Clear()

        Dim civilDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim acDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using tr As Transaction = acDb.TransactionManager.StartTransaction()
            For Each surfaceId As ObjectId In civilDoc.GetSurfaceIds()
                Dim surf As Autodesk.Civil.DatabaseServices.Surface = TryCast(tr.GetObject(surfaceId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                If surf IsNot Nothing Then
                    ' Every surface type is listed, although Apply accepts only TIN surfaces.
                    cmbSurfaces.Items.Add(surf.Name)
                End If
            Next
            tr.Commit()
        End Using
    End Sub
    Private Sub LoadDynamicBlocks()
        cmbBlocks.Items.Clear()

        ' Uses the working database, while Apply reads the active document; these are normally the
        ' same drawing.
        Dim acDb As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = acDb.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(acDb.BlockTableId, OpenMode.ForRead)
            For Each blockId As ObjectId In bt
                Dim btr As BlockTableRecord = tr.GetObject(blockId, OpenMode.ForRead)
                ' Anonymous records are excluded so that only named definitions, which Apply
                ' compares against, appear in the list.
                If btr.IsDynamicBlock AndAlso Not btr.IsAnonymous Then
                    cmbBlocks.Items.Add(btr.Name)
                End If
            Next
            tr.Commit()
        End Using
    End Sub
End Class
