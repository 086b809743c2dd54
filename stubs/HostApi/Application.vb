' Stand-in of the CAD host's application API (Autodesk.AutoCAD.ApplicationServices): the
' application, its documents and the dialogs it shows. StandIn.HostSession drives it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms

Namespace Autodesk.AutoCAD.ApplicationServices

    Public Enum DocumentLockMode
        NotLocked = 0
        Write = 1
    End Enum

    ''' <summary>Holds its document locked until it is disposed.</summary>
    Public Class DocumentLock
        Implements IDisposable
        Private doc As Document
        Friend Sub New(d As Document)
            doc = d : d.Locks += 1
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            If doc IsNot Nothing Then doc.Locks -= 1 : doc = Nothing
        End Sub
    End Class

    Public Class Document
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor
        Public Property Name As String
        Friend Locks As Integer
        Public Sub New(db As Database, name As String)
            Database = db : Me.Name = name
            Editor = New Editor(Me)
        End Sub
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return Database.TransactionManager
            End Get
        End Property
        Public Function LockDocument() As DocumentLock
            Return New DocumentLock(Me)
        End Function
        Public Function LockMode() As DocumentLockMode
            Return If(Locks > 0, DocumentLockMode.Write, DocumentLockMode.NotLocked)
        End Function
        ''' <summary>Queues the text in front of the input, as if typed; a space or newline ends a word.</summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            ' The three flags are ignored here; in AutoCAD they choose document activation,
            ' wrap-up of an inactive document and command echo.
            StandIn.HostSession.Send(command)
        End Sub
    End Class

    Public Class DocumentCollection
        Implements IEnumerable
        Friend ReadOnly Docs As New List(Of Document)
        Public Property MdiActiveDocument As Document
        Public ReadOnly Property Count As Integer
            Get
                Return Docs.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Docs.GetEnumerator()
        End Function
    End Class

    Public Class Application
        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return Core.Application.DocumentManager
            End Get
        End Property
        ''' <summary>Shows the form without waiting; the host keeps pumping its messages.</summary>
        Public Shared Sub ShowModelessDialog(form As Form)
            form.Show()
        End Sub
        Public Shared Sub ShowModelessDialog(owner As IWin32Window, form As Form)
            ' The owner is ignored in this stub; AutoCAD parents the form to it.
            form.Show()
        End Sub
        Public Shared Function ShowModalDialog(form As Form) As DialogResult
            Return form.ShowDialog()
        End Function
        Public Shared Sub ShowAlertDialog(message As String)
            Core.Application.ShowAlertDialog(message)
        End Sub
        Public Shared Function GetSystemVariable(name As String) As Object
            Return Core.Application.GetSystemVariable(name)
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core

    Public Class Application
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection()
        Public Shared Event Idle As EventHandler
        Friend Shared Sub RaiseIdle()
            RaiseEvent Idle(Nothing, EventArgs.Empty)
        End Sub
        ''' <summary>The alert box prints its text, so that a scripted session never waits on it.</summary>
        Public Shared Sub ShowAlertDialog(message As String)
            StandIn.HostSession.Print(vbLf & "[ALERT] " & message)
        End Sub
        ''' <summary>
        ''' Only CVPORT, fixed at 2, is known, and any other name throws KeyNotFoundException here,
        ''' while AutoCAD reads every system variable live.
        ''' </summary>
        Private Shared ReadOnly SysVars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {{"CVPORT", 2}}
        Public Shared Function GetSystemVariable(name As String) As Object
            Return SysVars(name)
        End Function
    End Class

End Namespace
