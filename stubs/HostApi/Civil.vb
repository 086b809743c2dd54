' Stand-in of the civil add-on's API (Autodesk.Civil.*): the civil document of the drawing, COGO
' points and point groups, and network parts. Objects live in the drawing like any other.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

Namespace Autodesk.Civil.ApplicationServices

    ''' <summary>The civil view of the active drawing.</summary>
    Public Class CivilApplication
        Public Shared ReadOnly Property ActiveDocument As CivilDocument
            Get
                Dim d = AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Return If(d Is Nothing, Nothing, New CivilDocument(d.Database))
            End Get
        End Property
    End Class

    Partial Public Class CivilDocument
        Friend ReadOnly Db As Database
        Friend Sub New(db As Database)
            Me.Db = db
        End Sub
        Public ReadOnly Property CogoPoints As CogoPointCollection
            Get
                Return New CogoPointCollection(Db)
            End Get
        End Property
        Public ReadOnly Property PointGroups As PointGroupCollection
            Get
                Return New PointGroupCollection(Db)
            End Get
        End Property
        Public Function GetAllPointIds() As ObjectIdCollection
            Return New ObjectIdCollection(Db.IdsOf(Of CogoPoint)())
        End Function
    End Class

End Namespace

Namespace Autodesk.Civil.DatabaseServices

    ''' <summary>The drawing's COGO points; a new point is numbered one past the highest.</summary>
    Public Class CogoPointCollection
        Implements IEnumerable
        Private ReadOnly db As Database
        Friend Sub New(db As Database)
            Me.db = db
        End Sub
        Private Function Points() As IEnumerable(Of CogoPoint)
            Return db.IdsOf(Of CogoPoint)().Select(Function(i) CType(i.Open(False), CogoPoint))
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Points().Count()
            End Get
        End Property
        Public Function Add(location As Point3d, useNextPointNumberSetting As Boolean) As ObjectId
            ' useNextPointNumberSetting is ignored in this stub. The number is always one past the
            ' highest existing one, so 1 in an empty drawing and 8 after points 3 and 7. Civil 3D
            ' uses the drawing's next-point-number setting when the flag is true.
            Dim n = Points().Select(Function(p) p.PointNumber).DefaultIfEmpty(0UI).Max() + 1UI
            Dim pt As New CogoPoint()
            CType(db.CurrentSpaceId.Open(False), BlockTableRecord).AppendEntity(pt)
            pt.Location = location
            pt.SetField("PointNumber", n)
            Return pt.ObjectId
        End Function
        Public Function Add(location As Point3d, description As String, useNextPointNumberSetting As Boolean) As ObjectId
            Dim id = Add(location, useNextPointNumberSetting)
            CType(id.Open(False), CogoPoint).RawDescription = description
            Return id
        End Function
        Public Function GetPointByPointNumber(number As UInteger) As ObjectId
            Dim p = Points().FirstOrDefault(Function(x) x.PointNumber = number)
            If p Is Nothing Then Throw New ArgumentException("Point number " & number & " does not exist.")
            Return p.ObjectId
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return db.IdsOf(Of CogoPoint)().GetEnumerator()
        End Function
    End Class

    <DxfName("AECC_COGO_POINT")>
    Partial Public Class CogoPoint
        Inherits Entity
        Public ReadOnly Property PointNumber As UInteger
            Get
                Return GetField("PointNumber", 0UI)
            End Get
        End Property
        Public Property PointName As String
            Get
                Return GetField("PointName", "")
            End Get
            Set(value As String)
                SetField("PointName", value)
            End Set
        End Property
        Public Property RawDescription As String
            Get
                Return GetField("RawDescription", "")
            End Get
            Set(value As String)
                SetField("RawDescription", value)
            End Set
        End Property
        Public Property Location As Point3d
            Get
                Return GetField("Location", Point3d.Origin)
            End Get
            Set(value As Point3d)
                SetField("Location", value)
            End Set
        End Property
        Public Property Easting As Double
            Get
                Return Location.X
            End Get
            Set(value As Double)
                Location = New Point3d(value, Location.Y, Location.Z)
            End Set
        End Property
        Public Property Northing As Double
            Get
                Return Location.Y
            End Get
            Set(value As Double)
                Location = New Point3d(Location.X, value, Location.Z)
            End Set
        End Property
        Public Property Elevation As Double
            Get
                Return Location.Z
            End Get
            Set(value As Double)
                Location = New Point3d(Location.X, Location.Y, value)
            End Set
        End Property
        ''' <summary>Geographic coordinates need the drawing's coordinate system, which a stand-in drawing never has.</summary>
        Public ReadOnly Property Latitude As Double
            Get
                Throw New InvalidOperationException("The drawing has no coordinate system.")
            End Get
        End Property
        Public ReadOnly Property Longitude As Double
            Get
                Throw New InvalidOperationException("The drawing has no coordinate system.")
            End Get
        End Property
        Protected Friend Overrides Function ShapePoints() As IEnumerable(Of Point3d)
            Return {Location}
        End Function
    End Class

    Public Class PointGroupCollection
        Implements IEnumerable
        Private ReadOnly db As Database
        Friend Sub New(db As Database)
            Me.db = db
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return db.IdsOf(Of PointGroup)().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return db.IdsOf(Of PointGroup)()(index)
            End Get
        End Property
        Public Function Add(name As String) As ObjectId
            Return db.Add(New PointGroup() With {.Name = name}, ObjectId.Null)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return db.IdsOf(Of PointGroup)().GetEnumerator()
        End Function
    End Class

    ''' <summary>Point numbers by list: "3, 7, 10-12".</summary>
    Public Class StandardPointGroupQuery
        ''' <summary>
        ''' Only IncludeNumbers exists in this stub, so a group selects by number alone; Civil 3D's
        ''' query also has exclude lists and description, name and elevation criteria.
        ''' </summary>
        Public Property IncludeNumbers As String = ""
    End Class

    ''' <summary>A named group of COGO points, chosen by its number query.</summary>
    Partial Public Class PointGroup
        Inherits DBObject
        Public Property Name As String
            Get
                Return GetField("Name", "")
            End Get
            Set(value As String)
                SetField("Name", value)
            End Set
        End Property
        Public Sub SetQuery(query As StandardPointGroupQuery)
            SetField("IncludeNumbers", query.IncludeNumbers)
        End Sub
        ''' <summary>The numbers of the drawing's points that the query includes, ascending.</summary>
        Public Function GetPointNumbers() As UInteger()
            Dim wanted As New HashSet(Of UInteger)
            For Each part In GetField("IncludeNumbers", "").Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim r = part.Trim().Split("-"c)
                Dim a = UInteger.Parse(r(0).Trim()), b = If(r.Length > 1, UInteger.Parse(r(1).Trim()), a)
                For n = a To b
                    wanted.Add(n)
                Next
            Next
            Return Db.IdsOf(Of CogoPoint)().Select(Function(i) CType(i.Open(False), CogoPoint).PointNumber).Where(Function(n) wanted.Contains(n)).OrderBy(Function(n) n).ToArray()
        End Function
    End Class

    ''' <summary>A civil object: its name, description and style.</summary>
    Partial Public Class Entity
        Inherits Aec.DatabaseServices.Entity
        Public Property Name As String
            Get
                Return GetField("Name", "")
            End Get
            Set(value As String)
                SetField("Name", value)
            End Set
        End Property
        Public Property Description As String
            Get
                Return GetField("Description", "")
            End Get
            Set(value As String)
                SetField("Description", value)
            End Set
        End Property
        Public Property StyleId As ObjectId
            Get
                Return IdField("StyleId")
            End Get
            Set(value As ObjectId)
                SetField("StyleId", value)
            End Set
        End Property
        ''' <summary>The name of the style at StyleId; empty without one.</summary>
        Public Property StyleName As String
            Get
                If StyleId.IsNull Then Return ""
                Return CType(StyleId.Open(False), Styles.StyleBase).Name
            End Get
            Set(value As String)
                Dim st = Db.IdsOf(Of Styles.StyleBase)().FirstOrDefault(Function(i) CType(i.Open(False), Styles.StyleBase).Name = value)
                If st.IsNull Then Throw New ArgumentException("No style named " & value)
                StyleId = st
            End Set
        End Property
    End Class

    ''' <summary>A part of a pipe network.</summary>
    Partial Public Class Part
        Inherits Entity
    End Class

    <DxfName("AECC_PIPE")>
    Partial Public Class Pipe
        Inherits Part
        Public Property StartPoint As Point3d
            Get
                Return GetField("StartPoint", Point3d.Origin)
            End Get
            Set(value As Point3d)
                SetField("StartPoint", value)
            End Set
        End Property
        Public Property EndPoint As Point3d
            Get
                Return GetField("EndPoint", Point3d.Origin)
            End Get
            Set(value As Point3d)
                SetField("EndPoint", value)
            End Set
        End Property
        Public ReadOnly Property InnerDiameterOrWidth As Double
            Get
                Return GetField("InnerDiameterOrWidth", 0.0)
            End Get
        End Property
        ''' <summary>The box of the outer cylinder: along each axis the ends widen by
        ''' r * sqrt(1 - d²), d the pipe direction's share of that axis.</summary>
        Protected Friend Overrides Function ShapePoints() As IEnumerable(Of Point3d)
            Dim a = StartPoint, b = EndPoint, r = OuterDiameterOrWidth / 2, v = b - a
            Dim d = If(v.Length > 0, v / v.Length, New Vector3d(0, 0, 0))
            Dim w = New Vector3d(r * Math.Sqrt(Math.Max(0, 1 - d.X * d.X)), r * Math.Sqrt(Math.Max(0, 1 - d.Y * d.Y)), r * Math.Sqrt(Math.Max(0, 1 - d.Z * d.Z)))
            Return {a - w, a + w, b - w, b + w}
        End Function
    End Class

    ''' <summary>A structure (manhole, inlet) of a pipe network, its rim at Position.</summary>
    <DxfName("AECC_STRUCTURE")>
    Partial Public Class [Structure]
        Inherits Part
        ''' <summary>Moving the structure in plan moves the connected pipes' ends with it.</summary>
        Public Property Position As Point3d
            Get
                Return GetField("Position", Point3d.Origin)
            End Get
            Set(value As Point3d)
                Dim d As New Vector3d(value.X - Position.X, value.Y - Position.Y, 0)
                SetField("Position", value)
                If d.Length = 0 Then Return
                For Each p In ConnectedPipes()
                    If p.StartStructureId = ObjectId Then p.StartPoint += d
                    If p.EndStructureId = ObjectId Then p.EndPoint += d
                Next
            End Set
        End Property
        Public Property Location As Point3d
            Get
                Return Position
            End Get
            Set(value As Point3d)
                Position = value
            End Set
        End Property
        ''' <summary>The body: DiameterOrWidth across, from the bottom (SumpElevation) to the rim.</summary>
        Protected Friend Overrides Function ShapePoints() As IEnumerable(Of Point3d)
            Dim p = Position, r = DiameterOrWidth / 2
            Return {New Point3d(p.X - r, p.Y - r, SumpElevation()), New Point3d(p.X + r, p.Y + r, p.Z)}
        End Function
    End Class

End Namespace

Namespace Autodesk.Civil.DatabaseServices.Styles

    ''' <summary>A named style in the drawing.</summary>
    Partial Public Class StyleBase
        Inherits DBObject
        Public Property Name As String
            Get
                Return GetField("Name", "")
            End Get
            Set(value As String)
                SetField("Name", value)
            End Set
        End Property
    End Class

End Namespace
