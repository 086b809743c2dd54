Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Namespace CData
Partial Public Class MyCommands


    ''' <summary>
    ''' The command is registered under the name CProf, which is what users type at the AutoCAD
    ''' prompt.
    ''' </summary>
    <CommandMethod("CProf")>
    Public Sub CProf()
        ' When authorization fails, no form is created and only the message below is shown.
        If MyPlugin.IsAuthorized Then
            ' The form opens modelessly, so the command ends while the form stays open.
            Dim form As New F_Profil
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(form)
        Else
            System.Windows.MessageBox.Show("Приятно что знаете команды, но активировать прийдётся.", vbOKOnly + vbInformation)
        End If
    End Sub

End Class
End Namespace
