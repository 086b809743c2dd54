' Stand-in of the CAD host program: loads CData.dll beside it, opens the drawing file named on
' the command line (an empty drawing when none), raises Idle, then runs the command names typed
' on standard input. SAVE [path] writes the drawing back; QUIT or the end of input ends.
Imports StandIn

Module Program
    <STAThread>
    Function Main(args As String()) As Integer
        HostSession.LoadPlugin(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CData.dll"))
        HostSession.RaiseIdle()
        HostSession.OpenDrawing(If(args.Length > 0, args(0), Nothing))
        HostSession.RaiseIdle()
        HostSession.ReadConsole()
        HostSession.CommandLoop()
        Return 0
    End Function
End Module
