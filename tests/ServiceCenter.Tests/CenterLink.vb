Imports System.Net
Imports System.Net.Sockets
Imports WindowsControlLibrary
Imports NetLibrary

''' <summary>
''' Runs the service center stand-in (stubs/ServiceCenter) as its own process on a free port of this
''' machine, on a copy of its data, so the tests never change the shipped files.
''' </summary>
Public Class StandInCenter
    Implements IDisposable
    Public ReadOnly Port As Integer
    Public ReadOnly DataDir As String
    Private center As Process

    Public Sub New()
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        DataDir = Path.Combine(Path.GetTempPath(), "servicecenter-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(DataDir)
        For Each f In Directory.GetFiles(Path.Combine(here, "Data"))
            File.Copy(f, Path.Combine(DataDir, Path.GetFileName(f)))
        Next
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Start()
    End Sub

    ''' <summary>
    ''' Starts the stand-in, positions every second, and waits until it accepts connections.
    ''' </summary>
    Public Sub Start()
        Dim info As New ProcessStartInfo("mono", String.Format("ServiceCenter.exe {0} ""{1}"" 1", Port, DataDir)) With {
            .UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory,
            .RedirectStandardOutput = True}
        center = Process.Start(info)
        center.BeginOutputReadLine()
        Dim deadline As Date = Now.AddSeconds(30)
        Do
            Try
                Using c As New TcpClient("127.0.0.1", Port)
                End Using
                Return
            Catch ex As SocketException
                Thread.Sleep(200)
            End Try
        Loop While Now < deadline
        Throw New TimeoutException("the service center stand-in did not start")
    End Sub

    Public Sub [Stop]()
        If center IsNot Nothing AndAlso Not center.HasExited Then
            center.Kill()
            center.WaitForExit()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
        Try
            Directory.Delete(DataDir, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

''' <summary>
''' The client side as Pelnera's main form joins it: ClassTcpClient's data goes to
''' ClassMyDataManager.BatchRecData, whose RecNormalCmd gives one message at a time.
''' </summary>
Public Class CenterLink
    Implements IDisposable
    Public WithEvents TcpClientMain As New ClassTcpClient
    Public WithEvents DataManager As New ClassMyDataManager
    Private ReadOnly received As New BlockingCollection(Of String)
    Public ReadOnly Connections As New BlockingCollection(Of Boolean)

    Public Sub New(port As Integer)
        TcpClientMain.Connect("127.0.0.1", port, True)
        If Not WaitConnected(30) Then Throw New TimeoutException("no connection to the stand-in")
    End Sub

    Public Function WaitConnected(seconds As Integer) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        Dim state As Boolean
        Do While Connections.TryTake(state, CInt(Math.Max(0, (deadline - Now).TotalMilliseconds)))
            If state Then Return True
        Loop
        Return False
    End Function

    Private Sub TcpClientMain_ConnectedState(sender As Object, connectState As TcpClientConnState) Handles TcpClientMain.ConnectedState
        Connections.Add(connectState.SocketConnState = EnumConnectState.Connected)
    End Sub

    Private Sub TcpClientMain_DataArrival(sender As Object, ar As TcpClientConnState, data() As Byte) Handles TcpClientMain.DataArrival
        DataManager.BatchRecData(data, ar.Itcp, False)
    End Sub

    Private Sub DataManager_RecNormalCmd(sender As Object, myRecStr As String, srcTcp As Object) Handles DataManager.RecNormalCmd
        received.Add(myRecStr)
    End Sub

    Public Sub Send(message As String)
        TcpClientMain.Send(message)
    End Sub

    ''' <summary>
    ''' The next message whose fields start with the given ones, split on commas as the program
    ''' splits it; other messages are passed over.
    ''' </summary>
    Public Function WaitFor(ParamArray start As String()) As String()
        Dim deadline As Date = Now.AddSeconds(30)
        Dim message As String = Nothing
        Do While received.TryTake(message, CInt(Math.Max(0, (deadline - Now).TotalMilliseconds)))
            Dim fields() As String = message.Split(","c)
            If fields.Length >= start.Length AndAlso start.Select(Function(s, i) fields(i) = s).All(Function(b) b) Then Return fields
        Loop
        Throw New TimeoutException("no message starting " & String.Join(",", start))
    End Function

    ''' <summary>
    ''' The messages from the next one starting with first up to the one starting with last.
    ''' </summary>
    Public Function Collect(first As String(), last As String()) As List(Of String())
        Dim rows As New List(Of String()) From {WaitFor(first)}
        Dim deadline As Date = Now.AddSeconds(30)
        Dim message As String = Nothing
        Do While received.TryTake(message, CInt(Math.Max(0, (deadline - Now).TotalMilliseconds)))
            Dim fields() As String = message.Split(","c)
            If fields(0) <> first(0) AndAlso fields(0) <> last(0) Then Continue Do
            rows.Add(fields)
            If fields.Length >= last.Length AndAlso last.Select(Function(s, i) fields(i) = s).All(Function(b) b) Then Return rows
        Loop
        Throw New TimeoutException("no message starting " & String.Join(",", last))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        TcpClientMain.Dispose()
    End Sub
End Class
