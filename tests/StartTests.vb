' Issue 2: the plug-in's start and the first module it rests on.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class StartTests
    Inherits HostTest

    <Fact>
    Public Sub LoadingRunsTheLicenceCheckAndRefuses()
        ' With no drawing open, loading the plug-in and raising idle print no start-up text.
        HostSession.CloseAll()
        HostSession.LoadPlugin(GetType(CData.CData.MyPlugin).Assembly.Location)
        HostSession.RaiseIdle()
        Assert.DoesNotContain("CData Loading", HostSession.Log.ToString())
        HostSession.OpenDrawing(Nothing)
        ' Once a drawing is open, the next idle event runs the start-up. It finds no licence,
        ' raises the alert and leaves IsAuthorized False.
        HostSession.RaiseIdle()
        Dim log = HostSession.Log.ToString()
        Assert.Contains("--- CData Loading (Civil Mode) ---", log)
        Assert.Contains("Нет действующей лицензии", log)
        Assert.Contains("[ALERT] CData: Лицензия не активна", log)
        Assert.False(CData.CData.MyPlugin.IsAuthorized)
    End Sub

    <Fact>
    Public Sub AdCircleMarksModelSpaceOnDefpoints()
        ' The circle goes into the current space at colour index 50 on layer Defpoints.
        CData.CModul.adCircle(New Point3d(3, 4, 0), 2.5)
        Dim c = Entities(Of Circle)().Single()
        Assert.Equal(New Point3d(3, 4, 0), c.Center)
        Assert.Equal(2.5, c.Radius)
        Assert.Equal(50, c.ColorIndex)
        Assert.Equal("Defpoints", c.Layer)
        Assert.Equal(Db.CurrentSpaceId, c.OwnerId)
    End Sub
End Class
