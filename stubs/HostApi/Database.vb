' Stand-in of the CAD host's database API (Autodesk.AutoCAD.DatabaseServices): an in-memory
' drawing whose objects keep their state in named fields, so that transactions can undo them and
' the drawing file (DrawingFile.vb) can save and read them.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Public Structure Handle
        Public ReadOnly Value As Long
        Public Sub New(value As Long)
            Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return Value.ToString("X")
        End Function
    End Structure

    Public Class RXClass
        Public ReadOnly Property Name As String
        Public ReadOnly Property DxfName As String
        Friend Sub New(t As Type)
            Name = t.Name
            Dim a = CType(Attribute.GetCustomAttribute(t, GetType(DxfNameAttribute)), DxfNameAttribute)
            DxfName = If(a Is Nothing, t.Name.ToUpperInvariant(), a.Name)
        End Sub
    End Class

    ''' <summary>The DXF class name of a stand-in type (AECC_PIPE, LINE, ...).</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class DxfNameAttribute
        Inherits Attribute
        Public ReadOnly Name As String
        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Structure ObjectId
        Implements IComparable(Of ObjectId)
        Friend ReadOnly Db As Database
        Friend ReadOnly H As Long
        Friend Sub New(db As Database, h As Long)
            Me.Db = db : Me.H = h
        End Sub
        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return Db Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Db IsNot Nothing AndAlso Db.Find(H) IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return IsValid AndAlso Db.Find(H).IsErased
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return Db
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(H)
            End Get
        End Property
        Public ReadOnly Property ObjectClass As RXClass
            Get
                Return New RXClass(Open(True).GetType())
            End Get
        End Property
        Friend Function Open(openErased As Boolean) As DBObject
            Dim o = If(Db Is Nothing, Nothing, Db.Find(H))
            If o Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            If o.IsErased AndAlso Not openErased Then Throw New Runtime.Exception(ErrorStatus.WasErased)
            Return o
        End Function
        ''' <summary>
        ''' The mode is ignored and no open transaction is needed, so an object read here can still
        ''' be changed. In the host, writing to an object opened for read throws, and this call
        ''' needs an active top transaction.
        ''' </summary>
        Public Function GetObject(mode As OpenMode) As DBObject
            Return Open(False)
        End Function
        Public Function GetObject(mode As OpenMode, openErased As Boolean) As DBObject
            Return Open(openErased)
        End Function
        ''' <summary>
        ''' forceOpenOnLockedLayer is ignored because the stub has no locked layers. In the host,
        ''' opening an entity for write on a locked layer throws unless this flag is true.
        ''' </summary>
        Public Function GetObject(mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            Return Open(openErased)
        End Function
        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Db Is b.Db AndAlso a.H = b.H
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso Me = CType(obj, ObjectId)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return H.GetHashCode()
        End Function
        Public Function CompareTo(other As ObjectId) As Integer Implements IComparable(Of ObjectId).CompareTo
            Return H.CompareTo(other.H)
        End Function
        Public Overrides Function ToString() As String
            Return "(" & H & ")"
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits List(Of ObjectId)
        Public Sub New()
        End Sub
        Public Sub New(ids As IEnumerable(Of ObjectId))
            MyBase.New(ids)
        End Sub
    End Class

    Public Class IntegerCollection
        Inherits List(Of Integer)
    End Class

    ''' <summary>A database-resident object. Its state lives in Fields, which a transaction snapshots
    ''' before the first change and restores when it is disposed without Commit.</summary>
    Public Class DBObject
        Inherits GraphicsInterface.Drawable
        Implements IDisposable
        Friend Fields As New Dictionary(Of String, Object)
        Friend Db As Database
        Friend H As Long

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(Db Is Nothing, ObjectId.Null, New ObjectId(Db, H))
            End Get
        End Property
        Public ReadOnly Property Id As ObjectId
            Get
                Return ObjectId
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(H)
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return Db
            End Get
        End Property
        Public Property OwnerId As ObjectId
            Get
                Return GetField("$owner", ObjectId.Null)
            End Get
            Friend Set(value As ObjectId)
                SetField("$owner", value)
            End Set
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return GetField("$erased", False)
            End Get
        End Property
        Public Sub [Erase]()
            [Erase](True)
        End Sub
        Public Overridable Sub [Erase](value As Boolean)
            SetField("$erased", value)
        End Sub
        ''' <summary>
        ''' UpgradeOpen and DowngradeOpen do nothing here, since the stub never records how an
        ''' object was opened. In the host they switch an open object between read and write.
        ''' </summary>
        Public Sub UpgradeOpen()
        End Sub
        Public Sub DowngradeOpen()
        End Sub

        Protected Friend Function GetField(Of T)(name As String, Optional def As T = Nothing) As T
            Dim v As Object = Nothing
            If Not Fields.TryGetValue(name, v) OrElse v Is Nothing Then Return def
            If TypeOf v Is T Then Return DirectCast(v, T)
            Return DirectCast(Convert.ChangeType(v, GetType(T), Globalization.CultureInfo.InvariantCulture), T)
        End Function
        Protected Friend Sub SetField(name As String, value As Object)
            If Db IsNot Nothing Then Db.TransactionManager.Touch(Me)
            Fields(name) = value
        End Sub
        ''' <summary>A list field, read as a copy; write it back with SetField.</summary>
        Protected Friend Function GetList(Of T)(name As String) As List(Of T)
            Dim v As Object = Nothing
            If Not Fields.TryGetValue(name, v) OrElse v Is Nothing Then Return New List(Of T)
            Return CType(v, IEnumerable).Cast(Of Object)().Select(Function(o) If(TypeOf o Is T, DirectCast(o, T), DirectCast(Convert.ChangeType(o, GetType(T), Globalization.CultureInfo.InvariantCulture), T))).ToList()
        End Function
        Protected Friend Function IdField(name As String) As ObjectId
            Return GetField(name, ObjectId.Null)
        End Function

        ''' <summary>
        ''' Dispose does nothing in this stub. In the host it closes an object opened directly and
        ''' deletes one that was never added to a drawing.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class RXObject
    End Class

    Public Structure Extents3d
        Public Property MinPoint As Point3d
        Public Property MaxPoint As Point3d
        Public Sub New(min As Point3d, max As Point3d)
            MinPoint = min : MaxPoint = max
        End Sub
        Public Sub AddPoint(p As Point3d)
            MinPoint = New Point3d(Math.Min(MinPoint.X, p.X), Math.Min(MinPoint.Y, p.Y), Math.Min(MinPoint.Z, p.Z))
            MaxPoint = New Point3d(Math.Max(MaxPoint.X, p.X), Math.Max(MaxPoint.Y, p.Y), Math.Max(MaxPoint.Z, p.Z))
        End Sub
        Public Sub AddExtents(e As Extents3d)
            AddPoint(e.MinPoint) : AddPoint(e.MaxPoint)
        End Sub
        ''' <summary>Transforms the box's eight corners and keeps their bounds.</summary>
        Public Sub TransformBy(m As Matrix3d)
            Dim a = MinPoint, b = MaxPoint, first = True
            For Each x In {a.X, b.X}
                For Each y In {a.Y, b.Y}
                    For Each z In {a.Z, b.Z}
                        Dim p = New Point3d(x, y, z).TransformBy(m)
                        If first Then MinPoint = p : MaxPoint = p : first = False Else AddPoint(p)
                    Next
                Next
            Next
        End Sub
        Friend Shared Function Of_(pts As IEnumerable(Of Point3d)) As Extents3d?
            If Not pts.Any() Then Return Nothing
            Dim e As New Extents3d(pts.First(), pts.First())
            For Each p In pts
                e.AddPoint(p)
            Next
            Return e
        End Function
    End Structure

    ''' <summary>The drawing: its objects by handle, the root tables and the transaction manager.</summary>
    Public Class Database
        Implements IDisposable
        Friend ReadOnly Objects As New SortedDictionary(Of Long, DBObject)
        Friend NextHandle As Long = 1
        Public ReadOnly Property TransactionManager As TransactionManager
        Public Property Filename As String = ""
        Public Property BlockTableId As ObjectId
        Public Property LayerTableId As ObjectId
        Public Property DimStyleTableId As ObjectId
        Public Property NamedObjectsDictionaryId As ObjectId
        Public Property Clayer As ObjectId
        Public Property Dimstyle As ObjectId
        Public Property TileMode As Boolean = True

        Public Sub New()
            Me.New(True, True)
        End Sub
        ''' <summary>A new drawing with its block table (model and paper space), layer 0, the
        ''' Standard dimension style and the named objects dictionary.</summary>
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            TransactionManager = New TransactionManager(Me)
            If Not buildDefaultDrawing Then Return
            Dim bt As New BlockTable()
            BlockTableId = Add(bt, ObjectId.Null)
            bt.Add(New BlockTableRecord() With {.Name = BlockTableRecord.ModelSpace})
            bt.Add(New BlockTableRecord() With {.Name = BlockTableRecord.PaperSpace})
            Dim lt As New LayerTable()
            LayerTableId = Add(lt, ObjectId.Null)
            Clayer = lt.Add(New LayerTableRecord() With {.Name = "0"})
            Dim dt As New DimStyleTable()
            DimStyleTableId = Add(dt, ObjectId.Null)
            Dimstyle = dt.Add(New DimStyleTableRecord() With {.Name = "Standard"})
            NamedObjectsDictionaryId = Add(New DBDictionary(), ObjectId.Null)
        End Sub

        ''' <summary>Model space, the only space the stand-in draws in.</summary>
        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Return CType(BlockTableId.Open(False), BlockTable)(BlockTableRecord.ModelSpace)
            End Get
        End Property

        Friend Function Find(h As Long) As DBObject
            Dim o As DBObject = Nothing
            Objects.TryGetValue(h, o)
            Return o
        End Function

        ''' <summary>Gives the object a handle in this drawing, owned by owner.</summary>
        Friend Function Add(o As DBObject, owner As ObjectId, Optional h As Long = 0) As ObjectId
            If h = 0 Then h = NextHandle
            NextHandle = Math.Max(NextHandle, h + 1)
            o.Db = Me : o.H = h
            Objects(h) = o
            o.Fields("$owner") = owner
            TransactionManager.Created(o)
            Return o.ObjectId
        End Function

        Friend Sub Remove(o As DBObject)
            Objects.Remove(o.H)
            o.Db = Nothing
        End Sub

        ''' <summary>
        ''' createIfNotFound and identifier are ignored, so an unknown handle always throws
        ''' UnknownHandle. In the host, passing true makes an id for a handle the drawing does not
        ''' have yet.
        ''' </summary>
        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, identifier As Integer) As ObjectId
            If Find(objHandle.Value) Is Nothing Then Throw New Runtime.Exception(ErrorStatus.UnknownHandle)
            Return New ObjectId(Me, objHandle.Value)
        End Function

        ''' <summary>Every live object of type T, in handle order.</summary>
        Public Function IdsOf(Of T As DBObject)() As List(Of ObjectId)
            Return Objects.Values.Where(Function(o) TypeOf o Is T AndAlso Not o.IsErased).Select(Function(o) o.ObjectId).ToList()
        End Function

        Private Function ModelExtents() As Extents3d
            Dim ms = CType(CurrentSpaceId.Open(False), BlockTableRecord)
            Dim e As Extents3d? = Nothing
            For Each eid As ObjectId In ms
                Dim b = CType(eid.Open(False), Entity).Bounds
                If b.HasValue Then
                    If e.HasValue Then
                        Dim x = e.Value
                        x.AddExtents(b.Value)
                        e = x
                    Else
                        e = b
                    End If
                End If
            Next
            Return e.GetValueOrDefault()
        End Function
        Public ReadOnly Property Extmin As Point3d
            Get
                Return ModelExtents().MinPoint
            End Get
        End Property
        Public ReadOnly Property Extmax As Point3d
            Get
                Return ModelExtents().MaxPoint
            End Get
        End Property
        ''' <summary>
        ''' Pextmin and Pextmax are fixed points here, whatever paper space holds. In the host they
        ''' are the drawing's stored paper space extents.
        ''' </summary>
        Public ReadOnly Property Pextmin As Point3d
            Get
                Return Point3d.Origin
            End Get
        End Property
        Public ReadOnly Property Pextmax As Point3d
            Get
                Return New Point3d(420, 297, 0)
            End Get
        End Property

        ''' <summary>
        ''' Disposing does nothing here: the objects stay in Objects and their ids still open. The
        ''' host frees the database.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class TransactionManager
        Private ReadOnly db As Database
        Friend ReadOnly Open As New List(Of Transaction)
        Friend Sub New(db As Database)
            Me.db = db
        End Sub
        Public Function StartTransaction() As Transaction
            Dim t As New Transaction(Me)
            Open.Add(t)
            Return t
        End Function
        ''' <summary>
        ''' TransactionManager.GetObject ignores the mode and works without any open transaction. In
        ''' the host it throws when no transaction is active.
        ''' </summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return id.Open(False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return id.Open(openErased)
        End Function
        ''' <summary>Every open transaction keeps the state the object had before its first change.</summary>
        Friend Sub Touch(o As DBObject)
            For Each t In Open
                If Not t.Snapshots.ContainsKey(o) AndAlso Not t.Created.Contains(o) Then t.Snapshots(o) = New Dictionary(Of String, Object)(o.Fields)
            Next
        End Sub
        Friend Sub Created(o As DBObject)
            For Each t In Open
                t.Created.Add(o)
            Next
        End Sub
        Friend Sub Undo(t As Transaction)
            For Each kv In t.Snapshots
                kv.Key.Fields = kv.Value
            Next
            For Each o In t.Created
                If o.Db Is db Then db.Remove(o)
            Next
        End Sub
    End Class

    Public Class Transaction
        Implements IDisposable
        Private ReadOnly mgr As TransactionManager
        Friend ReadOnly Snapshots As New Dictionary(Of DBObject, Dictionary(Of String, Object))
        Friend ReadOnly Created As New HashSet(Of DBObject)
        Private done As Boolean
        Friend Sub New(m As TransactionManager)
            mgr = m
        End Sub
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return id.Open(False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return id.Open(openErased)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            Return id.Open(openErased)
        End Function
        ''' <summary>The object is already in the drawing (AppendEntity, a table's Add); the transaction only takes note.</summary>
        Public Sub AddNewlyCreatedDBObject(o As DBObject, add As Boolean)
            If o.Db Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
        End Sub
        Public Sub Commit()
            done = True
            mgr.Open.Remove(Me)
        End Sub
        Public Sub Abort()
            If Not done Then mgr.Undo(Me)
            done = True
            mgr.Open.Remove(Me)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Abort()
        End Sub
    End Class

    ''' <summary>A table of named records (blocks, layers, dimension styles).</summary>
    Public Class SymbolTable
        Inherits DBObject
        Implements IEnumerable
        Public Function Has(name As String) As Boolean
            Return Not Lookup(name).IsNull
        End Function
        Public Function Has(id As ObjectId) As Boolean
            Return Records().Contains(id)
        End Function
        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim id = Lookup(name)
                If id.IsNull Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound)
                Return id
            End Get
        End Property
        Private Function Lookup(name As String) As ObjectId
            For Each rid In Records()
                If String.Equals(CType(rid.Open(False), SymbolTableRecord).Name, name, StringComparison.OrdinalIgnoreCase) Then Return rid
            Next
            Return ObjectId.Null
        End Function
        Friend Function Records() As List(Of ObjectId)
            Return Db.Objects.Values.Where(Function(o) TypeOf o Is SymbolTableRecord AndAlso o.OwnerId = ObjectId AndAlso Not o.IsErased).Select(Function(o) o.ObjectId).ToList()
        End Function
        Public Function Add(rec As SymbolTableRecord) As ObjectId
            If Has(rec.Name) Then Throw New Runtime.Exception(ErrorStatus.DuplicateRecordName)
            Return Db.Add(rec, ObjectId)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Records().GetEnumerator()
        End Function
    End Class

    Public Class SymbolTableRecord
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

    Public Class BlockTable
        Inherits SymbolTable
    End Class

    Public Class LayerTable
        Inherits SymbolTable
    End Class

    Public Class DimStyleTable
        Inherits SymbolTable
    End Class

    Public Class DimStyleTableRecord
        Inherits SymbolTableRecord
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord
    End Class

    ''' <summary>A block definition; model space is one. Enumerating it gives its entities.</summary>
    Partial Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable
        Public Const ModelSpace As String = "*Model_Space"
        Public Const PaperSpace As String = "*Paper_Space"
        Public Function AppendEntity(e As Entity) As ObjectId
            Return Db.Add(e, ObjectId)
        End Function
        Friend Function EntityIds() As List(Of ObjectId)
            Return Db.Objects.Values.Where(Function(o) TypeOf o Is Entity AndAlso o.OwnerId = ObjectId AndAlso Not o.IsErased).Select(Function(o) o.ObjectId).ToList()
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return EntityIds().GetEnumerator()
        End Function
    End Class

    ''' <summary>A drawn object: layer, colour, and its transform and extents.</summary>
    Public Class Entity
        Inherits DBObject
        Public Property Layer As String
            Get
                Return GetField("Layer", "0")
            End Get
            Set(value As String)
                ' The setter accepts any name, including a layer the layer table lacks; LayerId
                ' then gives Null. The host throws when the named layer does not exist.
                SetField("Layer", value)
            End Set
        End Property
        Public ReadOnly Property LayerId As ObjectId
            Get
                Dim lt = CType(Db.LayerTableId.Open(False), LayerTable)
                Return If(lt.Has(Layer), lt(Layer), ObjectId.Null)
            End Get
        End Property
        Public Property ColorIndex As Integer
            Get
                Return GetField("ColorIndex", 256)
            End Get
            Set(value As Integer)
                SetField("ColorIndex", value)
            End Set
        End Property
        Public Property Color As Colors.Color
            Get
                Return Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, CShort(ColorIndex))
            End Get
            Set(value As Colors.Color)
                ColorIndex = value.ColorIndex
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return GetField("Visible", True)
            End Get
            Set(value As Boolean)
                SetField("Visible", value)
            End Set
        End Property
        ''' <summary>
        ''' Both Highlight overloads do nothing here. In the host they show the entity highlighted
        ''' on screen.
        ''' </summary>
        Public Sub Highlight()
        End Sub
        Public Sub Highlight(path As FullSubentityPath, highlightAll As Boolean)
        End Sub
        ''' <summary>The points that span the entity; subclasses that have a shape give them.</summary>
        Protected Friend Overridable Function ShapePoints() As IEnumerable(Of Point3d)
            Return New Point3d() {}
        End Function
        Public ReadOnly Property Bounds As Extents3d?
            Get
                Return Extents3d.Of_(ShapePoints())
            End Get
        End Property
        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim e = Extents3d.Of_(ShapePoints())
                If Not e.HasValue Then Throw New Runtime.Exception(ErrorStatus.InvalidExtents)
                Return e.Value
            End Get
        End Property
        ''' <summary>
        ''' The base throws NotApplicable for every entity type that does not override it. In the
        ''' host most entity types can be transformed.
        ''' </summary>
        Public Overridable Sub TransformBy(m As Matrix3d)
            Throw New Runtime.Exception(ErrorStatus.NotApplicable)
        End Sub
    End Class

    Partial Public Class Curve
        Inherits Entity
    End Class

    <DxfName("LINE")>
    Partial Public Class Line
        Inherits Curve
        Public Sub New()
        End Sub
        Public Sub New(p1 As Point3d, p2 As Point3d)
            StartPoint = p1 : EndPoint = p2
        End Sub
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
        Protected Friend Overrides Function ShapePoints() As IEnumerable(Of Point3d)
            Return {StartPoint, EndPoint}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            StartPoint = StartPoint.TransformBy(m) : EndPoint = EndPoint.TransformBy(m)
        End Sub
    End Class

    <DxfName("CIRCLE")>
    Partial Public Class Circle
        Inherits Curve
        Public Sub New()
        End Sub
        ''' <summary>
        ''' The normal is ignored, so the circle always lies parallel to XY at Center's Z. The host
        ''' keeps the normal and draws the circle in that plane.
        ''' </summary>
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            Me.Center = center : Me.Radius = radius
        End Sub
        Public Property Center As Point3d
            Get
                Return GetField("Center", Point3d.Origin)
            End Get
            Set(value As Point3d)
                SetField("Center", value)
            End Set
        End Property
        Public Property Radius As Double
            Get
                Return GetField("Radius", 0.0)
            End Get
            Set(value As Double)
                SetField("Radius", value)
            End Set
        End Property
        Protected Friend Overrides Function ShapePoints() As IEnumerable(Of Point3d)
            Dim c = Center, r = Radius
            Return {New Point3d(c.X - r, c.Y - r, c.Z), New Point3d(c.X + r, c.Y + r, c.Z)}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim edge = (Center + Vector3d.XAxis * Radius).TransformBy(m)
            Center = Center.TransformBy(m)
            Radius = Center.DistanceTo(edge)
        End Sub
    End Class

    ''' <summary>Named entries, each an object owned by the dictionary.</summary>
    Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable
        Private Function Keys() As List(Of String)
            Return GetList(Of String)("Keys")
        End Function
        Public Function Contains(name As String) As Boolean
            Return Keys().Contains(name)
        End Function
        Public Function GetAt(name As String) As ObjectId
            Dim i = Keys().IndexOf(name)
            If i < 0 Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound)
            Return GetList(Of ObjectId)("Values")(i)
        End Function
        ''' <summary>Adds the object to the drawing under this dictionary, or replaces the entry.</summary>
        Public Function SetAt(name As String, value As DBObject) As ObjectId
            Dim k = Keys(), v = GetList(Of ObjectId)("Values")
            Dim id = If(value.Database Is Nothing, Db.Add(value, ObjectId), value.ObjectId)
            Dim i = k.IndexOf(name)
            If i < 0 Then k.Add(name) : v.Add(id) Else v(i) = id
            SetField("Keys", k) : SetField("Values", v)
            Return id
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Keys().Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim k = Keys(), v = GetList(Of ObjectId)("Values")
            Return k.Select(Function(n, i) New KeyValuePair(Of String, ObjectId)(n, v(i))).GetEnumerator()
        End Function
    End Class

    Public Class ResultBuffer
        Implements IEnumerable
        Friend ReadOnly Values As New List(Of TypedValue)
        Public Sub New(ParamArray values As TypedValue())
            Me.Values.AddRange(values)
        End Sub
        Public Sub Add(v As TypedValue)
            Values.Add(v)
        End Sub
        Public Function AsArray() As TypedValue()
            Return Values.ToArray()
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Values.GetEnumerator()
        End Function
    End Class

    ''' <summary>Typed data kept in the drawing; stored as a list of [code; value] pairs.</summary>
    Public Class Xrecord
        Inherits DBObject
        Public Property Data As ResultBuffer
            Get
                Return New ResultBuffer(GetList(Of List(Of Object))("Data").Select(Function(p) New TypedValue(CInt(p(0)), p(1))).ToArray())
            End Get
            Set(value As ResultBuffer)
                SetField("Data", value.Values.Select(Function(t) New List(Of Object) From {CInt(t.TypeCode), t.Value}).ToList())
            End Set
        End Property
    End Class

    ''' <summary>A view of the drawing: its centre, size, direction, target and twist.</summary>
    Public Class ViewTableRecord
        Inherits SymbolTableRecord
        Public Property CenterPoint As Point2d
        Public Property Width As Double = 100
        Public Property Height As Double = 100
        Public Property ViewDirection As Vector3d = Vector3d.ZAxis
        Public Property Target As Point3d = Point3d.Origin
        Public Property ViewTwist As Double
    End Class

End Namespace
