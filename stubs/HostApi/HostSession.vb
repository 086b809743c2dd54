' The stand-in host's own side (not an API of the CAD host): input and output of the command
' line, drawings opened from and saved to DrawingFile's text format, plug-in loading, Idle and the
' typed commands. The host program (stubs/Host) and the tests drive the plug-in through it.
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Namespace StandIn

    Public NotInheritable Class HostSession
        Private Shared ReadOnly Pending As New LinkedList(Of String)
        Private Shared consoleOpen As Boolean
        ''' <summary>Everything printed on the command line, for tests to read.</summary>
        Public Shared ReadOnly Log As New Text.StringBuilder()
        ''' <summary>Commands by upper-case name: the method and the one instance of its class.</summary>
        Private Shared ReadOnly Commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly Instances As New Dictionary(Of Type, Object)
        Public Shared ReadOnly Plugins As New List(Of IExtensionApplication)

        Public Shared Sub Print(text As String)
            SyncLock Log
                Log.Append(text)
            End SyncLock
            Console.Write(text)
        End Sub

        ''' <summary>Adds answers (or command names) to the end of the input.</summary>
        Public Shared Sub Feed(ParamArray lines As String())
            SyncLock Pending
                For Each l In lines
                    Pending.AddLast(l)
                Next
            End SyncLock
        End Sub

        ''' <summary>Puts typed text in front of the input: each word, as if ended by Enter.</summary>
        Friend Shared Sub Send(text As String)
            SyncLock Pending
                Dim words = text.Split({" "c, vbLf(0), vbCr(0)}, StringSplitOptions.RemoveEmptyEntries)
                For i = words.Length - 1 To 0 Step -1
                    Pending.AddFirst(words(i))
                Next
            End SyncLock
        End Sub

        Public Shared Sub ClearInput()
            SyncLock Pending
                Pending.Clear()
            End SyncLock
        End Sub

        ''' <summary>Reads standard input on a background thread until it ends.</summary>
        Public Shared Sub ReadConsole()
            consoleOpen = True
            Dim t As New Threading.Thread(
                Sub()
                    Do
                        Dim l = Console.In.ReadLine()
                        If l Is Nothing Then Exit Do
                        Feed(l)
                    Loop
                    consoleOpen = False
                End Sub) With {.IsBackground = True}
            t.Start()
        End Sub

        ''' <summary>The next line of input, pumping window messages while it waits; Nothing once
        ''' the input has ended.</summary>
        Public Shared Function ReadInput() As String
            Do
                SyncLock Pending
                    If Pending.Count > 0 Then
                        Dim l = Pending.First.Value
                        Pending.RemoveFirst()
                        Return l
                    End If
                End SyncLock
                If Not consoleOpen Then Return Nothing
                System.Windows.Forms.Application.DoEvents()
                Threading.Thread.Sleep(15)
            Loop
        End Function

        ''' <summary>Opens the drawing as the active document (a new empty one when path is Nothing).</summary>
        Public Shared Function OpenDrawing(path As String) As Document
            Dim db = If(path Is Nothing, New Database(True, True), DrawingFile.Load(path))
            db.Filename = If(path, "")
            Dim doc As New Document(db, If(path Is Nothing, "Drawing1.dwg", IO.Path.GetFileName(path)))
            Dim dm = Core.Application.DocumentManager
            dm.Docs.Add(doc)
            dm.MdiActiveDocument = doc
            Return doc
        End Function

        Public Shared Sub SaveDrawing(path As String)
            DrawingFile.Save(Core.Application.DocumentManager.MdiActiveDocument.Database, path)
        End Sub

        Public Shared Sub CloseAll()
            Dim dm = Core.Application.DocumentManager
            dm.Docs.Clear()
            dm.MdiActiveDocument = Nothing
        End Sub

        ''' <summary>Loads the plug-in as the CAD host does: registers its CommandMethods, creates
        ''' each IExtensionApplication and calls Initialize.</summary>
        Public Shared Sub LoadPlugin(path As String)
            LoadPlugin(Assembly.LoadFrom(path))
        End Sub
        Public Shared Sub LoadPlugin(asm As Assembly)
            Dim types As Type()
            Try
                types = asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            End Try
            For Each t In types
                For Each m In t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static)
                    Try
                        For Each a As CommandMethodAttribute In m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                            Commands(a.GlobalName) = m
                        Next
                    Catch ex As IO.FileNotFoundException
                        ' A signature naming WPF types, which Mono lacks: not a command.
                    End Try
                Next
            Next
            For Each t In types
                If GetType(IExtensionApplication).IsAssignableFrom(t) AndAlso Not t.IsAbstract Then
                    Dim app = CType(Activator.CreateInstance(t), IExtensionApplication)
                    Plugins.Add(app)
                    app.Initialize()
                End If
            Next
        End Sub

        Public Shared Sub RaiseIdle()
            Core.Application.RaiseIdle()
        End Sub

        Public Shared ReadOnly Property CommandNames As IEnumerable(Of String)
            Get
                Return Commands.Keys
            End Get
        End Property

        ''' <summary>Runs the named command; False when no loaded plug-in has it. An exception the
        ''' command lets out is printed as the host prints it.</summary>
        Public Shared Function RunCommand(name As String) As Boolean
            Dim m As MethodInfo = Nothing
            If Not Commands.TryGetValue(name, m) Then Return False
            Dim target As Object = Nothing
            If Not m.IsStatic AndAlso Not Instances.TryGetValue(m.DeclaringType, target) Then
                target = Activator.CreateInstance(m.DeclaringType, True)
                Instances(m.DeclaringType) = target
            End If
            Try
                m.Invoke(target, Nothing)
            Catch ex As TargetInvocationException
                Print(vbLf & "; ошибка: " & ex.InnerException.GetType().Name & ": " & ex.InnerException.Message & vbLf)
            End Try
            Return True
        End Function

        ''' <summary>The host's command line: reads command names until the input ends. SAVE [path]
        ''' writes the drawing file; QUIT ends.</summary>
        Public Shared Sub CommandLoop()
            Do
                Print(vbLf & "Command: ")
                Dim l = ReadInput()
                If l Is Nothing Then Exit Do
                Dim words = l.Trim().Split({" "c}, 2, StringSplitOptions.RemoveEmptyEntries)
                If words.Length = 0 Then Continue Do
                Select Case words(0).ToUpperInvariant()
                    Case "QUIT", "EXIT"
                        Exit Do
                    Case "SAVE"
                        Dim db = Core.Application.DocumentManager.MdiActiveDocument.Database
                        Dim target = If(words.Length > 1, words(1), db.Filename)
                        SaveDrawing(target)
                        Print("Сохранено: " & target & vbLf)
                    Case Else
                        If Not RunCommand(words(0)) Then Print("Unknown command """ & words(0).ToUpperInvariant() & """." & vbLf)
                End Select
            Loop
        End Sub
    End Class

End Namespace
