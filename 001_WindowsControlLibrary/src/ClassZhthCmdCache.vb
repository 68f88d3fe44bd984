' Queues outgoing commands per terminal in memory and can persist the whole queue to a file beside
' the application and load it back. The outer table maps a terminal id to a ZhthSubCmd, which in
' turn maps a command key to its payload, either a string or a byte array. Callers add payloads
' with AddCmd, read one pending payload with GetCmd, and remove it with RemoveCmd once handled;
' RemoveTerminal drops a terminal's whole queue. ReadMemFile and SaveMemFile replace or write the
' outer table as a whole.
Imports CommonDll
Imports CommonDll.ModuleMem
Public Class ClassZhthCmdCache

    ''' <summary>
    ''' Set from the constructor; none of the methods here read it.
    ''' </summary>
    Dim writeLog As Boolean
    Public Sub New(writeLog As Boolean)
        Me.writeLog = writeLog
    End Sub

    ''' <summary>
    ''' Sums the command count of every terminal; for example, two queued for one terminal and one
    ''' for another gives 3. A terminal whose commands were all removed still has an entry and adds
    ''' 0.
    ''' </summary>
    Function GetCmdCount() As Integer
        Dim count As Integer
        Dim enumator As IEnumerator = sendCmdCache.GetEnumerator
        While enumator.MoveNext
            Dim entry As DictionaryEntry = enumator.Current
            Dim SubCmds As ZhthSubCmd = entry.Value
            count += SubCmds.GetCmdsCount
        End While
        Return count
    End Function

    ''' <summary>
    ''' Builds the same total as GetCmdCount, plus each terminal's listing followed by a semicolon.
    ''' </summary>
    Function GetCmdsList() As String
        Dim count As Integer
        Dim sb As New Text.StringBuilder
        Dim enumator As IEnumerator = sendCmdCache.GetEnumerator
        While enumator.MoveNext
            Dim entry As DictionaryEntry = enumator.Current
            Dim SubCmds As ZhthSubCmd = entry.Value
            count += SubCmds.GetCmdsCount
            sb.Append(SubCmds.ToString + ";")
        End While
        Return String.Format("count:{0},content:{1}", count, sb.ToString)
    End Function

    ''' <summary>
    ''' 读取内存文件
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReadMemFile()
        ' On success the loaded table replaces the current cache entirely; on failure the existing
        ' in-memory cache is kept and only a log entry is written.
        Dim tmp = CommonDll.ModuleMem.ReadMemFile2Hashtable(Of Hashtable)(memFile)
        If tmp Is Nothing Then
            CommonDll.ClassMyLog.WriteEntry("读取文件缓存失败")
        Else
            sendCmdCache = tmp
        End If
    End Sub

    ''' <summary>
    ''' 保存文件
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveMemFile()
        ' FileMode.Create overwrites any earlier file, so the file holds only the current
        ' snapshot.
        If Not SaveMemFileFromHashtable(memFile, sendCmdCache, "sendCmdCache", IO.FileMode.Create) Then
            CommonDll.ClassMyLog.WriteEntry("保存内存文件失败")
        End If
    End Sub

    ''' <summary>
    ''' 获取命令字符串
    ''' </summary>
    ''' <param name="terminalid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCmdList(terminalid As String) As String
        Try
            If sendCmdCache.ContainsKey(terminalid) Then
                Dim subCmds As ZhthSubCmd = sendCmdCache.Item(terminalid)
                Return subCmds.ToString
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCmdListCache")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns one pending payload for the terminal, not the whole set; the choice follows
    ''' Hashtable enumeration order, which is by hash and not by insertion.
    ''' </summary>
    Public Function GetCmd(terminalid As String) As Object
        Try
            If sendCmdCache.ContainsKey(terminalid) Then
                Dim subCmds As ZhthSubCmd = sendCmdCache.Item(terminalid)
                Return subCmds.GetFirstCmd
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCmdListCache")
        End Try
        Return Nothing
    End Function

    Public Sub RemoveTerminal(tid As String)
        sendCmdCache.Remove(tid)
    End Sub

    ''' <summary>
    ''' 删除命令
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <remarks></remarks>
    Public Sub RemoveCmd(terminalId As String, cmd As String)
        Try
            If sendCmdCache.ContainsKey(terminalId) Then
                Dim zcs As ZhthSubCmd = sendCmdCache.Item(terminalId)
                zcs.RemoveCmd(cmd)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "RemoveCmdCache")
        End Try
    End Sub

    ''' <summary>
    ''' 增加命令,如果已经存在,就不增加
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <remarks></remarks>
    Public Sub AddCmd(terminalId As String, cmd As String, cmdStr As Object)
        Try
            If cmdStr IsNot Nothing Then
                With sendCmdCache
                    If .ContainsKey(terminalId) Then
                        Dim zcs As ZhthSubCmd = sendCmdCache.Item(terminalId)
                        zcs.AddCmd(cmd, cmdStr)
                    Else
                        Dim zcs As New ZhthSubCmd
                        zcs.AddCmd(cmd, cmdStr)
                        .Add(terminalId, zcs)
                    End If
                End With
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddCmdCache")
        End Try
    End Sub

    ''' <summary>
    ''' Keys are terminal ids and values are ZhthSubCmd instances; the Synchronized wrapper
    ''' serializes access to the table's individual operations.
    ''' </summary>
    Dim sendCmdCache As Hashtable = Hashtable.Synchronized(New Hashtable())
    Dim memFile As String = System.AppDomain.CurrentDomain.BaseDirectory & "\cmdmem.data"

    ''' <summary>
    ''' Holds one terminal's pending commands. It is marked Serializable, and its instances are the
    ''' values in the table that SaveMemFile hands to the persistence helper.
    ''' </summary>
    <Serializable()>
    Private Class ZhthSubCmd
        ''' <summary>
        ''' Keys are command keys and values are payloads, either a String or a Byte array.
        ''' </summary>
        Dim sendCmdCache As Hashtable = Hashtable.Synchronized(New Hashtable())

        Public Overrides Function ToString() As String
            Return GetCmdsList()
        End Function

        Function GetCmdsCount() As Integer
            Return sendCmdCache.Count
        End Function

        ''' <summary>
        ''' Returns the value of whichever entry the enumerator yields first, or Nothing when the
        ''' table is empty.
        ''' </summary>
        Function GetFirstCmd() As Object
            Try
                Dim enumator As IEnumerator = sendCmdCache.GetEnumerator
                While enumator.MoveNext
                    Dim entry As DictionaryEntry = enumator.Current
                    Return entry.Value
                End While

            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCmdsList")
            End Try
            Return Nothing
        End Function
        Function GetCmdsList() As String
            Try
                Dim enumator As IEnumerator = sendCmdCache.GetEnumerator

                Dim sb As New Text.StringBuilder
                While enumator.MoveNext
                    Dim entry As DictionaryEntry = enumator.Current
                    ' Only String and Byte array payloads are listed; values of any other type are
                    ' silently skipped.
                    If entry.Value.GetType() Is GetType(String) Then
                        sb.Append(String.Format("cmd:{0},cmdStr:{1};", entry.Key, entry.Value))
                    ElseIf entry.Value.GetType() Is GetType(Byte()) Then
                        ' Byte arrays are shown as hyphen-separated hex pairs, for example bytes 1
                        ' and 171 become 01-AB.
                        sb.Append(String.Format("cmd:{0},cmdStr:{1};", entry.Key, BitConverter.ToString(CType(entry.Value, Byte()))))
                    End If
                End While
                Return sb.ToString
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCmdsList")
            End Try
            Return Nothing
        End Function

        Function GetCmd(cmd As String) As Object
            Try
                With sendCmdCache
                    If .ContainsKey(cmd) Then
                        Return .Item(cmd)
                    Else
                        Return Nothing
                    End If
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCmd")
            End Try
            Return Nothing
        End Function

        Sub RemoveCmd(cmd As String)
            Try
                With sendCmdCache
                    If .ContainsKey(cmd) Then
                        Dim c = sendCmdCache.Item(cmd)
                        .Remove(cmd)
                    End If
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "RemoveCmd")
            End Try
        End Sub

        ''' <summary>
        ''' Removing and then adding again amounts to replacing the payload, so each command key
        ''' holds at most one payload.
        ''' </summary>
        Sub AddCmd(cmd As String, cmdStr As Object)
            Try
                With sendCmdCache
                    If Not .ContainsKey(cmd) Then
                        .Add(cmd, cmdStr)
                    Else
                        .Remove(cmd)
                        .Add(cmd, cmdStr)
                    End If
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddCmd")
            End Try
        End Sub
    End Class
End Class
