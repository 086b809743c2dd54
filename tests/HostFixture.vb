' Test helpers: a fresh drawing as the active document, with the command line's input and log
' emptied, so each test starts as the host program starts a session.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public MustInherit Class HostTest
    Protected ReadOnly Doc As Autodesk.AutoCAD.ApplicationServices.Document

    Protected Sub New()
        HostSession.CloseAll()
        HostSession.ClearInput()
        HostSession.Log.Clear()
        Doc = HostSession.OpenDrawing(Nothing)
    End Sub

    Protected ReadOnly Property Db As Database
        Get
            Return Doc.Database
        End Get
    End Property

    ''' <summary>Adds the entity to model space in its own committed transaction.</summary>
    Protected Function Add(e As Entity) As ObjectId
        Using tr = Db.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(Db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim id = ms.AppendEntity(e)
            tr.AddNewlyCreatedDBObject(e, True)
            tr.Commit()
            Return id
        End Using
    End Function

    Protected Function Entities(Of T As Entity)() As List(Of T)
        Return Db.IdsOf(Of T)().Select(Function(i) CType(i.GetObject(OpenMode.ForRead), T)).ToList()
    End Function
End Class
