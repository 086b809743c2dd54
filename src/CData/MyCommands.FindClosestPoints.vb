' Returns the two points that are closest together by checking every pair i<j, which takes O(n²)
' time. A list with fewer than two points returns Nothing. Because the comparison is strict, the
' first pair found wins when distances are equal.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Namespace CData
Partial Public Class MyCommands
    Public Function FindClosestPoints(points As List(Of Point3d)) As Tuple(Of Point3d, Point3d)
        Dim minDistance As Double = Double.MaxValue
        Dim closestPoints As Tuple(Of Point3d, Point3d) = Nothing

        For i As Integer = 0 To points.Count - 1
            For j As Integer = i + 1 To points.Count - 1
                Dim distance As Double = points(i).DistanceTo(points(j))
                If distance < minDistance Then
                    minDistance = distance
                    closestPoints = Tuple.Create(points(i), points(j))
                End If
            Next
        Next

        Return closestPoints
    End Function
End Class
End Namespace
