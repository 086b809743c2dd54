' Persists the rule list inside the drawing as one JSON string, in an Xrecord stored under its own
' dictionary in the named objects dictionary. SaveRules serializes the whole list and creates the
' dictionary and Xrecord on first use. On later calls it overwrites the Xrecord data, so each save
' replaces all earlier rules. LoadRules walks the same path read-only and returns an empty list
' when any step is missing or the text is blank.
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Web.Script.Serialization

Public Class CollisionStorage
    Private Const DictName As String = "CData_CollisionRules"
    Private Const XRecName As String = "RulesJson"

    Public Shared Function LoadRules(db As Database) As List(Of CollisionRule)
        Dim list As New List(Of CollisionRule)
        Using tr = db.TransactionManager.StartTransaction()
            Dim nod = DirectCast(tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
            If Not nod.Contains(DictName) Then
                tr.Commit() : Return list
            End If
            Dim dict = DirectCast(tr.GetObject(nod.GetAt(DictName), OpenMode.ForRead), DBDictionary)
            If Not dict.Contains(XRecName) Then
                tr.Commit() : Return list
            End If
            Dim xrec = DirectCast(tr.GetObject(dict.GetAt(XRecName), OpenMode.ForRead), Xrecord)
            If xrec.Data Is Nothing Then
                tr.Commit() : Return list
            End If

            Dim tvs = xrec.Data.AsArray()
            If tvs.Length = 0 Then tr.Commit() : Return list
            ' Only the first value is read; TryCast leaves json Nothing when it is not a string,
            ' which then counts as blank.
            Dim json As String = TryCast(tvs(0).Value, String)
            If String.IsNullOrWhiteSpace(json) Then tr.Commit() : Return list

            Dim js As New JavaScriptSerializer()
            ' Invalid JSON makes the serializer throw out of this method, and the Using block
            ' disposes the transaction uncommitted.
            list = js.Deserialize(Of List(Of CollisionRule))(json)
            tr.Commit()
        End Using
        Return list
    End Function

    Public Shared Sub SaveRules(db As Database, rules As List(Of CollisionRule))
        Dim js As New JavaScriptSerializer()
        Dim json = js.Serialize(rules)
        Using tr = db.TransactionManager.StartTransaction()
            Dim nod = DirectCast(tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForWrite), DBDictionary)
            Dim dict As DBDictionary = Nothing
            If nod.Contains(DictName) Then
                dict = DirectCast(tr.GetObject(nod.GetAt(DictName), OpenMode.ForWrite), DBDictionary)
            Else
                dict = New DBDictionary()
                nod.SetAt(DictName, dict)
                ' Registering the new dictionary with the transaction makes it part of what Commit
                ' saves; the Xrecord below follows the same pattern.
                tr.AddNewlyCreatedDBObject(dict, True)
            End If

            Dim xrec As Xrecord = Nothing
            If dict.Contains(XRecName) Then
                xrec = DirectCast(tr.GetObject(dict.GetAt(XRecName), OpenMode.ForWrite), Xrecord)
            Else
                xrec = New Xrecord()
                dict.SetAt(XRecName, xrec)
                tr.AddNewlyCreatedDBObject(xrec, True)
            End If

            ' A fresh ResultBuffer replaces any earlier data, so the stored text is always the
            ' latest full list.
            xrec.Data = New ResultBuffer(New TypedValue(DxfCode.Text, json))
            tr.Commit()
        End Using
    End Sub
End Class
