Imports System.Collections.Generic
Imports CommonDll
Imports NetLibrary
Imports System.Text
''' <summary>
''' 缓存即将发送的byte命令,每个终端可能有多条命令等待发送
''' *.绑定的事件加[添加,移除缓存],
''' *.向文件缓存中添加一条命令调用的过程:
'''  a)添加内存命令 
'''  b)保存内存文件 
''' </summary>
''' <remarks></remarks>
Public Class ClassByteCmdCache
    ''' <summary>
    ''' 待发送命令缓存
    ''' key 是终端id,value 发送的byte数组命令
    ''' </summary>
    ''' <remarks></remarks>
    Private sendCmdCache As Hashtable = Hashtable.Synchronized(New Hashtable) '服务器未连接时缓存的命令
    ''' <summary>
    ''' 是否开启日志
    ''' </summary>
    ''' <remarks></remarks>
    Private writeLog As Boolean
    ''' <summary>
    ''' The constructor always replaces this path with BaseDirectory, a backslash, memFileName and
    ''' ".data". With the default memFileName the result is the same path as this one.
    ''' </summary>
    Private memFile As String = System.AppDomain.CurrentDomain.BaseDirectory & "\cmdmem.data" '命令数据缓存文件

    ''' <summary>
    ''' memFileName is a bare name without extension. For example, "cmdmem2" gives the path
    ''' BaseDirectory &amp; "\cmdmem2.data". Two instances given the same name read and write the
    ''' same file.
    ''' </summary>
    Public Sub New(ByVal writeLog As Boolean, Optional ByVal memFileName As String = "cmdmem")
        Me.writeLog = writeLog
        memFile = System.AppDomain.CurrentDomain.BaseDirectory & "\" & memFileName & ".data"
    End Sub

    ''' <summary>
    ''' Adds up the queue length of every terminal. A cache with no terminals gives 0, because Sum
    ''' of an empty list is 0.
    ''' </summary>
    Public Function GetCmdCount() As Integer
        Dim lc As New List(Of Integer)
        For Each e As DictionaryEntry In sendCmdCache
            Dim lhcq As LhCmdQueue = e.Value
            lc.Add(lhcq.GetCmdsCount)
        Next
        Return lc.Sum()
    End Function

    ''' <summary>
    ''' Builds "count:N,content:..." with one entry per terminal, each followed by ";". For example,
    ''' terminals holding 2 and 1 queued commands give count:3. LhCmdQueue does not override
    ''' ToString, so each content entry is the nested type's name, not the command bytes. On an
    ''' exception this logs and returns an empty string, not a partial result.
    ''' </summary>
    Public Function GetCmdsList() As String
        Try
            Dim total As Integer = 0
            Dim sb As New StringBuilder
            For Each e As DictionaryEntry In sendCmdCache
                Dim lhcq As LhCmdQueue = e.Value
                total += lhcq.GetCmdsCount
                sb.Append(lhcq.ToString & ";")
            Next

            Return String.Format("count:{0},content:{1}", total, sb.ToString)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCmdsList" & ex.StackTrace)
        End Try
        Return String.Empty
    End Function

#Region "与序列化文件交互"
    ''' <summary>
    ''' 从内存序列化文件中读取待发送缓存命令
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReadMemFile()
        ' A Nothing result is treated as a failed read. In that case the in-memory cache stays as
        ' it was.
        Dim ht As Hashtable = ModuleMem.ReadMemFile2Hashtable(Of Hashtable)(Me.memFile)
        If (ht Is Nothing) Then
            ClassMyLog.WriteEntry("读取文件缓存失败")
            Return
        End If

        ' The loaded table replaces the cache rather than merging into it. Commands added before
        ' this call are dropped.
        sendCmdCache = ht

    End Sub

    ''' <summary>
    ''' 保存内存文件,危险方法,随时小心硬盘空间不足
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveMemFile()
        ' FileMode.Create overwrites the file on each save, so the file holds a snapshot of the
        ' whole cache at this moment. Following the class summary, callers add the command in
        ' memory first and then save. A failed save is only logged; the in-memory cache is
        ' unaffected.
        If ModuleMem.SaveMemFileFromHashtable(Of Hashtable)(Me.memFile, sendCmdCache, "sendCmdCache", IO.FileMode.Create) = False Then
            ClassMyLog.WriteEntry("保存内存文件失败")
        End If
    End Sub
#End Region
#Region "缓存内命令"

    ''' <summary>
    ''' 获取缓存中的指定终端的一组命令
    ''' </summary>
    ''' <param name="terminalid">终端id</param>
    ''' <returns>返回命令列表</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function GetCmdList(ByVal terminalid As String) As String
        Try
            ' An unknown terminal returns Nothing, not an empty string, so callers must check for
            ' Nothing.
            If sendCmdCache.ContainsKey(terminalid) Then
                Return DirectCast(sendCmdCache(terminalid), LhCmdQueue).ToString
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCmdListCache")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' 获取缓存中的指定终端的1条命令
    ''' </summary>
    ''' <param name="terminalid">终端id</param>
    ''' <returns>返回命令</returns>
    ''' <remarks>
    ''' 可能会因为多次发送相同的命令,而导致最终得到的命令是相同的
    ''' 发送完相同的命令后,连续触发两次终端上线事件时,第二次读取的命令将不存在.需在收到第一条终端上线号后删除所有对应的命令
    ''' </remarks>
    Public Function GetCmd(ByVal terminalid As String) As Byte()
        Try
            If sendCmdCache.ContainsKey(terminalid) Then
                ' The command is peeked, not removed. Repeated calls return the same bytes until
                ' RemoveCmd dequeues it, which is why the remarks warn about reading the same
                ' command twice.
                Return DirectCast(sendCmdCache(terminalid), LhCmdQueue).GetFirstCmd
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCmd")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 由主动触发查询的地方调用删除指定终端的所有命令
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <remarks></remarks>
    Public Sub RemoveTerminalNotUseNormally(ByVal tid As String)
        ' Drops the terminal's whole queue at once. Hashtable.Remove does nothing when the key is
        ' absent.
        sendCmdCache.Remove(tid)
    End Sub

    ''' <summary>
    ''' 删除已发送的命令
    ''' </summary>
    ''' <param name="terminalId"></param>
    ''' <param name="cmd"></param>
    ''' <remarks></remarks>
    Public Sub RemoveCmd(ByVal terminalId As String, ByVal cmd As Byte)
        Try
            If sendCmdCache.ContainsKey(terminalId) Then
                ' The queue's RemoveCmd always dequeues its head without comparing cmd. The caller
                ' must therefore have sent the command that GetCmd returned before calling this.
                DirectCast(sendCmdCache(terminalId), LhCmdQueue).RemoveCmd(cmd)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "RemoveCmdCache")
        End Try
    End Sub

    ''' <summary>
    ''' 向指定终端的命令队列中添加命令
    ''' </summary>
    ''' <param name="terminalId">终端id</param>
    ''' <param name="cmd">命令类型号</param>
    ''' <param name="cmdStr">命令</param>
    ''' <remarks>
    ''' 将不存在的终端命令加入命令缓存,将已存在的终端添加新的命令到缓存中
    ''' </remarks>

    Public Sub AddCmd(ByVal terminalId As String, ByVal cmd As Byte, ByVal cmdStr() As Byte)
        Try
            ' A Nothing command is ignored, so queues never hold Nothing. GetFirstCmd returning
            ' Nothing can then only mean an empty queue or an error.
            If cmdStr IsNot Nothing Then
                With sendCmdCache
                    If .ContainsKey(terminalId) Then
                        DirectCast(sendCmdCache(terminalId), LhCmdQueue).AddCmd(cmd, cmdStr)
                    Else
                        ' The first command for a terminal creates its queue. Later commands for
                        ' that terminal are appended in arrival order.
                        Dim lhcq As New LhCmdQueue
                        lhcq.AddCmd(cmd, cmdStr)
                        .Add(terminalId, lhcq)
                    End If
                End With
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddCmdCache")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Queue instances are stored as values in the table that SaveMemFile writes, so this type must
    ''' be serializable for the save to succeed.
    ''' </summary>
    <Serializable()> _
    Private Class LhCmdQueue
        ''' <summary>
        ''' 待发送的命令队列
        ''' </summary>
        ''' <remarks></remarks>
        Private sendCmdCache As New Queue(Of Byte())

        ''' <summary>
        ''' 获取队列中命令个数
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetCmdsCount() As Integer
            Return sendCmdCache.Count
        End Function

        ''' <summary>
        ''' 获取队列中下一个将发送的命令
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetFirstCmd() As Byte()
            Try
                ' The Count check keeps Peek from throwing on an empty queue. An empty queue
                ' returns Nothing directly.
                If sendCmdCache.Count > 0 Then

                    Return sendCmdCache.Peek
                End If
                Return Nothing
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetFirstCmd")
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' 删除最前面的一个命令
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <remarks></remarks>
        Public Sub RemoveCmd(ByVal cmd As Byte)
            Try
                With sendCmdCache
                    ' Dequeue removes the oldest command (first in, first out). On an empty queue
                    ' this does nothing.
                    If .Count > 0 Then
                        .Dequeue()
                    End If
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "RemoveCmd")
            End Try
        End Sub

        ''' <summary>
        ''' 向命令队列中添加命令
        ''' </summary>
        ''' <param name="cmd">命令类型号</param>
        ''' <param name="cmdStr">命令</param>
        ''' <remarks></remarks>
        Public Sub AddCmd(ByVal cmd As Byte, ByVal cmdStr As Object)
            Try
                ' If cmdStr is not a Byte array, the cast throws. The exception is caught and
                ' logged, and nothing is enqueued.
                sendCmdCache.Enqueue(DirectCast(cmdStr, Byte()))
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddCmd")
            End Try
        End Sub
    End Class

End Class
