' Issue 8: profile-view commands. The drawing (data/profileview.drawing): alignment #30 of two lines
' (0,0)-(100,0)-(200,0); profile #31 from station 0 (100.0) to 150 (103.0); profile view #32 of it;
' pipes (inner diameter 0.3, ends at Z 50): #40 along the alignment, #41 20 units off it, #42 past
' the profile's end, #43 starting before the alignment's start.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices

Public Class ProfileCommandTests
    Inherits HostTest

    Private dwg As Database

    Public Sub New()
        If Not HostSession.CommandNames.Contains("SnapPipesToSelectedProfile") Then HostSession.LoadPlugin(GetType(CData.CData.MyPlugin).Assembly.Location)
        dwg = HostSession.OpenDrawing(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ProfileCommandTests).Assembly.Location), "data", "profileview.drawing")).Database
    End Sub

    Private Function PipeZ(h As Long) As Double()
        Dim p = CType(dwg.GetObjectId(False, New Handle(h), 0).GetObject(OpenMode.ForRead), Pipe)
        Return {Math.Round(p.StartPoint.Z, 6), Math.Round(p.EndPoint.Z, 6)}
    End Function

    Private Sub Snap(ParamArray answers As String())
        HostSession.Feed(answers)
        HostSession.RunCommand("SnapPipesToSelectedProfile")
    End Sub

    <Fact>
    Public Sub SnapPipesByInvertSetsEndZFromTheProfile()
        Snap("Invert", "32", "31")
        ' Stations 10 and 50 on the profile: 100.2 and 101.0, plus half the inner diameter.
        Assert.Equal({100.35, 101.15}, PipeZ(&H40))
        Assert.Contains("Готово: трубы подтянуты.", HostSession.Log.ToString())
    End Sub

    <Fact>
    Public Sub SnapPipesLeavesPipesOffTheAlignmentOrOutsideTheProfile()
        Snap("Center", "32", "31")
        Assert.Equal({100.2, 101.0}, PipeZ(&H40))
        Assert.Equal({50.0, 50.0}, PipeZ(&H41))
        Assert.Equal({50.0, 50.0}, PipeZ(&H42))
        Assert.Equal({50.0, 50.0}, PipeZ(&H43))
    End Sub

    <Fact>
    Public Sub SnapPipesCancelChangesNothingAndEnterKeepsTheLastChoice()
        Snap("Crown", "*Cancel*")
        Snap("", "32", "*Cancel*")
        Assert.Equal({50.0, 50.0}, PipeZ(&H40))
        Assert.DoesNotContain("Готово", HostSession.Log.ToString())
        Assert.Contains("<Crown>", HostSession.Log.ToString())
        Snap("", "32", "31")
        Assert.Equal({100.05, 100.85}, PipeZ(&H40))
    End Sub

    <Fact>
    Public Sub PipeEditFormKeepsDepthAndInvertInStep()
        Using f As New CData.PipeEditForm()
            f.TxtStartInv.Text = "100.000"
            f.TxtStartDepth.Tag = 102.5
            f.TxtEndDepth.Tag = 101.0
            ' Values loaded before the form shows are left as they are.
            f.TxtStartDepth.Text = "2.500"
            Assert.Equal("100.000", f.TxtStartInv.Text)
            f.Show()
            f.TxtStartDepth.Text = (2.2).ToString()
            Assert.Equal((100.3).ToString("F3"), f.TxtStartInv.Text)
            f.TxtEndInv.Text = (99.25).ToString()
            Assert.Equal((1.75).ToString("F3"), f.TxtEndDepth.Text)
            ' Text that is not a number, or a depth box without a surface elevation, changes nothing.
            f.TxtEndInv.Text = "abc"
            Assert.Equal((1.75).ToString("F3"), f.TxtEndDepth.Text)
            f.TxtEndDepth.Tag = Nothing
            f.TxtEndDepth.Text = "3"
            Assert.Equal("abc", f.TxtEndInv.Text)
            f.GetType().GetMethod("Fields_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(f, {f.TxtEndDepth, New KeyEventArgs(Keys.Enter)})
            Assert.Equal(DialogResult.OK, f.DialogResult)
            Assert.False(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ProfilStationListTurnsPkTextBackIntoStations()
        Using f As New CData.F_Profil()
            f.cmbStart.Items.AddRange({"ПК 12+34.5"})
            f.cmbEnd.Items.AddRange({"ПК -1+50", "150"})
            f.cmbStart.SelectedIndex = 0
            f.cmbEnd.SelectedIndex = 0
            Assert.Equal((1234.5).ToString(), f.txtStartStation.Text)
            Assert.Equal("-50", f.txtEndStation.Text)
            f.cmbEnd.SelectedIndex = 1
            Assert.Equal("0", f.txtEndStation.Text)
        End Using
    End Sub
End Class
