''' <summary>
''' Holds the pending commands of one terminal, at most one per command name, and forwards each
''' command's retry and failure events with the terminal's Tid attached. Adding under a name already
''' present unhooks and disposes the older command, so only the newest copy keeps retrying. On
''' failure the event is raised first and the entry is removed afterwards, while Remove disposes the
''' command and stops its timer. Compound steps on the map lock its SyncRoot because command timers
''' call back from other threads.
''' </summary>
Public Class ClassTerminalCommands
    Implements IDisposable
#Region "properties defination"
    ' The list of the commands which require to be sent to the terminal
    Private interval As Integer
    Public Property Tid() As String
        Get
            Return tidValue
        End Get
        Set(value As String)
            Me.tidValue = value
        End Set
    End Property
    Private tidValue As String
    ''' <summary>
    ''' Maps the command name given to Add to its pending ClassSendCommand.
    ''' </summary>
    Private cmdList As Hashtable
    '是否重新发送指令的事件
    Public Event NeedResendCmd(ByVal sender As Object, ByVal tid As String, ByVal csc As ClassSendCommand)
    '发送指令失败的事件
    Public Event SendCmdFailed(ByVal sender As Object, ByVal tid As String, ByVal csc As ClassSendCommand)
#End Region
    Sub New(ByVal t As Integer)
        cmdList = Hashtable.Synchronized(New Hashtable)
        interval = t
    End Sub
    Public Sub Add(ByVal cmd As String, ByVal cmdContent As Object, ByVal cmdSn As String)
        Try
            Dim csc As New ClassSendCommand(interval)
            With csc
                .SendTime = Now
                .Cmd = cmd
                .CmdContent = cmdContent
                .CmdSn = cmdSn
            End With
            ' The second overload stamps SendTime again, so the value set just above is replaced a
            ' moment later.
            Add(cmd, csc)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTerminalCommands_Add")
        End Try
    End Sub
    Public Sub Add(ByVal cmd As String, ByVal csc As ClassSendCommand)
        Try
            If Not cmd Is Nothing Then
                With csc
                    ' SendTime is restamped on every Add, including when the same object is added
                    ' again, but TryCount is not reset. A re-added command that has already asked
                    ' for two resends therefore fails on its second tick afterwards.
                    .SendTime = Now
                End With
                SyncLock cmdList.SyncRoot
                    If Not cmdList.ContainsKey(cmd) Then
                        cmdList.Add(cmd, csc)
                        AddHandler csc.NeedResendCmd, AddressOf BatchNeedResendCmd
                        AddHandler csc.SendCmdFailed, AddressOf BatchSendFailedCmd
                    Else
                        Dim old As ClassSendCommand = cmdList(cmd)
                        ' Adding the identical object again changes nothing in the map, which
                        ' keeps its handlers from being attached twice.
                        If Not old Is csc Then
                            If Not old Is Nothing Then
                                RemoveHandler old.NeedResendCmd, AddressOf BatchNeedResendCmd
                                RemoveHandler old.SendCmdFailed, AddressOf BatchSendFailedCmd
                                ' Disposing stops the old command's timer, so the replaced command
                                ' raises no further events.
                                old.Dispose()
                            End If
                            cmdList(cmd) = csc
                            AddHandler csc.NeedResendCmd, AddressOf BatchNeedResendCmd
                            AddHandler csc.SendCmdFailed, AddressOf BatchSendFailedCmd
                        End If
                    End If
                End SyncLock

            Else
                ' A Nothing name cannot be a Hashtable key, so the command is not stored and the
                ' call is only reported on the console.
                Console.WriteLine("cmd is nothing")
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTerminalCommands_Add1")
        End Try
    End Sub
    Private Sub BatchNeedResendCmd(ByVal sender As Object, ByVal csc As ClassSendCommand)
        RaiseEvent NeedResendCmd(sender, Tid, csc)
    End Sub
    Private Sub BatchSendFailedCmd(ByVal sender As Object, ByVal csc As ClassSendCommand)
        RaiseEvent SendCmdFailed(sender, Tid, csc)
        Try
            ' If a handler already removed the command, its Dispose cleared Cmd and this step is
            ' skipped. Otherwise the entry is dropped without disposing, because the command
            ' disposes itself after raising the event.
            If Not csc.Cmd Is Nothing Then
                SyncLock cmdList.SyncRoot
                    cmdList.Remove(csc.Cmd)
                End SyncLock
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTerminalCommands_BatchSendFailedCmd")
        End Try
    End Sub
    Public Sub Remove(ByVal cmd As String)
        Try
            If Not cmd Is Nothing Then
                SyncLock cmdList.SyncRoot
                    If cmdList.ContainsKey(cmd) Then
                        Dim csc As ClassSendCommand = cmdList(cmd)
                        ' The command is disposed before its entry is dropped, so its timer is
                        ' stopped and released.
                        csc.Dispose()
                        cmdList.Remove(cmd)
                    End If
                End SyncLock
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTerminalCommands_Remove")
        End Try
    End Sub
#Region "dispose pattern"
    ' To detect redundant calls
    Private disposedValue As Boolean ' IDisposable
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                SyncLock cmdList.SyncRoot
                    ' Each pending command is unhooked before it is disposed, so no event from it
                    ' reaches this object during teardown.
                    For Each pending As ClassSendCommand In cmdList.Values
                        If Not pending Is Nothing Then
                            RemoveHandler pending.NeedResendCmd, AddressOf BatchNeedResendCmd
                            RemoveHandler pending.SendCmdFailed, AddressOf BatchSendFailedCmd
                            pending.Dispose()
                        End If
                    Next
                    cmdList.Clear()
                End SyncLock
            End If

            ' After this, Add and Remove fail on the missing map, and the exception is only
            ' written to the log.
            cmdList = Nothing
            interval = 0
            Me.Tid = Nothing

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

End Class
