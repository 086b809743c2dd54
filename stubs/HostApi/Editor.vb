' Stand-in of the CAD host's command-line editor (Autodesk.AutoCAD.EditorInput). Every prompt
' takes its answer from StandIn.HostSession's input: an entity by its handle (optionally followed
' by the picked point), a point as x,y[,z], a number, a keyword, a selection as handles; an empty
' line is Enter and the word *Cancel* cancels.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports StandIn

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        [Error] = -5001
        Cancel = -5002
        None = 5000
        Modeless = 5027
        Other = 5028
        Keyword = -5005
        OK = 5100
    End Enum

    Public Class PromptResult
        Public Property Status As PromptStatus
        Public Property StringResult As String = ""
        Friend Sub New(s As PromptStatus)
            Status = s
        End Sub
    End Class

    Public Class PromptEntityResult
        Inherits PromptResult
        Public Property ObjectId As ObjectId
        Public Property PickedPoint As Point3d
        Friend Sub New(s As PromptStatus)
            MyBase.New(s)
        End Sub
    End Class

    Public Class PromptPointResult
        Inherits PromptResult
        Public Property Value As Point3d
        Friend Sub New(s As PromptStatus)
            MyBase.New(s)
        End Sub
    End Class

    Public Class PromptDoubleResult
        Inherits PromptResult
        Public Property Value As Double
        Friend Sub New(s As PromptStatus)
            MyBase.New(s)
        End Sub
    End Class

    Public Class PromptIntegerResult
        Inherits PromptResult
        Public Property Value As Integer
        Friend Sub New(s As PromptStatus)
            MyBase.New(s)
        End Sub
    End Class

    Public Class PromptSelectionResult
        Inherits PromptResult
        Public Property Value As SelectionSet
        Friend Sub New(s As PromptStatus)
            MyBase.New(s)
        End Sub
    End Class

    Public Class SelectedObject
        Public ReadOnly Property ObjectId As ObjectId
        Friend Sub New(id As ObjectId)
            ObjectId = id
        End Sub
    End Class

    Public Class SelectionSet
        Implements IEnumerable
        Private ReadOnly ids As List(Of ObjectId)
        Friend Sub New(ids As List(Of ObjectId))
            Me.ids = ids
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return ids.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(i As Integer) As SelectedObject
            Get
                Return New SelectedObject(ids(i))
            End Get
        End Property
        Public Function GetObjectIds() As ObjectId()
            Return ids.ToArray()
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return ids.Select(Function(i) New SelectedObject(i)).GetEnumerator()
        End Function
    End Class

    Public Class SelectionFilter
        Friend ReadOnly Values As TypedValue()
        Public Sub New(values As TypedValue())
            Me.Values = values
        End Sub
        ''' <summary>Entity type (code 0, DXF name) and layer (code 8) tests, with * and comma lists.</summary>
        Friend Function Matches(e As Entity) As Boolean
            For Each tv In Values
                Dim pattern = CStr(tv.Value)
                ' Only entity-type (code 0) and layer (code 8) entries are tested here; every
                ' other code, including the "<or"/"or>" grouping operators, is skipped and lets
                ' the entity through, whereas AutoCAD applies each code and operator in the
                ' filter.
                Select Case tv.TypeCode
                    Case DxfCode.Start
                        If Not Wild(New RXClass(e.GetType()).DxfName, pattern) Then Return False
                    Case DxfCode.LayerName
                        If Not Wild(e.Layer, pattern) Then Return False
                End Select
            Next
            Return True
        End Function
        ''' <summary>
        ''' Visual Basic's Like operator stands in for AutoCAD's wildcard matching, so marks such as
        ''' ~, @, . and the backquote escape are not read the way AutoCAD reads them, and # means a
        ''' digit as in Like.
        ''' </summary>
        Private Shared Function Wild(value As String, pattern As String) As Boolean
            Return pattern.Split(","c).Any(Function(p) value.ToUpperInvariant() Like p.Trim().ToUpperInvariant())
        End Function
    End Class

    Public Class PromptOptions
        Public Property Message As String
        Public Property AllowNone As Boolean
        Public ReadOnly Property Keywords As New KeywordCollection()
        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class Keyword
        Public Property GlobalName As String
        Public Property LocalName As String
    End Class

    Public Class KeywordCollection
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Keyword)
        Public Property [Default] As String
        Public Sub Add(globalName As String)
            Add(globalName, globalName)
        End Sub
        Public Sub Add(globalName As String, localName As String)
            Items.Add(New Keyword With {.GlobalName = globalName, .LocalName = localName})
        End Sub
        Public Sub Add(globalName As String, localName As String, displayName As String)
            ' The display name is dropped here, while AutoCAD shows it in the prompt's keyword
            ' list.
            Add(globalName, localName)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        ''' <summary>The global name of the keyword the answer names (whole or its start), or Nothing.</summary>
        Friend Function Match(answer As String) As String
            For Each exact In {True, False}
                For Each k In Items
                    For Each n In {k.GlobalName, k.LocalName}
                        If If(exact, String.Equals(n, answer, StringComparison.OrdinalIgnoreCase), n.StartsWith(answer, StringComparison.OrdinalIgnoreCase)) Then Return k.GlobalName
                    Next
                Next
            Next
            Return Nothing
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class PromptEntityOptions
        Inherits PromptOptions
        Friend ReadOnly Allowed As New List(Of Type)
        Friend RejectMessage As String = vbLf & "*Invalid selection*"
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub SetRejectMessage(message As String)
            RejectMessage = message
        End Sub
        Public Sub AddAllowedClass(t As Type, exactMatch As Boolean)
            ' The exactMatch argument is ignored and subclasses of t are always accepted; AutoCAD
            ' with exactMatch True accepts only that exact class. AutoCAD also throws if
            ' SetRejectMessage has not been called before this method, which this stub does not
            ' check.
            Allowed.Add(t)
        End Sub
    End Class

    Public Class PromptPointOptions
        Inherits PromptOptions
        Public Property UseBasePoint As Boolean
        Public Property BasePoint As Point3d
        Public Property UseDashedLine As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptNumericalOptions
        Inherits PromptOptions
        Public Property AllowZero As Boolean = True
        Public Property AllowNegative As Boolean = True
        Public Property UseDefaultValue As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptDoubleOptions
        Inherits PromptNumericalOptions
        Private _default As Double
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        ''' <summary>Setting a default also makes Enter answer it.</summary>
        Public Property DefaultValue As Double
            Get
                Return _default
            End Get
            Set(value As Double)
                _default = value : UseDefaultValue = True
            End Set
        End Property
    End Class

    Public Class PromptIntegerOptions
        Inherits PromptNumericalOptions
        Private _default As Integer
        Public Property LowerLimit As Integer = Integer.MinValue
        Public Property UpperLimit As Integer = Integer.MaxValue
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property DefaultValue As Integer
            Get
                Return _default
            End Get
            Set(value As Integer)
                _default = value : UseDefaultValue = True
            End Set
        End Property
    End Class

    Public Class PromptKeywordOptions
        Inherits PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(message As String, globalKeywords As String)
            MyBase.New(message)
            For Each k In globalKeywords.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                Keywords.Add(k)
            Next
        End Sub
    End Class

    Public Class PromptSelectionOptions
        Public Property MessageForAdding As String = vbLf & "Select objects: "
        Public Property SingleOnly As Boolean
    End Class

    Public Class Editor
        Private ReadOnly doc As Document
        Private view As DatabaseServices.ViewTableRecord
        ''' <summary>What SetImpliedSelection last made the drawing's selection.</summary>
        Public ReadOnly Property ImpliedSelection As New List(Of ObjectId)
        Friend Sub New(d As Document)
            doc = d
        End Sub

        Public Sub WriteMessage(message As String, ParamArray args As Object())
            HostSession.Print(If(args.Length = 0, message, String.Format(message, args)))
        End Sub

        ''' <summary>Reads one answer; Nothing when cancelled or when the input has ended.</summary>
        Private Function Ask(message As String) As String
            HostSession.Print(message)
            Dim s = HostSession.ReadInput()
            If s Is Nothing OrElse s.Trim().Equals("*Cancel*", StringComparison.OrdinalIgnoreCase) Then
                HostSession.Print(" *Cancel*" & vbLf)
                Return Nothing
            End If
            Return s.Trim()
        End Function

        Private Function FindEntity(handleText As String) As Entity
            Dim h As Long
            If Not Long.TryParse(handleText, Globalization.NumberStyles.HexNumber, Nothing, h) Then Return Nothing
            Dim o = doc.Database.Find(h)
            If o Is Nothing OrElse o.IsErased Then Return Nothing
            Return TryCast(o, Entity)
        End Function

        Public Shared Function ParsePoint(s As String, ByRef p As Point3d) As Boolean
            Dim parts = s.Split(","c)
            If parts.Length < 2 OrElse parts.Length > 3 Then Return False
            Dim v(2) As Double
            For i = 0 To parts.Length - 1
                If Not Double.TryParse(parts(i).Trim(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v(i)) Then Return False
            Next
            p = New Point3d(v(0), v(1), v(2))
            Return True
        End Function

        Public Function GetEntity(message As String) As PromptEntityResult
            Return GetEntity(New PromptEntityOptions(message))
        End Function
        Public Function GetEntity(o As PromptEntityOptions) As PromptEntityResult
            Do
                Dim s = Ask(o.Message)
                If s Is Nothing Then Return New PromptEntityResult(PromptStatus.Cancel)
                If s = "" Then Return New PromptEntityResult(PromptStatus.None)
                Dim words = s.Split({" "c}, 2, StringSplitOptions.RemoveEmptyEntries)
                Dim e = FindEntity(words(0))
                If e Is Nothing Then
                    HostSession.Print(vbLf & "*Invalid selection*")
                ElseIf o.Allowed.Count > 0 AndAlso Not o.Allowed.Any(Function(t) t.IsInstanceOfType(e)) Then
                    HostSession.Print(o.RejectMessage)
                Else
                    Dim p As Point3d
                    If words.Length < 2 OrElse Not ParsePoint(words(1), p) Then p = If(e.Bounds.HasValue, e.Bounds.Value.MinPoint, Point3d.Origin)
                    Return New PromptEntityResult(PromptStatus.OK) With {.ObjectId = e.ObjectId, .PickedPoint = p}
                End If
            Loop
        End Function

        Public Function GetPoint(message As String) As PromptPointResult
            Return GetPoint(New PromptPointOptions(message))
        End Function
        Public Function GetPoint(o As PromptPointOptions) As PromptPointResult
            Do
                Dim s = Ask(o.Message)
                If s Is Nothing Then Return New PromptPointResult(PromptStatus.Cancel)
                If s = "" Then Return New PromptPointResult(PromptStatus.None)
                Dim p As Point3d
                If ParsePoint(s, p) Then Return New PromptPointResult(PromptStatus.OK) With {.Value = p}
                Dim k = o.Keywords.Match(s)
                If k IsNot Nothing Then Return New PromptPointResult(PromptStatus.Keyword) With {.StringResult = k}
                HostSession.Print(vbLf & "Требуется точка.")
            Loop
        End Function

        Private Function GetNumber(o As PromptNumericalOptions, def As Double, isInteger As Boolean, low As Double, high As Double, ByRef value As Double) As PromptStatus
            Do
                Dim s = Ask(o.Message)
                If s Is Nothing Then Return PromptStatus.Cancel
                If s = "" Then
                    If o.UseDefaultValue Then value = def : Return PromptStatus.OK
                    If o.AllowNone Then Return PromptStatus.None
                    Continue Do
                End If
                Dim v As Double
                If Not Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) OrElse (isInteger AndAlso v <> Math.Floor(v)) Then
                    HostSession.Print(vbLf & "Требуется число.")
                ElseIf v = 0 AndAlso Not o.AllowZero Then
                    HostSession.Print(vbLf & "Значение должно быть ненулевым.")
                ElseIf v < 0 AndAlso Not o.AllowNegative Then
                    HostSession.Print(vbLf & "Значение должно быть положительным.")
                ElseIf v < low OrElse v > high Then
                    HostSession.Print(vbLf & "Значение вне допустимого диапазона.")
                Else
                    value = v
                    Return PromptStatus.OK
                End If
            Loop
        End Function

        Public Function GetDouble(message As String) As PromptDoubleResult
            Return GetDouble(New PromptDoubleOptions(message))
        End Function
        Public Function GetDouble(o As PromptDoubleOptions) As PromptDoubleResult
            Dim v As Double
            Dim st = GetNumber(o, o.DefaultValue, False, Double.MinValue, Double.MaxValue, v)
            Return New PromptDoubleResult(st) With {.Value = v}
        End Function

        Public Function GetInteger(message As String) As PromptIntegerResult
            Return GetInteger(New PromptIntegerOptions(message))
        End Function
        Public Function GetInteger(o As PromptIntegerOptions) As PromptIntegerResult
            Dim v As Double
            Dim st = GetNumber(o, o.DefaultValue, True, o.LowerLimit, o.UpperLimit, v)
            Return New PromptIntegerResult(st) With {.Value = CInt(v)}
        End Function

        Public Function GetKeywords(o As PromptKeywordOptions) As PromptResult
            Do
                Dim s = Ask(o.Message)
                If s Is Nothing Then Return New PromptResult(PromptStatus.Cancel)
                If s = "" Then
                    If Not String.IsNullOrEmpty(o.Keywords.Default) Then Return New PromptResult(PromptStatus.OK) With {.StringResult = o.Keywords.Default}
                    If o.AllowNone Then Return New PromptResult(PromptStatus.None)
                    Continue Do
                End If
                Dim k = o.Keywords.Match(s)
                If k IsNot Nothing Then Return New PromptResult(PromptStatus.OK) With {.StringResult = k}
                HostSession.Print(vbLf & "Неверный параметр.")
            Loop
        End Function

        Public Function GetSelection() As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions(), Nothing)
        End Function
        Public Function GetSelection(filter As SelectionFilter) As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions(), filter)
        End Function
        Public Function GetSelection(o As PromptSelectionOptions) As PromptSelectionResult
            Return GetSelection(o, Nothing)
        End Function
        ''' <summary>Handles separated by spaces or commas; objects the filter refuses are left out.</summary>
        Public Function GetSelection(o As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            Dim s = Ask(o.MessageForAdding)
            If s Is Nothing Then Return New PromptSelectionResult(PromptStatus.Cancel)
            Dim ids As New List(Of ObjectId)
            For Each w In s.Split({" "c, ","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim e = FindEntity(w)
                If e IsNot Nothing AndAlso (filter Is Nothing OrElse filter.Matches(e)) AndAlso Not ids.Contains(e.ObjectId) Then ids.Add(e.ObjectId)
                If o.SingleOnly AndAlso ids.Count = 1 Then Exit For
            Next
            If ids.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error)
            Return New PromptSelectionResult(PromptStatus.OK) With {.Value = New SelectionSet(ids)}
        End Function

        ''' <summary>Every entity of model space that passes the filter.</summary>
        Public Function SelectAll(Optional filter As SelectionFilter = Nothing) As PromptSelectionResult
            ' Only the current space is searched, whereas AutoCAD's SelectAll takes entities from
            ' every layout of the drawing, paper space included.
            Dim ms = CType(doc.Database.CurrentSpaceId.Open(False), BlockTableRecord)
            Dim ids = ms.EntityIds().Where(Function(i) filter Is Nothing OrElse filter.Matches(CType(i.Open(False), Entity))).ToList()
            If ids.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error)
            Return New PromptSelectionResult(PromptStatus.OK) With {.Value = New SelectionSet(ids)}
        End Function

        Public Sub SetImpliedSelection(ids As ObjectId())
            ImpliedSelection.Clear()
            If ids IsNot Nothing Then ImpliedSelection.AddRange(ids)
        End Sub
        Public Sub SetImpliedSelection(ss As SelectionSet)
            SetImpliedSelection(If(ss Is Nothing, Nothing, ss.GetObjectIds()))
        End Sub

        ''' <summary>A copy of the current view, which the caller may change and set back.</summary>
        Public Function GetCurrentView() As DatabaseServices.ViewTableRecord
            ' The first call yields a default-constructed record rather than the drawing's actual
            ' view, unlike AutoCAD, which reports the view on screen.
            If view Is Nothing Then view = New DatabaseServices.ViewTableRecord()
            Dim v = view
            Return New DatabaseServices.ViewTableRecord With {.CenterPoint = v.CenterPoint, .Width = v.Width, .Height = v.Height,
                .ViewDirection = v.ViewDirection, .Target = v.Target, .ViewTwist = v.ViewTwist}
        End Function
        Public Sub SetCurrentView(v As DatabaseServices.ViewTableRecord)
            view = New DatabaseServices.ViewTableRecord With {.CenterPoint = v.CenterPoint, .Width = v.Width, .Height = v.Height,
                .ViewDirection = v.ViewDirection, .Target = v.Target, .ViewTwist = v.ViewTwist}
        End Sub

        ''' <summary>
        ''' A plain stored matrix starting at identity; in AutoCAD this property reads and writes
        ''' the drawing's current UCS.
        ''' </summary>
        Public Property CurrentUserCoordinateSystem As Matrix3d = Matrix3d.Identity
        ''' <summary>
        ''' Regen and UpdateTiledViewportsFromDatabase do nothing here, while AutoCAD redraws the
        ''' display.
        ''' </summary>
        Public Sub Regen()
        End Sub
        Public Sub UpdateTiledViewportsFromDatabase()
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum DxfCode
        Invalid = -9999
        Start = 0
        Text = 1
        LayerName = 8
        Real = 40
        Int32 = 90
        ExtendedDataAsciiString = 1000
    End Enum

    Public Structure TypedValue
        Public ReadOnly TypeCode As Short
        Public ReadOnly Value As Object
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode) : Me.Value = value
        End Sub
        Public Sub New(typeCode As Integer)
            Me.New(typeCode, Nothing)
        End Sub
    End Structure

End Namespace
