' PipeCentre moves one end of an edited pipe onto an end of a main pipe. The user picks the main
' pipe and then the pipe to edit. The four end-to-end distances are compared, and the nearest end
' of the edited pipe takes the exact coordinates of the matching main pipe end, elevation
' included. Everything runs in one transaction. It is committed even when a prompt is cancelled,
' because nothing has changed in that case.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace CData
Partial Public Class MyCommands


    <CommandMethod("PipeCentre")>
    Public Sub PipeCentre()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' Only Autodesk.AutoCAD.Runtime.Exception is caught. Such an exception skips Commit, so
        ' the Using block discards any change.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Try
                ' Выбираем объект
                Dim entityOptions As New PromptEntityOptions("Выберите основную трубу:")
                entityOptions.SetRejectMessage("Выберите основную трубу.")
                ' The True flag also accepts classes derived from Pipe. Every accepted pick
                ' therefore yields a pipe from the TryCast below.
                entityOptions.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.Pipe), True)
                Dim entityResult As PromptEntityResult = ed.GetEntity(entityOptions)

                If entityResult.Status = PromptStatus.OK Then
                    Dim selectedPipe As Autodesk.Civil.DatabaseServices.Pipe = TryCast(tr.GetObject(entityResult.ObjectId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Pipe)

                    ' Находим координаты начальной и конечной точек первой трубы
                    Dim firstPipeStartPoint As Point3d = selectedPipe.StartPoint
                    Dim firstPipeEndPoint As Point3d = selectedPipe.EndPoint

                    ' Выбираем вторую трубу
                    Dim secondPipeOptions As New PromptEntityOptions(vbLf & "Выберите редактируемую трубу:")
                    secondPipeOptions.SetRejectMessage(vbLf & "Выберите редактируемую трубу.")
                    secondPipeOptions.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.Pipe), True)
                    Dim secondPipeEntityResult As PromptEntityResult = ed.GetEntity(secondPipeOptions)
                    If secondPipeEntityResult.Status = PromptStatus.OK Then
                        Dim secondPipe As Autodesk.Civil.DatabaseServices.Pipe = TryCast(tr.GetObject(secondPipeEntityResult.ObjectId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Pipe)

                        ' Находим координаты начальной и конечной точек второй трубы
                        Dim secondPipeStartPoint As Point3d = secondPipe.StartPoint
                        Dim secondPipeEndPoint As Point3d = secondPipe.EndPoint

                        ' Определяем кратчайшее расстояние между концами
                        Dim closestDistances As Double() = New Double(3) {}
                        ' The array index records which pair is closest, main-pipe point first: 0
                        ' start-start, 1 start-end, 2 end-start, 3 end-end. E.g. a main pipe
                        ' (0,0)-(10,0) and an edited pipe (12,1)-(20,5) give 12.04, 20.62, 2.24
                        ' and 11.18. Index 2 wins, so the edited pipe's start moves to (10,0).
                        closestDistances(0) = firstPipeStartPoint.DistanceTo(secondPipeStartPoint)
                        closestDistances(1) = firstPipeStartPoint.DistanceTo(secondPipeEndPoint)
                        closestDistances(2) = firstPipeEndPoint.DistanceTo(secondPipeStartPoint)
                        closestDistances(3) = firstPipeEndPoint.DistanceTo(secondPipeEndPoint)

                        ' Изменяем координаты второй трубы
                        Dim pipeToModify As Autodesk.Civil.DatabaseServices.Pipe = tr.GetObject(secondPipe.ObjectId, OpenMode.ForWrite, False, True)
                        ' The edited pipe is reopened for write with forceOpenOnLockedLayer True,
                        ' so it is changed even on a locked layer. IndexOf returns the first
                        ' position of the minimum, so on a tie the lower index wins. E.g. if
                        ' start-start equals end-start, case 0 is used.
                        Select Case Array.IndexOf(closestDistances, closestDistances.Min())
                            Case 0
                                pipeToModify.StartPoint = firstPipeStartPoint
                            Case 1
                                pipeToModify.EndPoint = firstPipeStartPoint
                            Case 2
                                pipeToModify.StartPoint = firstPipeEndPoint
                            Case 3
                                pipeToModify.EndPoint = firstPipeEndPoint
                        End Select
                    Else
                        ed.WriteMessage(vbLf & "Выбор примитива отменен.")
                    End If
                Else
                    ed.WriteMessage(vbLf & "Выбор примитива отменен.")
                End If

                ' Commit also runs when the second pick is cancelled; in that case the transaction
                ' holds no changes.
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ed.WriteMessage(vbLf & $"Ошибка: {ex.Message}{Environment.NewLine}")
            End Try
        End Using
    End Sub
End Class
End Namespace
