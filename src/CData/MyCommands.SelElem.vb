' SelElem takes any selection and replaces the pickfirst set with only the pipes and structures in
' it. These are recognized by the DXF class names AECC_PIPE and AECC_STRUCTURE. The selection is
' scanned twice: once to count matches and size the array exactly, and once to fill it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System
Imports System.Linq
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace CData
Partial Public Class MyCommands

    <Autodesk.AutoCAD.Runtime.CommandMethod("SelElem")>
    Public Sub SelElem()
        ' Начало основного кода после проверки активности
        If MyPlugin.IsAuthorized Then
            Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = acDoc.Editor
            Dim Rez = ed.GetSelection()
            If Rez.Status <> PromptStatus.OK Then
                Exit Sub
            End If
            Dim N = 0
            For i = 0 To Rez.Value.Count - 1
                If Rez.Value(i).ObjectId.ObjectClass.DxfName = "AECC_PIPE" Or Rez.Value(i).ObjectId.ObjectClass.DxfName = "AECC_STRUCTURE" Then N += 1
            Next
            ' With no matches N is 0, so Sel(−1) declares an empty array and the implied selection
            ' ends up empty.
            Dim Sel(N - 1) As ObjectId
            N = 0
            For i = 0 To Rez.Value.Count - 1
                Select Case Rez.Value(i).ObjectId.ObjectClass.DxfName
                    Case "AECC_PIPE"
                        Sel(N) = Rez.Value(i).ObjectId
                        N += 1
                    Case "AECC_STRUCTURE"
                        Sel(N) = Rez.Value(i).ObjectId
                        N += 1
                End Select
            Next
            ' The filtered ids become the pickfirst set, ready for the next command.
            ed.SetImpliedSelection(Sel)
        Else
            System.Windows.MessageBox.Show("Приятно что знаете команды, но активировать прийдётся.", vbOKOnly + vbInformation)
        End If
    End Sub


End Class
End Namespace
