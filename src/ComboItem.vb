' Pairs a label with an ObjectId; ToString returns the label, which combo boxes display.
Imports Autodesk.AutoCAD.DatabaseServices
Public Class ComboItem
    Public Property Text As String
    Public Property Id As ObjectId
    Public Sub New(t As String, oid As ObjectId)
        Text = t : Id = oid
    End Sub
    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class
