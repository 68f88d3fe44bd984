''' <summary>
''' Runs the service center stand-in (stubs/ServiceCenter) as its own process on a free port of this
''' machine, on a copy of its data, so the tests never change the shipped files. The calls it is sent
''' go to a copy of the Web API stand-in's data (stubs/WebServices), which the tests serve from.
''' </summary>
Public Class StandInCenter
    Implements IDisposable
    Public ReadOnly Port As Integer
    Public ReadOnly DataDir As String
    Public ReadOnly WebDataDir As String
    Private center As Process

    Public Sub New()
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        DataDir = Path.Combine(Path.GetTempPath(), "servicecenter-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(DataDir)
        For Each f In Directory.GetFiles(Path.Combine(here, "Data"))
            File.Copy(f, Path.Combine(DataDir, Path.GetFileName(f)))
        Next
        WebDataDir = Path.Combine(DataDir, "web")
        Dim shipped = Path.Combine(here, "data")
        For Each source In Directory.GetFiles(shipped, "*", SearchOption.AllDirectories)
            Dim target = WebDataDir & source.Substring(shipped.Length)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(source, target)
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
        Dim info As New ProcessStartInfo("mono", String.Format("ServiceCenter.exe {0} ""{1}"" 1 ""{2}""", Port, DataDir, Path.Combine(WebDataDir, "wxopen"))) With {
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
