' Stand-in of the CAD host's runtime API (Autodesk.AutoCAD.Runtime): plug-in entry points,
' command attributes and the host's exception.
Namespace Autodesk.AutoCAD.Runtime

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    ''' <summary>Marks a method the host runs when the user types its name.</summary>
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

    Public Enum ErrorStatus
        OK = 0
        NullObjectId
        WasErased
        UnknownHandle
        NotInDatabase
        KeyNotFound
        DuplicateRecordName
        InvalidExtents
        NotApplicable
        InvalidInput
        OutOfRange
        InvalidIndex
    End Enum

    Public Class Exception
        Inherits System.Exception
        Public ReadOnly Property ErrorStatus As ErrorStatus
        Public Sub New(status As ErrorStatus)
            MyBase.New(status.ToString())
            ErrorStatus = status
        End Sub
        Public Sub New(status As ErrorStatus, message As String)
            MyBase.New(message)
            ErrorStatus = status
        End Sub
    End Class

End Namespace
