' Registers four commands, CData_P, CAlign, Vybor and AddPipe. Each opens one form as a modeless
' dialog: F_Pipe, F_Align, F_Vybor or frmPipeNetworks. Each command first checks
' MyPlugin.IsAuthorized, and when it is false it only shows an informational message box. A new
' form instance is created on every call, so running a command twice opens a second window.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices.Styles
Imports System

Namespace CData
Partial Public Class MyCommands

    ''' <summary>
    ''' Users type the attribute string CData_P, not the method name CData.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("CData_P")>
    Public Sub CData()
        ' Начало основного кода после проверки активности
        If MyPlugin.IsAuthorized Then
            Dim form As New F_Pipe
            ' ShowModelessDialog returns at once, so the command ends while the form stays open
            ' next to the drawing.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(form)
        Else
            System.Windows.MessageBox.Show("Приятно что знаете команды, но активировать прийдётся.", vbOKOnly + vbInformation)
        End If
    End Sub

    <Autodesk.AutoCAD.Runtime.CommandMethod("CAlign")>
    Public Sub CAlign()
        ' Начало основного кода после проверки активности
        If MyPlugin.IsAuthorized Then
            Dim form As New F_Align
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(form)
        Else
            System.Windows.MessageBox.Show("Приятно что знаете команды, но активировать прийдётся.", vbOKOnly + vbInformation)
        End If
    End Sub

    <Autodesk.AutoCAD.Runtime.CommandMethod("Vybor")>
    Public Sub CVybor()
        ' Начало основного кода после проверки активности
        If MyPlugin.IsAuthorized Then
            Dim form As New F_Vybor
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(form)
        Else
            System.Windows.MessageBox.Show("Приятно что знаете команды, но активировать прийдётся.", vbOKOnly + vbInformation)
        End If
    End Sub

    <Autodesk.AutoCAD.Runtime.CommandMethod("AddPipe")>
    Public Sub AddPipe()
        ' Начало основного кода после проверки активности
        If MyPlugin.IsAuthorized Then
            Dim form As New frmPipeNetworks
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(form)
        Else
            System.Windows.MessageBox.Show("Приятно что знаете команды, но активировать прийдётся.", vbOKOnly + vbInformation)
        End If
    End Sub

End Class
End Namespace
