' Stand-in of the CAD host's API: the classes CData names, with their place in the class tree.
' Their members stand in the files of their domain (Civil.vb, Pipes.vb, Alignments.vb, Surfaces.vb, Curves.vb).
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Namespace Autodesk.Civil
    Public Class PointNotOnEntityException
        Inherits System.Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
Namespace Autodesk.Aec.DatabaseServices
    Partial Public Class Entity
        Inherits AutoCAD.DatabaseServices.Entity
    End Class
End Namespace
Namespace Autodesk.Aec.ApplicationServices
    Friend Class Placeholder
    End Class
End Namespace
Namespace Autodesk.Civil.DatabaseServices
    Public Enum DomainType
        Pipe = 1
        [Structure] = 2
    End Enum
    Partial Public Class Feature
        Inherits Entity
    End Class
    Partial Public Class Alignment
        Inherits Feature
    End Class
    Partial Public Class AlignmentEntity
    End Class
    Partial Public Class AlignmentLine
        Inherits AlignmentEntity
    End Class
    Partial Public Class AlignmentCurve
        Inherits AlignmentEntity
    End Class
    Partial Public Class AlignmentArc
        Inherits AlignmentCurve
    End Class
    Partial Public Class AlignmentSpiral
        Inherits AlignmentCurve
    End Class
    Partial Public Class Profile
        Inherits Feature
    End Class
    Partial Public Class ProfileView
        Inherits Feature
    End Class
    Partial Public Class ProfileViewPart
        Inherits Entity
    End Class
    Partial Public Class Network
        Inherits Entity
    End Class
    Partial Public Class Corridor
        Inherits Feature
    End Class
    Partial Public Class Baseline
    End Class
    Partial Public Class BaselineRegion
    End Class
End Namespace
Namespace Autodesk.Civil.DatabaseServices.Styles
    Partial Public Class PipeStyle
        Inherits StyleBase
    End Class
    Partial Public Class StructureStyle
        Inherits StyleBase
    End Class
    Partial Public Class PartsList
        Inherits DBObject
    End Class
    Partial Public Class PartFamily
        Inherits DBObject
    End Class
    Partial Public Class PartSize
        Inherits DBObject
    End Class
End Namespace
Namespace Autodesk.AutoCAD.DatabaseServices
    Partial Public Class Polyline
        Inherits Curve
    End Class
    Partial Public Class Polyline3d
        Inherits Curve
    End Class
    Partial Public Class PolylineVertex3d
        Inherits Entity
    End Class
    Partial Public Class Region
        Inherits Entity
    End Class
    Partial Public Class BlockReference
        Inherits Entity
    End Class
    Partial Public Class Dimension
        Inherits Entity
    End Class
    Partial Public Class AlignedDimension
        Inherits Dimension
    End Class
    ''' <summary>
    ''' In this stub this is a plain List(Of DBObject) with no Dispose, while the host's
    ''' DBObjectCollection is a disposable wrapper class rather than a generic list.
    ''' </summary>
    Public Class DBObjectCollection
        Inherits List(Of DBObject)
    End Class
    Public Enum SubentityType
        Null = 0
        Face = 1
        Edge = 2
        Vertex = 3
    End Enum
    Public Structure SubentityId
        Public ReadOnly Type As SubentityType
        Public ReadOnly IndexPtr As IntPtr
        Public Sub New(type As SubentityType, index As IntPtr)
            Me.Type = type : IndexPtr = index
        End Sub
    End Structure
    Public Class FullSubentityPath
        Public ReadOnly Ids As ObjectId()
        Public ReadOnly SubentId As SubentityId
        Public Sub New(ids As ObjectId(), subent As SubentityId)
            Me.Ids = ids : SubentId = subent
        End Sub
        Public Function GetObjectIds() As ObjectId()
            Return Ids
        End Function
    End Class
End Namespace
Namespace Autodesk.AutoCAD.DatabaseServices.Filters
    Friend Class Placeholder
    End Class
End Namespace
Namespace Autodesk.AutoCAD.Interop
    Friend Class Placeholder
    End Class
End Namespace
Namespace Autodesk.AutoCAD.Interop.Common
    Friend Class Placeholder
    End Class
End Namespace
Namespace Autodesk.AutoCAD.Internal
    Friend Class Placeholder
    End Class
End Namespace
Namespace Autodesk.AutoCAD.BoundaryRepresentation
    Friend Class Placeholder
    End Class
End Namespace
Namespace Autodesk.AutoCAD.PlottingServices
    Friend Class Placeholder
    End Class
End Namespace
Namespace Autodesk.AutoCAD.Geometry
    ''' <summary>
    ''' This stub keeps only the two end points, while the host's LineSegment3d is a full geometric
    ''' entity with length, direction, evaluation and intersection members.
    ''' </summary>
    Public Class LineSegment3d
        Public ReadOnly Property StartPoint As Point3d
        Public ReadOnly Property EndPoint As Point3d
        Public Sub New(p1 As Point3d, p2 As Point3d)
            StartPoint = p1 : EndPoint = p2
        End Sub
    End Class
End Namespace
