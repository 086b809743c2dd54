' Test helpers: a fresh drawing as the active document, with the command line's input and log
' emptied, so each test starts as the host program starts a session.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public MustInherit Class HostTest
    Implements IDisposable
    Protected ReadOnly Doc As Autodesk.AutoCAD.ApplicationServices.Document

    Protected Sub New()
        HostSession.CloseAll()
        HostSession.ClearInput()
        HostSession.Log.Clear()
        Doc = HostSession.OpenDrawing(Nothing)
    End Sub

    Protected ReadOnly Property Db As Database
        Get
            Return Doc.Database
        End Get
    End Property

    ''' <summary>Adds the entity to model space in its own committed transaction.</summary>
    Protected Function Add(e As Entity) As ObjectId
        Using tr = Db.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(Db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim id = ms.AppendEntity(e)
            tr.AddNewlyCreatedDBObject(e, True)
            tr.Commit()
            Return id
        End Using
    End Function

    Protected Function Entities(Of T As Entity)() As List(Of T)
        Return Db.IdsOf(Of T)().Select(Function(i) CType(i.GetObject(OpenMode.ForRead), T)).ToList()
    End Function

    ''' <summary>Every job releases the document locks it takes.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each d As Autodesk.AutoCAD.ApplicationServices.Document In Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager
            Assert.Equal(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.NotLocked, d.LockMode())
        Next
    End Sub
End Class

''' <summary>Answers the modal dialogs (MsgBox, InputBox) that the code under test shows, in order:
''' a DialogResult name ("Yes", "No", "OK", "Abort", ...) presses that button; any other text
''' fills the dialog's text box and presses OK. Their messages are kept in Shown.</summary>
Public Class DialogAnswers
    Implements IDisposable
    Private ReadOnly answers As Queue(Of String)
    Private ReadOnly timer As New Timer() With {.Interval = 30}
    Private ReadOnly seen As New HashSet(Of Form)
    Public ReadOnly Shown As New List(Of String)

    Public Sub New(ParamArray answers As String())
        Me.answers = New Queue(Of String)(answers)
        AddHandler timer.Tick, AddressOf Tick
        timer.Start()
    End Sub

    Private Shared Function Texts(c As Control) As IEnumerable(Of String)
        Dim own = If(TypeOf c Is Label, {c.Text}, New String() {})
        Return own.Concat(c.Controls.Cast(Of Control)().SelectMany(Function(x) Texts(x)))
    End Function

    Private Sub Tick(sender As Object, e As EventArgs)
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Modal OrElse seen.Contains(f) Then Continue For
            seen.Add(f)
            ' Mono's message box draws its text itself and keeps it in msgbox_text.
            Dim field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Shown.Add(If(field IsNot Nothing, CStr(field.GetValue(f)), String.Join(" ", Texts(f))))
            Dim a = If(answers.Count > 0, answers.Dequeue(), "Cancel")
            If [Enum].IsDefined(GetType(DialogResult), a) Then
                f.DialogResult = CType([Enum].Parse(GetType(DialogResult), a), DialogResult)
            Else
                Dim box = f.Controls.OfType(Of TextBox)().FirstOrDefault()
                If box IsNot Nothing Then box.Text = a
                f.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
    End Sub
End Class
