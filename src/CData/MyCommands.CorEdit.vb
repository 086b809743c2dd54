Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace CData
Partial Public Class MyCommands
    <Autodesk.AutoCAD.Runtime.CommandMethod("CorEdit")>
    Public Sub CorEdit()

        ' Создание PaletteSet для нового окна
        Dim paletteSet As New Autodesk.AutoCAD.Windows.PaletteSet("Данные коридоров")

        ' Создание UserControl для первой вкладки
        Dim userControl As New UC_Corridor()

        ' Добавление вкладок в PaletteSet
        paletteSet.Add("MyPaletteTab", userControl)

        ' Проверка, отображается ли PaletteSet, и открытие при необходимости
        If Not paletteSet.Visible Then
            paletteSet.Visible = True
        End If
        paletteSet.Size = New System.Drawing.Size(500, 700)

    End Sub

End Class
End Namespace
