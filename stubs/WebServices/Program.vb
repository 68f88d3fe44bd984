' STAND-IN launcher: starts the local stand-in for the outside web services on 127.0.0.1.
' Usage: mono WebServices.exe [port]   (default 18090). Stops on Enter, or runs until killed when input is closed.
Public Module Program
    Public Sub Main(args As String())
        Dim port = 18090
        If args.Length > 0 Then port = CInt(args(0))
        Dim server As New StandInServer(port)
        server.Start()
        Console.WriteLine("Web services stand-in listening on {0}/", server.BaseAddress)
        If Console.ReadLine() Is Nothing Then Threading.Thread.Sleep(Threading.Timeout.Infinite)
        server.Stop()
    End Sub
End Module
