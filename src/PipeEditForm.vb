' Keeps each end's depth and invert boxes in step in the pipe edit dialog, so that depth plus
' invert equals a constant held in the depth box's Tag. Editing a depth box rewrites the matching
' invert box, and editing an invert box rewrites the matching depth box. The isUpdating flag stops
' each rewrite from triggering the other handler, and pressing Enter in any of the four boxes
' closes the dialog with OK.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.PlottingServices

Partial Public Class PipeEditForm
    ' Флаг чтобы не было бесконечного цикла обновлений
    Private isUpdating As Boolean = False

    Private Sub TxtDepth_TextChanged(sender As Object, e As EventArgs) Handles TxtStartDepth.TextChanged, TxtEndDepth.TextChanged
        ' Skipping while hidden stops values loaded before the form is shown from overwriting
        ' their paired boxes.
        If isUpdating OrElse Not Me.Visible Then Exit Sub

        Dim senderTb As TextBox = CType(sender, TextBox)

        ' Определяем целевое поле (Start -> Start, End -> End)
        Dim targetTb As TextBox = If(senderTb.Name.Contains("Start"), TxtStartInv, TxtEndInv)

        ' The depth box's own Tag holds the constant. For example, a Tag of 100 and a typed depth
        ' of 2.5 set the invert box to 97.500, while non-numeric text or an empty Tag changes
        ' nothing.
        If senderTb.Tag IsNot Nothing AndAlso IsNumeric(senderTb.Text) Then
            ' Setting the flag first matters because assigning targetTb.Text raises
            ' TxtElev_TextChanged at once, which would otherwise write back into this box.
            isUpdating = True ' Начинаем обновление
            Dim constOther As Double = CDbl(senderTb.Tag)
            Dim currentVal As Double = Double.Parse(senderTb.Text)
            targetTb.Text = (constOther - currentVal).ToString("F3")
            isUpdating = False
        End If
    End Sub

    Private Sub TxtElev_TextChanged(sender As Object, e As EventArgs) Handles TxtStartInv.TextChanged, TxtEndInv.TextChanged
        If isUpdating OrElse Not Me.Visible Then Exit Sub

        Dim senderTb As TextBox = CType(sender, TextBox)

        ' Определяем целевое поле (Start -> Start, End -> End)
        Dim targetTb As TextBox = If(senderTb.Name.Contains("Start"), TxtStartDepth, TxtEndDepth)

        ' The Tag is read from the depth box here as well, so both directions share one constant.
        ' A Tag of 100 and an invert of 97.2 give a depth of 2.800.
        If targetTb.Tag IsNot Nothing AndAlso IsNumeric(senderTb.Text) Then
            isUpdating = True ' Начинаем обновление
            Dim constOther As Double = CDbl(targetTb.Tag)
            Dim currentVal As Double = Double.Parse(senderTb.Text)
            targetTb.Text = (constOther - currentVal).ToString("F3")
            isUpdating = False
        End If
    End Sub

    Private Sub Fields_KeyDown(sender As Object, e As KeyEventArgs) Handles _
        TxtStartInv.KeyDown, TxtEndInv.KeyDown, TxtStartDepth.KeyDown, TxtEndDepth.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' Setting DialogResult before Close lets the code that opened the dialog see OK and
            ' apply the edited values.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

End Class
