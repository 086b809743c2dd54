' The stand-in host's drawing file (not a format of the CAD host): a plain text file.
'
'   CDATA-DRAWING 1
'   BlockTableId = #1            header: the drawing's root objects
'   @1A Circle                   an object: its handle (hex) and its class
'     $owner = #2                its fields, one a line: name = value
'     Center = P(10,20,0)
'     Radius = 1.5
'     Layer = "Defpoints"
'
' Values: "text" (with \" \\ \n), numbers (invariant culture), true/false, #handle for an
' object (#0 for none), P(x,y,z) a point, Q(x,y) a 2D point, V(x,y,z) a vector, [a; b; ...] a
' list of values. A class is named by its short name where that is unique, else by its full name.
' Lines starting with ' are comments.
Imports System.Globalization
Imports System.Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace StandIn

    ''' <summary>
    ''' Writes a Database to the text drawing format and reads it back. Save emits the header
    ''' properties named in HeaderNames, then each object as an @ line with its hex handle and class
    ''' name, followed by its non-null fields, with each value written by Format. Load reverses this
    ''' line by line. Value lines before the first @ set Database properties by reflection. An @
    ''' line creates the object, empties its Fields and adds it under that handle. Later lines fill
    ''' that object's fields from Parse, where #handle becomes an ObjectId bound to the loaded
    ''' database. Any failure is rethrown as a FormatException naming the line.
    ''' </summary>
    Public NotInheritable Class DrawingFile
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        Private Shared ReadOnly HeaderNames As String() = {"BlockTableId", "LayerTableId", "DimStyleTableId", "NamedObjectsDictionaryId", "Clayer", "Dimstyle"}

        Private Shared _types As List(Of Type)
        Private Shared ReadOnly Property ObjectTypes As List(Of Type)
            Get
                If _types Is Nothing Then _types = GetType(DBObject).Assembly.GetTypes().Where(Function(t) t.Namespace <> "Autodesk.Windows" AndAlso GetType(DBObject).IsAssignableFrom(t) AndAlso Not t.IsAbstract).ToList()
                Return _types
            End Get
        End Property

        Private Shared Function TypeName(t As Type) As String
            Return If(ObjectTypes.Where(Function(x) x.Name = t.Name).Count() = 1, t.Name, t.FullName)
        End Function

        Private Shared Function FindType(name As String) As Type
            Dim t = ObjectTypes.FirstOrDefault(Function(x) x.FullName = name)
            If t Is Nothing Then t = ObjectTypes.SingleOrDefault(Function(x) x.Name = name)
            If t Is Nothing Then Throw New FormatException("Unknown object class: " & name)
            Return t
        End Function

        Public Shared Sub Save(db As Database, path As String)
            Dim sb As New StringBuilder()
            sb.Append("CDATA-DRAWING 1").Append(vbLf)
            For Each n In HeaderNames
                sb.Append(n).Append(" = ").Append(Format(GetType(Database).GetProperty(n).GetValue(db))).Append(vbLf)
            Next
            For Each o In db.Objects.Values
                sb.Append("@").Append(o.H.ToString("X")).Append(" ").Append(TypeName(o.GetType())).Append(vbLf)
                For Each kv In o.Fields
                    If kv.Value IsNot Nothing Then sb.Append("  ").Append(kv.Key).Append(" = ").Append(Format(kv.Value)).Append(vbLf)
                Next
            Next
            IO.File.WriteAllText(path, sb.ToString(), New UTF8Encoding(False))
        End Sub

        Public Shared Function Load(path As String) As Database
            Dim db As New Database(False, True)
            Dim refs As New List(Of Action)
            Dim current As DBObject = Nothing
            Dim lineNo = 0
            For Each raw In IO.File.ReadAllLines(path, Encoding.UTF8)
                lineNo += 1
                Dim l = raw.Trim()
                If l = "" OrElse l.StartsWith("'") OrElse l.StartsWith("CDATA-DRAWING") Then Continue For
                Try
                    If l.StartsWith("@") Then
                        Dim parts = l.Substring(1).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                        current = CType(Activator.CreateInstance(FindType(parts(1)), True), DBObject)
                        current.Fields.Clear()
                        db.Add(current, ObjectId.Null, Long.Parse(parts(0), NumberStyles.HexNumber))
                        Continue For
                    End If
                    Dim eq = l.IndexOf("="c)
                    Dim name = l.Substring(0, eq).Trim()
                    Dim pos = 0
                    Dim value = Parse(l.Substring(eq + 1).Trim(), pos, db)
                    If current Is Nothing Then
                        GetType(Database).GetProperty(name).SetValue(db, value)
                    Else
                        current.Fields(name) = value
                    End If
                Catch ex As Exception When Not TypeOf ex Is FormatException OrElse Not ex.Message.StartsWith("Line")
                    Throw New FormatException("Line " & lineNo & ": " & ex.Message, ex)
                End Try
            Next
            Return db
        End Function

        Public Shared Function Format(v As Object) As String
            If TypeOf v Is String Then Return """" & CStr(v).Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n") & """"
            If TypeOf v Is Boolean Then Return If(CBool(v), "true", "false")
            If TypeOf v Is ObjectId Then Return "#" & CType(v, ObjectId).H.ToString("X")
            If TypeOf v Is Point3d Then
                Dim p = CType(v, Point3d)
                Return "P(" & Num(p.X) & "," & Num(p.Y) & "," & Num(p.Z) & ")"
            End If
            If TypeOf v Is Vector3d Then
                Dim p = CType(v, Vector3d)
                Return "V(" & Num(p.X) & "," & Num(p.Y) & "," & Num(p.Z) & ")"
            End If
            If TypeOf v Is Point2d Then
                Dim p = CType(v, Point2d)
                Return "Q(" & Num(p.X) & "," & Num(p.Y) & ")"
            End If
            If TypeOf v Is [Enum] Then Return Convert.ToInt64(v).ToString(Inv)
            If TypeOf v Is IEnumerable Then Return "[" & String.Join("; ", CType(v, IEnumerable).Cast(Of Object)().Select(Function(x) Format(x))) & "]"
            Return Convert.ToDouble(v, Inv).ToString("R", Inv)
        End Function

        Private Shared Function Num(d As Double) As String
            Return d.ToString("R", Inv)
        End Function

        Private Shared Function Parse(s As String, ByRef pos As Integer, db As Database) As Object
            While pos < s.Length AndAlso s(pos) = " "c
                pos += 1
            End While
            Dim c = s(pos)
            If c = """"c Then
                Dim sb As New StringBuilder()
                pos += 1
                While s(pos) <> """"c
                    If s(pos) = "\"c Then
                        pos += 1
                        sb.Append(If(s(pos) = "n"c, vbLf, If(s(pos) = "r"c, vbCr, s(pos).ToString())))
                    Else
                        sb.Append(s(pos))
                    End If
                    pos += 1
                End While
                pos += 1
                Return sb.ToString()
            End If
            If c = "["c Then
                Dim list As New List(Of Object)
                pos += 1
                Do
                    While pos < s.Length AndAlso s(pos) = " "c
                        pos += 1
                    End While
                    If s(pos) = "]"c Then pos += 1 : Return list
                    list.Add(Parse(s, pos, db))
                    While s(pos) = " "c
                        pos += 1
                    End While
                    If s(pos) = ";"c Then pos += 1
                Loop
            End If
            Dim start = pos
            If pos + 1 < s.Length AndAlso s(pos + 1) = "("c Then
                pos = s.IndexOf(")"c, pos) + 1
            Else
                While pos < s.Length AndAlso s(pos) <> ";"c AndAlso s(pos) <> "]"c
                    pos += 1
                End While
            End If
            Dim tok = s.Substring(start, pos - start).Trim()
            If tok = "true" OrElse tok = "false" Then Return tok = "true"
            If tok.StartsWith("#") Then
                Dim h = Long.Parse(tok.Substring(1), NumberStyles.HexNumber)
                Return If(h = 0, ObjectId.Null, New ObjectId(db, h))
            End If
            If tok.Length > 2 AndAlso tok(1) = "("c Then
                Dim v = tok.Substring(2, tok.Length - 3).Split(","c).Select(Function(x) Double.Parse(x, Inv)).ToArray()
                Select Case tok(0)
                    Case "P"c : Return New Point3d(v(0), v(1), v(2))
                    Case "V"c : Return New Vector3d(v(0), v(1), v(2))
                    Case "Q"c : Return New Point2d(v(0), v(1))
                End Select
            End If
            Return Double.Parse(tok, Inv)
        End Function
    End Class

End Namespace
