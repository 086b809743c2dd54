' Holds one hit from Analyze: the rule's layer, required distance and note, the measured distance,
' and where the hit lies.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class CollisionResult
    Public Property LayerName As String
    Public Property RequiredDistance As Double
    Public Property ActualDistance As Double
    Public Property Note As String

    ' مكان التصادم
    Public Property Station As Double
    Public Property Offset As Double
    Public Property Point As Point3d

    Public Property ObjectId As ObjectId
End Class
