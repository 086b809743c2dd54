Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>The project's images (blank placeholders), from My Project/Resources.resx.</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("CData.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property FunctionHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FunctionHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property List_NumberedHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("List_NumberedHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RCDATA_32_PLINE() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RCDATA_32_PLINE", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RadialChartHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RadialChartHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Rename() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Rename", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [Right]() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Right", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Select_in_grid() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Select_in_grid", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SortHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SortHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _Select() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_Select", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property copy() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("copy", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_save() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_save", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property refresh_over() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("refresh_over", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property search_over() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("search_over", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property vyborka() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("vyborka", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Вверх() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Вверх", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Вниз() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Вниз", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Волшебство() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Волшебство", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
