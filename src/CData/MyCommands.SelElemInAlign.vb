' SelElemInAlign creates a surface profile for a picked alignment, named Profile_Created_using_API
' and placed on the alignment's layer. It uses the first surface in the drawing, the first profile
' style and the first profile label set style, each taken by index 0. Any failure is written to
' the command line and leaves the transaction uncommitted, including a drawing with no surface or
' no such style.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Namespace CData
Partial Public Class MyCommands
    <Autodesk.AutoCAD.Runtime.CommandMethod("SelElemInAlign")>
    Public Sub SelElemInAlign()
        ' Начало основного кода после проверки активности
        If MyPlugin.IsAuthorized Then
            Dim acEdi As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim opt As PromptEntityOptions = New PromptEntityOptions(vbLf & "Select an Alignment Object: ")
            opt.SetRejectMessage(vbLf & "Only Alignment Object is allowed")
            opt.AddAllowedClass(GetType(Alignment), True)
            Dim res As PromptEntityResult = acEdi.GetEntity(opt)
            If res.Status <> PromptStatus.OK Then Exit Sub
            Dim id As ObjectId = res.ObjectId
            Dim objCivDoc As CivilDocument = CivilApplication.ActiveDocument

            Using acTrans As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Try
                    Dim objAlign As Alignment = acTrans.GetObject(id, OpenMode.ForRead)
                    ' The profile takes the alignment's layer; the user does not choose one.
                    Dim ProfileLayerId As ObjectId = objAlign.LayerId
                    Dim ProfileSurfaceId As ObjectId = objCivDoc.GetSurfaceIds()(0)
                    Dim profStyleId As ObjectId = objCivDoc.Styles.ProfileStyles(0)
                    Dim profListLableSetStyleId As ObjectId = objCivDoc.Styles.LabelSetStyles.ProfileLabelSetStyles(0)
                    ' CreateFromSurface samples the surface along the alignment; the new profile
                    ' stays in the drawing only once Commit runs.
                    Profile.CreateFromSurface("Profile_Created_using_API", id, ProfileSurfaceId, ProfileLayerId, profStyleId, profListLableSetStyleId)
                    acTrans.Commit()
                Catch ex As System.Exception
                    acEdi.WriteMessage(vbLf & " Exception message :" + ex.Message)
                End Try

            End Using
        Else
            System.Windows.MessageBox.Show("Приятно что знаете команды, но активировать прийдётся.", vbOKOnly + vbInformation)
        End If
    End Sub
End Class
End Namespace
