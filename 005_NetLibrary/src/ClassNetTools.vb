' Wraps machine-level Windows operations: running shell commands, rebooting, reading and changing
' the Remote Desktop listening port in the registry, opening or closing Windows Firewall ports
' through its COM manager, and finding a local IPv4 address. RestartComputer works through
' RunCmdInCommandLine, which feeds lines to a hidden cmd.exe. Most methods catch exceptions, log
' them through ClassMyLog and report failure with -1 or False instead of throwing. GetLocalIpV4
' has no such handler.
Imports CommonDll
Public Class ClassNetTools

    ''' <summary>
    ''' Sent to cmd.exe as a reboot with a zero-second delay.
    ''' </summary>
    Private Const restartComputerCmd As String = "shutdown -r -t 0"


    Public Sub RestartComputer()
        Dim str As New List(Of String)
        str.Add(restartComputerCmd)
        RunCmdInCommandLine(str)
    End Sub

    ''' <summary>
    ''' Each string is written as one line to cmd.exe's standard input. Closing that input lets cmd
    ''' reach end of input and exit after the last command. The method returns once the lines are
    ''' written, without waiting for the commands to finish, and a failure to start is logged rather
    ''' than thrown.
    ''' </summary>
    Public Sub RunCmdInCommandLine(cmdList As List(Of String))
        Try
            Using cmdProc As New System.Diagnostics.Process()
            With cmdProc
                With .StartInfo
                    .FileName = "cmd.exe"
                    .UseShellExecute = False
                    .RedirectStandardInput = True
                    .RedirectStandardOutput = True
                    .RedirectStandardError = True
                    .CreateNoWindow = True
                End With
                .Start()
                For Each c In cmdList
                    .StandardInput.WriteLine(c)
                Next
                .StandardInput.Close()
            End With
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "RunCmdInCommandLine")
        End Try
    End Sub

    ''' <summary>
    ''' Returns -1 when the key cannot be opened or reading fails. The registry value is converted
    ''' to Integer on return.
    ''' </summary>
    Public Function GetRemoteDesktopPort() As Integer
        Try
            Using regkey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\Terminal Server\Wds\rdpwd\Tds\tcp", False)
            If Not regkey Is Nothing Then
                Return regkey.GetValue("PortNumber")
            End If
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetRemoteDesktopPort")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Writes the same port to both the RDP driver key and the RDP-Tcp listener key. A missing key
    ''' is skipped and the result is still True. Only an exception, such as denied write access to
    ''' HKLM, gives False.
    ''' </summary>
    Public Function SetRemoteDesktopPort(ByVal tcpPort As Integer) As Boolean
        Try
            Using regkey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\Terminal Server\Wds\rdpwd\Tds\tcp", True)
            If Not regkey Is Nothing Then
                regkey.SetValue("PortNumber", tcpPort)
            End If
            End Using
            Using regkey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\Terminal Server\WinStations\RDP-Tcp", True)
            If Not regkey Is Nothing Then
                regkey.SetValue("PortNumber", tcpPort)
            End If
            End Using
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetRemoteDesktopPort")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Creates the firewall COM objects from their ProgIDs and describes the port as open to all
    ''' scopes. It then adds the port to the current profile's globally open ports unless that port
    ''' and protocol are already listed, returning True in both cases.
    ''' </summary>
    Public Function NetFireWallAddPorts(ByVal name As String, ByVal port As Integer, ByVal protocol As NetFwTypeLib.NET_FW_IP_PROTOCOL_) As Boolean
        Try
            Dim NetFwMgr As NetFwTypeLib.INetFwMgr = Activator.CreateInstance(Type.GetTypeFromProgID("HNetCfg.FwMgr"))

            Dim openPort As NetFwTypeLib.INetFwOpenPort = Activator.CreateInstance(Type.GetTypeFromProgID("HNetCfg.FwOpenPort"))
            With openPort

                .Name = name
                .Port = port
                .Protocol = protocol
                .Scope = NetFwTypeLib.NET_FW_SCOPE_.NET_FW_SCOPE_ALL
                .Enabled = True

            End With

            For Each appl As NetFwTypeLib.INetFwOpenPort In NetFwMgr.LocalPolicy.CurrentProfile.GloballyOpenPorts
                ' The port number and protocol are compared, so an existing entry with another
                ' name still counts as present.
                If openPort.Port = appl.Port AndAlso openPort.Protocol = appl.Protocol Then
                    Return True
                End If
            Next
            NetFwMgr.LocalPolicy.CurrentProfile.GloballyOpenPorts.Add(openPort)
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "NetFireWallAddPorts")

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Removes the entry with this port and protocol from the current profile. Any COM error is
    ''' logged and returns False.
    ''' </summary>
    Public Function NetFireWallRemovePorts(ByVal port As Integer, ByVal protocol As NetFwTypeLib.NET_FW_IP_PROTOCOL_) As Boolean
        Try
            Dim NetFwMgr As NetFwTypeLib.INetFwMgr = Activator.CreateInstance(Type.GetTypeFromProgID("HNetCfg.FwMgr"))

            NetFwMgr.LocalPolicy.CurrentProfile.GloballyOpenPorts.Remove(port, protocol)
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "NetFireWallRemovePorts")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Resolves the host's own name and returns the first InterNetwork (IPv4) address in the list,
    ''' or Nothing when there is none. DNS errors propagate to the caller.
    ''' </summary>
    Public Function GetLocalIpV4() As String
        Dim strHostName As String = System.Net.Dns.GetHostName()
        Dim iphostentry As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName())
        For Each ipaddress As System.Net.IPAddress In iphostentry.AddressList
            If ipaddress.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                Return ipaddress.ToString()
            End If
        Next
        Return Nothing
    End Function

End Class
