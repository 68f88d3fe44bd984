Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Loopback ports for the servers the tests start.
''' </summary>
Public Module TestServers
    Public Function FreePort() As Integer
        ' Port 0 lets the system choose a free port. The listener is stopped at once and only the
        ' number is kept.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    Public Sub WaitForPort(port As Integer)
        ' The loop makes up to 100 tries, 100 ms apart, about 10 s in all. A refused connect
        ' throws SocketException and is retried.
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", port)
                    Return
                End Using
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        Throw New TimeoutException($"nothing listens on {port}")
    End Sub
End Module
