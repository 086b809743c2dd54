' LevelBlock shows a palette set holding a SurfaceBlockPanel. The shared _paletteSet field keeps a
' single instance, so later calls only make it visible again.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System
Imports Autodesk.AutoCAD.Runtime

Namespace CData
Partial Public Class MyCommands
    Private Shared _paletteSet As Autodesk.AutoCAD.Windows.PaletteSet

    <CommandMethod("LevelBlock")>
    Public Sub LevelBlock()
        ' The palette and its panel are built only on the first call; later calls reuse them.
        If _paletteSet Is Nothing Then
            _paletteSet = New Autodesk.AutoCAD.Windows.PaletteSet("Панель Civil Tools")
            _paletteSet.Size = New System.Drawing.Size(270, 200)

            ' Добавляем контрол с кнопкой
            Dim myPanel As New SurfaceBlockPanel()
            _paletteSet.Add("Инструменты", myPanel)
        End If
        _paletteSet.Visible = True  ' Показываем панель
    End Sub
End Class
End Namespace
