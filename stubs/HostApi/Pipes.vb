' Stand-in of the civil add-on's pipe networks (Autodesk.Civil.DatabaseServices): networks, their
' parts lists with part families and sizes, pipes and structures that connect, their labels, and
' the drawing's styles. Everything lives in the drawing like any other object.
'
' Elevations: a structure's Position.Z is its rim; a pipe's StartPoint/EndPoint lie on its centre
' line, so its outer bottom at an end is Z - OuterDiameterOrWidth / 2 (inner diameter plus two walls).
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Namespace Autodesk.Civil.ApplicationServices

    Partial Public Class CivilDocument
        Public Function GetPipeNetworkIds() As ObjectIdCollection
            Return New ObjectIdCollection(Db.IdsOf(Of Network)())
        End Function
        Public ReadOnly Property Styles As StylesRoot
            Get
                Return New StylesRoot(Db)
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.Civil.DatabaseServices

    Public Enum ConnectorPositionType
        Start = 0
        [End] = 1
    End Enum

    ''' <summary>A pipe network. Its parts are the pipes and structures whose NetworkId field is this
    ''' network; new parts take their family and size from PartsListId's parts list.</summary>
    Partial Public Class Network
        Public ReadOnly Property PartsListId As ObjectId
            Get
                Return IdField("PartsListId")
            End Get
        End Property
        Private Function PartIds(Of T As Part)() As ObjectIdCollection
            Return New ObjectIdCollection(Db.IdsOf(Of T)().Where(Function(i) CType(i.Open(False), Part).IdField("NetworkId") = ObjectId))
        End Function
        Public Function GetPipeIds() As ObjectIdCollection
            Return PartIds(Of Pipe)()
        End Function
        Public Function GetStructureIds() As ObjectIdCollection
            Return PartIds(Of [Structure])()
        End Function

        ''' <summary>A structure of the family and size (which must belong to it), its rim at location,
        ''' rotated by rotation (radians), named "Structure - (n)".</summary>
        Public Sub AddStructure(partFamilyId As ObjectId, partSizeId As ObjectId, location As Point3d, rotation As Double, ByRef newStructureId As ObjectId, applyRules As Boolean)
            Dim s As New [Structure]()
            newStructureId = AddPart(s, "Structure", partFamilyId, partSizeId)
            s.Position = location
            s.Rotation = rotation
        End Sub
        ''' <summary>A pipe of the family and size along line, connected to nothing, named "Pipe - (n)".</summary>
        Public Sub AddLinePipe(partFamilyId As ObjectId, partSizeId As ObjectId, line As LineSegment3d, ByRef newPipeId As ObjectId, applyRules As Boolean)
            Dim p As New Pipe()
            newPipeId = AddPart(p, "Pipe", partFamilyId, partSizeId)
            p.StartPoint = line.StartPoint
            p.EndPoint = line.EndPoint
        End Sub
        Private Function AddPart(p As Part, prefix As String, familyId As ObjectId, sizeId As ObjectId) As ObjectId
            p.SwapPartFamilyAndSize(familyId, sizeId)
            Dim names = PartIds(Of Part)().Select(Function(i) CType(i.Open(False), Part).Name).ToList()
            Dim n = 1
            While names.Contains(prefix & " - (" & n & ")")
                n += 1
            End While
            p.Name = prefix & " - (" & n & ")"
            p.SetField("NetworkId", ObjectId)
            Return CType(Db.CurrentSpaceId.Open(False), BlockTableRecord).AppendEntity(p)
        End Function

        ''' <summary>Erasing the network erases its pipes and structures.</summary>
        Public Overrides Sub [Erase](value As Boolean)
            If value Then
                For Each pid In GetPipeIds().Concat(GetStructureIds())
                    pid.Open(False).Erase()
                Next
            End If
            MyBase.Erase(value)
        End Sub
    End Class

    ''' <summary>A network part: its family and size (fields PartFamilyId, PartSizeId; the size's
    ''' numeric fields are its dimensions, copied onto the part), reference surface and alignment.</summary>
    Partial Public Class Part
        ''' <summary>Takes the family and size and the size's dimensions. Throws ArgumentException when
        ''' the size is not one of the family's or the family is of the other domain.</summary>
        Public Sub SwapPartFamilyAndSize(newPartFamilyId As ObjectId, newPartSizeId As ObjectId)
            Dim fam = TryCast(newPartFamilyId.Open(False), PartFamily)
            Dim size = TryCast(newPartSizeId.Open(False), PartSize)
            If fam Is Nothing OrElse size Is Nothing OrElse size.OwnerId <> newPartFamilyId Then Throw New ArgumentException("The part size is not a size of the part family.")
            If fam.Domain <> If(TypeOf Me Is Pipe, DomainType.Pipe, DomainType.Structure) Then Throw New ArgumentException("The part family " & fam.Name & " is of another domain.")
            For Each kv In size.Fields.ToList()
                If TypeOf kv.Value Is Double OrElse TypeOf kv.Value Is Integer Then SetField(kv.Key, kv.Value)
            Next
            SetField("PartFamilyId", newPartFamilyId)
            SetField("PartSizeId", newPartSizeId)
        End Sub
        ''' <summary>The name of the part's size; throws when it has none.</summary>
        Public ReadOnly Property PartSizeName As String
            Get
                Return CType(IdField("PartSizeId").Open(False), PartSize).Name
            End Get
        End Property
        ''' <summary>The name of the part's family; throws when it has none.</summary>
        Public ReadOnly Property PartSubType As String
            Get
                Return CType(IdField("PartFamilyId").Open(False), PartFamily).Name
            End Get
        End Property

        ''' <summary>Null or a surface; anything else throws ArgumentException.</summary>
        Public Property RefSurfaceId As ObjectId
            Get
                Return IdField("RefSurfaceId")
            End Get
            Set(value As ObjectId)
                If Not value.IsNull AndAlso Not TypeOf value.Open(False) Is Surface Then Throw New ArgumentException("Not a surface.")
                SetField("RefSurfaceId", value)
            End Set
        End Property
        ''' <summary>Null or an alignment; anything else throws ArgumentException.</summary>
        Public Property RefAlignmentId As ObjectId
            Get
                Return IdField("RefAlignmentId")
            End Get
            Set(value As ObjectId)
                If Not value.IsNull AndAlso Not TypeOf value.Open(False) Is Alignment Then Throw New ArgumentException("Not an alignment.")
                SetField("RefAlignmentId", value)
            End Set
        End Property
        ''' <summary>The reference surface's name; empty without one.</summary>
        Public ReadOnly Property RefSurfaceName As String
            Get
                Return RefName(RefSurfaceId)
            End Get
        End Property
        Public ReadOnly Property RefAlignmentName As String
            Get
                Return RefName(RefAlignmentId)
            End Get
        End Property
        Private Shared Function RefName(id As ObjectId) As String
            Return If(id.IsValid AndAlso Not id.IsErased, CType(id.Open(False), Entity).Name, "")
        End Function

        ''' <summary>The labels whose FeatureId field is this part.</summary>
        Friend Function LabelIds() As ObjectIdCollection
            Return New ObjectIdCollection(Db.IdsOf(Of AutoCAD.ApplicationServices.Core.Label)().Where(Function(i) i.Open(False).IdField("FeatureId") = ObjectId))
        End Function
        ''' <summary>Erasing a part erases its labels.</summary>
        Public Overrides Sub [Erase](value As Boolean)
            If value Then
                For Each lid In LabelIds()
                    lid.Open(False).Erase()
                Next
            End If
            MyBase.Erase(value)
        End Sub
    End Class

    Partial Public Class Pipe
        Public ReadOnly Property WallThickness As Double
            Get
                Return GetField("WallThickness", 0.0)
            End Get
        End Property
        ''' <summary>The inner diameter plus two walls.</summary>
        Public ReadOnly Property OuterDiameterOrWidth As Double
            Get
                Return InnerDiameterOrWidth + 2 * WallThickness
            End Get
        End Property
        ''' <summary>Rise over run from start to end: (end Z - start Z) / plan length; 0 when the plan
        ''' length is 0.</summary>
        Public ReadOnly Property Slope As Double
            Get
                Dim a = StartPoint, b = EndPoint
                Dim l = Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
                Return If(l = 0, 0.0, (b.Z - a.Z) / l)
            End Get
        End Property
        ''' <summary>The structure at the start (field StartStructureId); Null when none or erased.</summary>
        Public ReadOnly Property StartStructureId As ObjectId
            Get
                Return LiveId("StartStructureId")
            End Get
        End Property
        Public ReadOnly Property EndStructureId As ObjectId
            Get
                Return LiveId("EndStructureId")
            End Get
        End Property
        Private Function LiveId(name As String) As ObjectId
            Dim id = IdField(name)
            Return If(id.IsValid AndAlso Not id.IsErased, id, ObjectId.Null)
        End Function
        ''' <summary>Makes the structure the pipe's start or end structure; the pipe does not move.
        ''' Throws ArgumentException when the id is not a structure.</summary>
        Public Sub ConnectToStructure(position As ConnectorPositionType, structureId As ObjectId, applyRules As Boolean)
            If Not TypeOf structureId.Open(False) Is [Structure] Then Throw New ArgumentException("Not a structure.")
            SetField(If(position = ConnectorPositionType.Start, "StartStructureId", "EndStructureId"), structureId)
        End Sub
        Public Function GetPipeLabelIds() As ObjectIdCollection
            Return LabelIds()
        End Function
    End Class

    Partial Public Class [Structure]
        ''' <summary>The rim point (Position).</summary>
        Public ReadOnly Property StartPoint As Point3d
            Get
                Return Position
            End Get
        End Property
        ''' <summary>In radians.</summary>
        Public Property Rotation As Double
            Get
                Return GetField("Rotation", 0.0)
            End Get
            Set(value As Double)
                SetField("Rotation", value)
            End Set
        End Property
        ''' <summary>How far the structure's bottom lies below its lowest pipe bottom.</summary>
        Public Property SumpDepth As Double
            Get
                Return GetField("SumpDepth", 0.0)
            End Get
            Set(value As Double)
                SetField("SumpDepth", value)
            End Set
        End Property
        Public ReadOnly Property DiameterOrWidth As Double
            Get
                Return GetField("DiameterOrWidth", 0.0)
            End Get
        End Property
        Public ReadOnly Property InnerDiameterOrWidth As Double
            Get
                Return GetField("InnerDiameterOrWidth", 0.0)
            End Get
        End Property
        ''' <summary>The size's catalogue description (its PartDescription field); throws without a size.</summary>
        Public ReadOnly Property PartDescription As String
            Get
                Return IdField("PartSizeId").Open(False).GetField("PartDescription", "")
            End Get
        End Property
        ''' <summary>The plot style (Null: by layer).</summary>
        Public ReadOnly Property PlotStyleNameId As ObjectId
            Get
                Return IdField("PlotStyleNameId")
            End Get
        End Property

        ''' <summary>The pipes whose start or end structure is this one, in handle order.</summary>
        Private Function ConnectedPipes() As List(Of Pipe)
            If Db Is Nothing Then Return New List(Of Pipe)
            Return Db.IdsOf(Of Pipe)().Select(Function(i) CType(i.Open(False), Pipe)).Where(Function(p) p.StartStructureId = ObjectId OrElse p.EndStructureId = ObjectId).ToList()
        End Function
        Public ReadOnly Property ConnectedPipesCount As Integer
            Get
                Return ConnectedPipes().Count
            End Get
        End Property
        ''' <summary>The id of connected pipe i; throws ArgumentOutOfRangeException past the count.</summary>
        Public ReadOnly Property ConnectedPipe(index As Integer) As ObjectId
            Get
                Return ConnectedPipes()(index).ObjectId
            End Get
        End Property
        Public ReadOnly Property PipeWallThickness(index As Integer) As Double
            Get
                Return ConnectedPipes()(index).WallThickness
            End Get
        End Property
        ''' <summary>The lowest outer bottom of the connected pipes' ends at this structure.</summary>
        Private Function LowestPipeBottom() As Double?
            Dim low As Double? = Nothing
            For Each p In ConnectedPipes()
                Dim r = p.OuterDiameterOrWidth / 2
                If p.StartStructureId = ObjectId Then low = Math.Min(If(low, Double.MaxValue), p.StartPoint.Z - r)
                If p.EndStructureId = ObjectId Then low = Math.Min(If(low, Double.MaxValue), p.EndPoint.Z - r)
            Next
            Return low
        End Function
        ''' <summary>Rim (Position.Z) minus the lowest outer pipe bottom at this structure; throws
        ''' (NotApplicable) when no pipe is connected.</summary>
        Public ReadOnly Property PipeLowestBottomDepth As Double
            Get
                Dim low = LowestPipeBottom()
                If Not low.HasValue Then Throw New AutoCAD.Runtime.Exception(AutoCAD.Runtime.ErrorStatus.NotApplicable, "No pipe is connected to the structure.")
                Return Position.Z - low.Value
            End Get
        End Property
        ''' <summary>The structure's bottom: SumpDepth below the lowest pipe bottom (below the rim without pipes).</summary>
        Private Function SumpElevation() As Double
            Return If(LowestPipeBottom(), Position.Z) - SumpDepth
        End Function
        ''' <summary>Rim minus the reference surface's elevation at the structure; throws without a
        ''' reference surface (NullObjectId) or off it (SurfaceException).</summary>
        Public ReadOnly Property SurfaceAdjustmentValue As Double
            Get
                If RefSurfaceId.IsNull Then Throw New AutoCAD.Runtime.Exception(AutoCAD.Runtime.ErrorStatus.NullObjectId, "The structure has no reference surface.")
                Return Position.Z - CType(RefSurfaceId.Open(False), Surface).FindElevationAtXY(Position.X, Position.Y)
            End Get
        End Property
        Public Function GetLabelIds() As ObjectIdCollection
            Return LabelIds()
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core

    ''' <summary>A civil label of a network part (its FeatureId field) at StartPoint. It stands in a
    ''' namespace that only the labels tab imports: the files that import the civil namespaces also
    ''' name WinForms' Label.</summary>
    Public Class Label
        Inherits Civil.DatabaseServices.Entity
        Public ReadOnly Property StartPoint As Point3d
            Get
                Return GetField("StartPoint", Point3d.Origin)
            End Get
        End Property
        Protected Friend Overrides Function ShapePoints() As IEnumerable(Of Point3d)
            Return {StartPoint}
        End Function
    End Class

End Namespace

Namespace Autodesk.Civil.DatabaseServices.Styles

    ''' <summary>A parts list; its families are the PartFamily objects it owns.</summary>
    Partial Public Class PartsList
        Public Function GetPartFamilyIdsByDomain(domain As DomainType) As ObjectIdCollection
            Return New ObjectIdCollection(Db.IdsOf(Of PartFamily)().Where(Function(i) i.Open(False).OwnerId = ObjectId AndAlso CType(i.Open(False), PartFamily).Domain = domain))
        End Function
    End Class

    ''' <summary>A family of parts of one domain (field Domain: 1 pipe, 2 structure); its sizes are
    ''' the PartSize objects it owns, in handle order.</summary>
    Partial Public Class PartFamily
        Public ReadOnly Property Name As String
            Get
                Return GetField("Name", "")
            End Get
        End Property
        Friend ReadOnly Property Domain As DomainType
            Get
                Return CType(GetField("Domain", 0), DomainType)
            End Get
        End Property
        Private Function SizeIds() As List(Of ObjectId)
            Return Db.IdsOf(Of PartSize)().Where(Function(i) i.Open(False).OwnerId = ObjectId).ToList()
        End Function
        Public ReadOnly Property PartSizeCount As Integer
            Get
                Return SizeIds().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return SizeIds()(index)
            End Get
        End Property
    End Class

    ''' <summary>A size of a family (its owner): Name, PartDescription and numeric dimension fields
    ''' (InnerDiameterOrWidth, WallThickness; DiameterOrWidth for structures) that parts take.</summary>
    Partial Public Class PartSize
        Public ReadOnly Property Name As String
            Get
                Return GetField("Name", "")
            End Get
        End Property
    End Class

    Partial Public Class ProfileStyle
        Inherits StyleBase
    End Class

    Partial Public Class ProfileLabelSetStyle
        Inherits StyleBase
    End Class

    ''' <summary>The drawing's styles of one kind, in handle order: ids by index or by name.</summary>
    Public Class StyleCollection(Of T As StyleBase)
        Implements IEnumerable
        Private ReadOnly db As Database
        Friend Sub New(db As Database)
            Me.db = db
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return db.IdsOf(Of T)().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return db.IdsOf(Of T)()(index)
            End Get
        End Property
        ''' <summary>Throws ArgumentException when no style has the name.</summary>
        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim id = db.IdsOf(Of T)().FirstOrDefault(Function(i) CType(i.Open(False), StyleBase).Name = name)
                If id.IsNull Then Throw New ArgumentException("No style named " & name)
                Return id
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return db.IdsOf(Of T)().GetEnumerator()
        End Function
    End Class

    Public Class LabelSetStylesRoot
        Private ReadOnly db As Database
        Friend Sub New(db As Database)
            Me.db = db
        End Sub
        Public ReadOnly Property ProfileLabelSetStyles As StyleCollection(Of ProfileLabelSetStyle)
            Get
                Return New StyleCollection(Of ProfileLabelSetStyle)(db)
            End Get
        End Property
    End Class

    ''' <summary>The drawing's style collections.</summary>
    Public Class StylesRoot
        Private ReadOnly db As Database
        Friend Sub New(db As Database)
            Me.db = db
        End Sub
        Public ReadOnly Property PipeStyles As StyleCollection(Of PipeStyle)
            Get
                Return New StyleCollection(Of PipeStyle)(db)
            End Get
        End Property
        Public ReadOnly Property StructureStyles As StyleCollection(Of StructureStyle)
            Get
                Return New StyleCollection(Of StructureStyle)(db)
            End Get
        End Property
        Public ReadOnly Property ProfileStyles As StyleCollection(Of ProfileStyle)
            Get
                Return New StyleCollection(Of ProfileStyle)(db)
            End Get
        End Property
        Public ReadOnly Property LabelSetStyles As LabelSetStylesRoot
            Get
                Return New LabelSetStylesRoot(db)
            End Get
        End Property
    End Class

End Namespace
