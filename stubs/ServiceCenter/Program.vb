' Stand-in for the service center that Pelnera connects to (stubs/ServiceCenter), not the real center.
' A console program: ServiceCenter.exe [port] [dataDir] [positionSeconds] [callsDir]. It listens on 127.0.0.1 at
' the port (7700 unless given, the serverPort of pelnera.ini) and answers each client from the data
' files in dataDir (the Data folder beside the program unless given). The taxi calls it is sent go among
' the center's calls in callsDir, the WebServices stand-in's data\wxopen (unless given, that of its build
' beside this one, stubs/WebServices/bin/Debug), which serves them to 叫车日志.

Imports System.Net
Imports System.Net.Sockets

Public Module Program
    Public Const DefaultPort As Integer = 7700

    Public Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), DefaultPort)
        Dim dataDir As String = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data"))
        Dim positionSeconds As Integer = If(args.Length > 2, CInt(args(2)), 5)
        Dim callsDir As String = If(args.Length > 3, args(3), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "WebServices", "bin", "Debug", "data", "wxopen"))
        Dim data As New CenterData(dataDir, callsDir)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("service center stand-in on 127.0.0.1:{0}, data in {1}", port, dataDir)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Console.WriteLine("client from " & client.Client.RemoteEndPoint.ToString())
            Dim session As New ClientSession(client, data, positionSeconds)
            session.Start()
        Loop
    End Sub
End Module
