' Stand-in of the CAD host's ribbon (Autodesk.Windows). Its images and orientation are WPF types,
' which do not run under Mono: these classes let CData's ribbon code compile and hold what it sets.
Imports System.Windows.Input
Imports System.Windows.Media

Namespace Autodesk.Windows

    Public Class RibbonItem
        Public Property Id As String
        Public Property Text As String
        Public Property ShowText As Boolean
        Public Property ShowImage As Boolean
        Public Property Size As RibbonItemSize
        Public Property Image As ImageSource
        Public Property LargeImage As ImageSource
        Public Property ToolTip As Object
    End Class

    Public Enum RibbonItemSize
        Standard = 0
        Large = 1
    End Enum

    Public Class RibbonButton
        Inherits RibbonItem
        Public Property CommandParameter As Object
        Public Property CommandHandler As ICommand
        Public Property Orientation As System.Windows.Controls.Orientation
    End Class

    Public Class RibbonRowBreak
        Inherits RibbonItem
    End Class

    Public Class RibbonSeparator
        Inherits RibbonItem
    End Class

    Public Class RibbonRowPanel
        Inherits RibbonItem
        Public ReadOnly Property Items As New List(Of RibbonItem)
    End Class

    Public Class RibbonToolTip
        Public Property Title As String
        Public Property Content As Object
    End Class

    Public Class RibbonPanelSource
        Public Property Title As String
        Public ReadOnly Property Items As New List(Of RibbonItem)
    End Class

    Public Class RibbonPanel
        Public Property Source As RibbonPanelSource
    End Class

    Public Class RibbonTab
        Public Property Title As String
        Public Property Id As String
        Public ReadOnly Property Panels As New List(Of RibbonPanel)
    End Class

    Public Class RibbonControl
        Public ReadOnly Property Tabs As New List(Of RibbonTab)
    End Class

    Public Class ComponentManager
        ''' <summary>
        ''' This stub hands out one ready, empty RibbonControl from the start, while the host's
        ''' ComponentManager.Ribbon stays null until its ribbon has been created.
        ''' </summary>
        Public Shared ReadOnly Property Ribbon As New RibbonControl()
    End Class

End Namespace
