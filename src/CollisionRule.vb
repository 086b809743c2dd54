''' <summary>
''' Layer, distance threshold and note for CollisionAnalyzer; persisted by CollisionStorage.
''' </summary>
Public Class CollisionRule
    Public Property LayerName As String
    Public Property Distance As Double
    Public Property Note As String
End Class
