Imports System.Net
Imports System.Net.Sockets
Imports CommonDll

''' <summary>
''' The UDP socket a terminal server answers its UDP terminals from: Send puts a packet on the
''' wire to the terminal's address and port.
''' </summary>
Public Class ClassUdpServer
    Private udpClient As UdpClient

    ''' <summary>
    ''' Binds the socket to the local port (0 lets the system choose one).
    ''' </summary>
    Public Sub New(Optional ByVal port As Integer = 0)
        udpClient = New UdpClient(port)
    End Sub

    Public Sub Send(ByVal data() As Byte, ByVal ip As String, ByVal port As Integer)
        Try
            If data Is Nothing Then Exit Sub
            udpClient.Send(data, data.Length, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassUdpServer_Send")
        End Try
    End Sub
End Class
