' Holds state shared across the command files: slope for RenStrProf, and AttachMode with lastMode
' for pipe snapping.
Imports Autodesk.AutoCAD.EditorInput

Namespace CData
Partial Public Class MyCommands
    Private slope = 0

    Private Enum AttachMode
        Center
        Crown
        Invert
    End Enum
    Private Shared lastMode As String = "Invert"


End Class
End Namespace
