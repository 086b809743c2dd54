' Stand-in of the civil add-on's surfaces (Autodesk.Civil.DatabaseServices): a TIN surface is its
' points and the triangles over them; elevations are interpolated inside a triangle.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil

    ''' <summary>Thrown when a point lies off the surface; a host runtime exception, as callers
    ''' catch it either by this name or as Autodesk.AutoCAD.Runtime.Exception.</summary>
    Public Class SurfaceException
        Inherits Global.Autodesk.AutoCAD.Runtime.Exception
        Public Sub New(message As String)
            MyBase.New(Global.Autodesk.AutoCAD.Runtime.ErrorStatus.OutOfRange, message)
        End Sub
    End Class

End Namespace

Namespace Autodesk.Civil.ApplicationServices

    Partial Public Class CivilDocument
        Public Function GetSurfaceIds() As ObjectIdCollection
            Return New ObjectIdCollection(Db.IdsOf(Of DatabaseServices.Surface)())
        End Function
    End Class

End Namespace

Namespace Autodesk.Civil.DatabaseServices

    Public Class GeneralSurfaceProperties
        Public Property MeanElevation As Double
        Public Property MinimumElevation As Double
        Public Property MaximumElevation As Double
        Public Property NumberOfPoints As Integer
    End Class

    ''' <summary>A surface: Points (P(x,y,z) list) and Triangles (lists of three point indexes).</summary>
    Partial Public Class Surface
        Inherits Feature
        Friend Function Points() As List(Of Point3d)
            Return GetList(Of Point3d)("Points")
        End Function
        Friend Function Triangles() As List(Of Integer())
            Return GetList(Of Object)("Triangles").Select(Function(t) CType(t, IEnumerable).Cast(Of Object)().Select(Function(i) Convert.ToInt32(i)).ToArray()).ToList()
        End Function

        ''' <summary>The elevation at (x, y), interpolated in the triangle that holds it.</summary>
        Public Function FindElevationAtXY(x As Double, y As Double) As Double
            Dim pts = Points()
            For Each t In Triangles()
                Dim a = pts(t(0)), b = pts(t(1)), c = pts(t(2))
                Dim d = (b.Y - c.Y) * (a.X - c.X) + (c.X - b.X) * (a.Y - c.Y)
                If d = 0 Then Continue For
                Dim l1 = ((b.Y - c.Y) * (x - c.X) + (c.X - b.X) * (y - c.Y)) / d
                Dim l2 = ((c.Y - a.Y) * (x - c.X) + (a.X - c.X) * (y - c.Y)) / d
                Dim l3 = 1 - l1 - l2
                Const eps = 0.000000001
                If l1 >= -eps AndAlso l2 >= -eps AndAlso l3 >= -eps Then Return l1 * a.Z + l2 * b.Z + l3 * c.Z
            Next
            Throw New SurfaceException("The point is outside the surface.")
        End Function

        Public Function GetGeneralProperties() As GeneralSurfaceProperties
            Dim pts = Points()
            Dim z = pts.Select(Function(p) p.Z).DefaultIfEmpty(0)
            Return New GeneralSurfaceProperties With {.MeanElevation = z.Average(), .MinimumElevation = z.Min(), .MaximumElevation = z.Max(), .NumberOfPoints = pts.Count}
        End Function

        Protected Friend Overrides Function ShapePoints() As IEnumerable(Of Point3d)
            Return Points()
        End Function
    End Class

    <DxfName("AECC_TIN_SURFACE")>
    Partial Public Class TinSurface
        Inherits Surface
    End Class

End Namespace
