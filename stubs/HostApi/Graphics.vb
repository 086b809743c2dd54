' Stand-in of the CAD host's colours, transient graphics and palette windows
' (Autodesk.AutoCAD.Colors, .GraphicsInterface, .Windows).
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Windows.Forms

Namespace Autodesk.AutoCAD.Colors

    Public Enum ColorMethod
        ByBlock = 193
        ByLayer = 192
        ByColor = 194
        ByAci = 195
        None = 200
    End Enum

    ''' <summary>An AutoCAD Color Index colour.</summary>
    Public Class Color
        Public ReadOnly Property ColorIndex As Short
        Public ReadOnly Property ColorMethod As ColorMethod
        Private Sub New(method As ColorMethod, index As Short)
            ColorMethod = method : ColorIndex = index
        End Sub
        Public Shared Function FromColorIndex(method As ColorMethod, index As Short) As Color
            Return New Color(method, index)
        End Function
        ''' <summary>A true colour; its ColorIndex is the nearest colour of the index palette.</summary>
        Public Shared Function FromRgb(red As Byte, green As Byte, blue As Byte) As Color
            Dim best As Short = 1, bestD = Double.MaxValue
            For i As Short = 1 To 255
                Dim c = IndexRgb(i), d = (c(0) - red) ^ 2 + (c(1) - green) ^ 2 + (c(2) - blue) ^ 2
                If d < bestD Then best = i : bestD = d
            Next
            Return New Color(ColorMethod.ByColor, best)
        End Function
        ''' <summary>RGB of an index colour: 1-6 the six full hues, 7 white, 8-9 greys, 10-249 24 hues
        ''' 15 degrees apart in five shades each at full and half saturation, 250-255 greys.</summary>
        Private Shared Function IndexRgb(i As Integer) As Double()
            If i >= 250 OrElse i = 7 Then Dim g = If(i = 7, 255, 51 + (i - 250) * 40.8) : Return {g, g, g}
            If i = 8 OrElse i = 9 Then Dim g = If(i = 8, 128.0, 192.0) : Return {g, g, g}
            Dim hue = (i - 1) * 60.0, v = 255.0, s = 1.0
            If i >= 10 Then
                Dim k = (i - 10) Mod 10
                hue = ((i - 10) \ 10) * 15.0 : v = {255.0, 204, 153, 127, 76}(k \ 2) : s = If(k Mod 2 = 0, 1.0, 0.5)
            End If
            Dim f = hue / 60, c = v * s, x = c * (1 - Math.Abs(f Mod 2 - 1)), m = v - c
            Dim rgb = {({c, x, 0.0}), ({x, c, 0.0}), ({0.0, c, x}), ({0.0, x, c}), ({x, 0.0, c}), ({c, 0.0, x})}(CInt(Math.Floor(f)) Mod 6)
            Return rgb.Select(Function(t) t + m).ToArray()
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.GraphicsInterface

    Public Class Drawable
        Inherits RXObject
    End Class

    Public Enum TransientDrawingMode
        DirectShortTerm = 0
        Highlight = 1
        DirectTopmost = 2
        Main = 3
        Contrast = 4
    End Enum

    ''' <summary>Keeps the temporary graphics shown over the drawing; they never enter the database.</summary>
    Public Class TransientManager
        Public Shared ReadOnly Property CurrentTransientManager As New TransientManager()
        Public ReadOnly Property Transients As New List(Of Drawable)
        Public Function AddTransient(d As Drawable, mode As TransientDrawingMode, subDrawingMode As Integer, viewportNumbers As IntegerCollection) As Boolean
            Transients.Add(d)
            Return True
        End Function
        Public Function EraseTransient(d As Drawable, viewportNumbers As IntegerCollection) As Boolean
            Return Transients.Remove(d)
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Windows

    ''' <summary>A dockable palette window: a WinForms form holding one tab per added control.</summary>
    Public Class PaletteSet
        Private ReadOnly form As New Form()
        Private ReadOnly tabs As New TabControl() With {.Dock = DockStyle.Fill}
        Public Sub New(name As String)
            form.Text = name
            form.Controls.Add(tabs)
            form.Size = New Drawing.Size(420, 600)
            ' As the host's palette, the close box only hides it.
            AddHandler form.FormClosing, Sub(s, e)
                                             If e.CloseReason <> CloseReason.UserClosing Then Return
                                             e.Cancel = True
                                             form.Hide()
                                         End Sub
        End Sub
        Public Sub Add(name As String, control As Control)
            Dim page As New TabPage(name)
            control.Dock = DockStyle.Fill
            page.Controls.Add(control)
            tabs.TabPages.Add(page)
        End Sub
        Public Property Visible As Boolean
            Get
                Return form.Visible
            End Get
            Set(value As Boolean)
                form.Visible = value
            End Set
        End Property
        Public Property Size As Drawing.Size
            Get
                Return form.Size
            End Get
            Set(value As Drawing.Size)
                form.Size = value
            End Set
        End Property
    End Class

End Namespace
