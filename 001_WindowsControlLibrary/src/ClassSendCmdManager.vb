''' <summary>
''' Keeps one ClassTerminalCommands per terminal id and re-raises that terminal's retry and failure
''' events with the id attached, so callers handle every terminal through one object. Commands are
''' added by terminal id, either ready-made or built here from their fields, and removed by id and
''' command name. A failure is passed outward first, and only then is the command dropped from its
''' terminal. Compound steps on the id map lock its SyncRoot, because command timers call back on
''' thread-pool threads.
''' </summary>
Public Class ClassSendCmdManager
    Private cmdList As Hashtable
    ''' <summary>
    ''' Timer interval in milliseconds, handed to every ClassTerminalCommands and ClassSendCommand
    ''' created here.
    ''' </summary>
    Private interval As Integer
    '是否重新发送指令的事件
    Public Event NeedResendCmd(ByVal sender As Object, ByVal tid As String, ByVal csc As ClassSendCommand)
    '发送指令失败的事件
    Public Event SendCmdFailed(ByVal sender As Object, ByVal tid As String, ByVal csc As ClassSendCommand)
    Sub New(ByVal t As Integer)
        cmdList = Hashtable.Synchronized(New Hashtable)
        interval = t
    End Sub
    Public Sub AddCmd(ByVal tid As String, ByVal csc As ClassSendCommand)
        Try
            SyncLock cmdList.SyncRoot
                ' The existence check and the insert share one lock, so two threads adding the
                ' first command for the same id cannot both create a terminal entry.
                If cmdList.ContainsKey(tid) = False Then
                    Dim tc As New ClassTerminalCommands(interval)
                    With tc
                        .Tid = tid
                        .Add(csc.Cmd, csc)
                    End With
                    cmdList.Add(tid, tc)
                    AddHandler tc.NeedResendCmd, AddressOf BatchNeedResendCmd
                    AddHandler tc.SendCmdFailed, AddressOf BatchSendFailedCmd
                Else
                    Dim tc As ClassTerminalCommands = cmdList(tid)
                    tc.Add(csc.Cmd, csc)
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassSendCmdManager_Add")
        End Try
    End Sub
    Private Sub BatchNeedResendCmd(ByVal sender As Object, ByVal tid As String, ByVal csc As ClassSendCommand)
        Try
            RaiseEvent NeedResendCmd(sender, tid, csc)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchNeedResendCmd")
        End Try
    End Sub
    Private Sub BatchSendFailedCmd(ByVal sender As Object, ByVal tid As String, ByVal csc As ClassSendCommand)
        Try
            ' Handlers see the command before it is removed. Remove then disposes it, which clears
            ' its Cmd, so the terminal's own removal after this event returns finds nothing to do.
            RaiseEvent SendCmdFailed(sender, tid, csc)
            SyncLock cmdList.SyncRoot
                Dim tc As ClassTerminalCommands = cmdList(tid)
                tc.Remove(csc.Cmd)
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchSendFailedCmd")
        End Try
    End Sub
    Public Sub AddCmd(ByVal tid As String, ByVal cmd As String, ByVal cmdContent As Object, ByVal cmdSn As String)
        Try
            ' The command's timer starts in its constructor, so the first resend check comes one
            ' interval after this line, not after the command is stored.
            Dim csc As New ClassSendCommand(interval)
            With csc
                .Cmd = cmd
                .CmdContent = cmdContent
                .CmdSn = cmdSn
                .SendTime = Now
            End With
            AddCmd(tid, csc)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassSendCmdManager_Add1")
        End Try
    End Sub
    Public Sub RemoveCmd(ByVal tid As String, ByVal cmd As String)
        Try
            SyncLock cmdList.SyncRoot
                ' An unknown terminal id is ignored.
                If cmdList.ContainsKey(tid) Then
                    Dim tc As ClassTerminalCommands = cmdList(tid)
                    tc.Remove(cmd)
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveCmd")
        End Try
    End Sub
End Class
