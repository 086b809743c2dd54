' Registers the Collision_Find command. When MyPlugin.IsAuthorized is true it opens the
' F_Collisions form; otherwise it shows an informational message box.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices


Namespace CData
Partial Public Class MyCommands


    <CommandMethod("Collision_Find")>
    Public Sub Collision_Find()
        ' Начало основного кода после проверки активности
        If MyPlugin.IsAuthorized Then
            Dim form As New F_Collisions
            ' Modeless, so the command returns at once while the form stays open.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(form)
        Else
            System.Windows.MessageBox.Show("Приятно что знаете команды, но активировать прийдётся.", vbOKOnly + vbInformation)
        End If
    End Sub
End Class
End Namespace
