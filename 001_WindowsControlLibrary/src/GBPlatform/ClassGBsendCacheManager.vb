' Keeps commands sent to terminals in a two-level table until they are removed or expire. The
' outer table maps a SIM card to a ClassGBSendCache, which maps serial numbers to
' ClassGBSendCacheBase entries holding the bytes, message id and send time. add files a command
' under its SIM and serial number. GetBySimCardSerialNo looks a command up without removing it,
' and Remove drops it. GetHeadCache returns the oldest pending command, discarding any older than
' ten minutes. SaveMemFile and ReadMemFile write the outer table to a .data file in the
' application folder and load it back.
Imports NetLibrary, CommonDll
Namespace GBPlatform
    ''' <summary>
    ''' Marked Serializable, like the two cache classes below, so the nested table and its entries
    ''' can be serialized together as one object graph.
    ''' </summary>
    <Serializable()>
    Public Class ClassGBsendCacheManager
        ''' <summary>
        ''' Keys are SIM card strings and values their ClassGBSendCache. The check-then-add in add
        ''' runs under SyncRoot, so two callers cannot both create a cache for the same SIM.
        ''' </summary>
        Private gbSendCache As Hashtable = Hashtable.Synchronized(New Hashtable())
        Private memFile As String = System.AppDomain.CurrentDomain.BaseDirectory & "\cmdmem.data"
        ''' <summary>
        ''' The file is memName plus .data in the application base folder, so the default is
        ''' cmdmem.data. Two managers given the same name would overwrite each other's file.
        ''' </summary>
        Public Sub New(Optional memName As String = "cmdmem")
            memFile = System.AppDomain.CurrentDomain.BaseDirectory & "\" & memName & ".data"
        End Sub
        ''' <summary>
        ''' Returns text, not a number: one sim:...,count:...; pair per SIM, joined only by the
        ''' semicolons. For two SIMs with 3 and 1 pending commands the result holds two pairs. The
        ''' lock keeps add from changing the table during the enumeration.
        ''' </summary>
        Public Function GetCount() As String
            Dim cmdsCountStr As String = String.Empty
            SyncLock gbSendCache.SyncRoot
            Dim myHashtableEnumerator As IEnumerator = gbSendCache.GetEnumerator()
            While myHashtableEnumerator.MoveNext()
                If myHashtableEnumerator.Current IsNot Nothing Then
                    Dim test = DirectCast(myHashtableEnumerator.Current, DictionaryEntry)
                    Dim sendCache2 As ClassGBSendCache = DirectCast(test.Value, ClassGBSendCache)
                    Dim simCard As String = CStr(test.Key)
                    cmdsCountStr &= String.Format("sim:{0},count:{1};", simCard, sendCache2.GetCount())
                End If
            End While
            End SyncLock
            Return cmdsCountStr
        End Function
        Public Overrides Function ToString() As String
            Return GetCmdsList()
        End Function
        ''' <summary>
        ''' Counts SIM cards, not commands.
        ''' </summary>
        Public Function GetCmdsCount() As Integer
            Return gbSendCache.Count
        End Function
        ''' <summary>
        ''' If the read fails, a message is logged and the current table stays. If it succeeds, the
        ''' loaded table replaces the current one wholesale, so entries added before the call are
        ''' dropped.
        ''' </summary>
        Public Sub ReadMemFile()
            Dim t = ModuleMem.ReadMemFile2Hashtable(Of Hashtable)(memFile)
            If t Is Nothing Then
                ClassMyLog.WriteEntry("读取文件缓存失败")
                Return
            End If
            gbSendCache = t
        End Sub
        ''' <summary>
        ''' FileMode.Create overwrites any earlier file at memFile.
        ''' </summary>
        Public Sub SaveMemFile()
            If Not ModuleMem.SaveMemFileFromHashtable(Of Hashtable)(memFile, gbSendCache, "sendCmdCache", IO.FileMode.Create) Then
                ClassMyLog.WriteEntry("保存内存文件失败")
            End If
        End Sub
        ''' <summary>
        ''' Formats each entry according to its value's actual type. This enumeration does not take
        ''' the lock. A null value throws on GetType; that or any other exception is logged and
        ''' Nothing is returned.
        ''' </summary>
        Public Function GetCmdsList() As String
            Try
                Dim myHashtableEnumerator As IEnumerator = gbSendCache.GetEnumerator()
                Dim cmdsListStr As Text.StringBuilder = New Text.StringBuilder
                While myHashtableEnumerator.MoveNext()
                    Dim de = DirectCast(myHashtableEnumerator.Current, DictionaryEntry)
                    If de.Value.GetType() Is GetType(ClassGBSendCache) Then
                        Dim cmd As ClassGBSendCache = DirectCast(de.Value, ClassGBSendCache)
                        cmdsListStr.Append(String.Format("cmd:{0},cmdStr:{1};", de.Key, cmd.ToString()))
                    ElseIf de.Value.GetType() Is GetType(String) Then
                        cmdsListStr.Append(String.Format("cmd:{0},cmdStr:{1};", de.Key, de.Value))
                    ElseIf de.Value.GetType() Is GetType(Byte()) Then
                        Dim cmd As Byte() = de.Value
                        cmdsListStr.Append(String.Format("cmd:{0},cmdStr:{1};", de.Key, BitConverter.ToString(cmd)))
                    Else
                        cmdsListStr.Append(String.Format("cmd:{0},cmdStr:{1},type:{2};", de.Key, de.Value.ToString, de.Value.GetType().ToString()))
                    End If
                End While
                Return cmdsListStr.ToString()
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCmdsList")
            End Try
            Return Nothing
        End Function


        ''' <summary>
        ''' The first command for a SIM creates that SIM's per-serial cache. If the serial number is
        ''' already pending for that SIM, ClassGBSendCache.Add ignores the new command, so the first
        ''' bytes and send time are kept.
        ''' </summary>
        Public Sub add(ByVal simCard As String, ByVal sendBytes As Byte(), serialNo As UShort, msgId As UInt32)
            Try
                SyncLock gbSendCache.SyncRoot
                With gbSendCache
                    If .ContainsKey(simCard) Then
                        Dim sendCache2 As ClassGBSendCache = DirectCast(gbSendCache(simCard), ClassGBSendCache)
                        sendCache2.Add(sendBytes, serialNo, msgId)
                    Else
                        Dim sendCache2 As New ClassGBSendCache
                        sendCache2.Add(sendBytes, serialNo, msgId)
                        .Add(simCard, sendCache2)
                    End If
                End With
                End SyncLock
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGBsendCacheManager_add")
            End Try
        End Sub
        ''' <summary>
        ''' 指定sim卡号的头缓存，并未删除
        ''' </summary>
        ''' <param name="simCard">sim卡号</param>
        ''' <param name="serialNo">流水号</param>
        ''' <returns></returns>
        Public Function GetBySimCardSerialNo(simCard As String, serialNo As UShort) As ClassGBSendCacheBase
            Try
                If gbSendCache.ContainsKey(simCard) Then
                    Dim sendCache2 As ClassGBSendCache = DirectCast(gbSendCache(simCard), ClassGBSendCache)
                    Return sendCache2.GetBySerialNo(serialNo)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGBsendCacheManager_GetBySimCardSerialNo")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' 指定sim卡,但需要删除的缓存
        ''' </summary>
        ''' <param name="simCard">sim卡号</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Remove(simCard As String, serialNo As UShort) As Boolean
            Try
                If gbSendCache.ContainsKey(simCard) Then
                    Dim sendCache2 As ClassGBSendCache = DirectCast(gbSendCache(simCard), ClassGBSendCache)
                    Return sendCache2.Remove(serialNo, simCard)
                Else
                    Return False
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGBsendCacheManager_remove")
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Takes the command with the earliest SendTime for the SIM. A command more than 10 minutes
        ''' old is dropped and the search repeats, so the result is the oldest command still fresh.
        ''' For example, a command sent at 10:00:00 and checked at 10:11:00 gives 11 &gt; 10 and is
        ''' removed, while at 10:10:00 it gives 10 and is returned. The result is Nothing when the
        ''' SIM is unknown or all its commands have expired.
        ''' </summary>
        Public Function GetHeadCache(simCard As String) As ClassGBSendCacheBase
            Try
                If gbSendCache.ContainsKey(simCard) Then
                    Dim sendCache2 As ClassGBSendCache = DirectCast(gbSendCache(simCard), ClassGBSendCache)
                    If sendCache2 IsNot Nothing Then
                        Dim cache As ClassGBSendCacheBase = sendCache2.GetHeadCache
                        If cache IsNot Nothing Then
                            If DateDiff(DateInterval.Minute, cache.SendTime, Now) > 10 Then
                                sendCache2.Remove(cache.SerialNo, simCard)
                                ' Each pass removes one expired entry, so the recursion depth is
                                ' at most the number of pending commands for the SIM.
                                Return GetHeadCache(simCard)
                            End If
                            Return cache
                        End If
                    End If
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGBsendCacheManager_GetHeadCache")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' ClassGBSendCache.GetCount returns the count as text, which is converted back to Integer
        ''' here. An unknown SIM gives 0.
        ''' </summary>
        Public Function GetCacheCount(simCard As String) As Integer
            Try
                If gbSendCache.ContainsKey(simCard) Then
                    Dim sendCache2 As ClassGBSendCache = DirectCast(gbSendCache(simCard), ClassGBSendCache)
                    If sendCache2 IsNot Nothing Then
                        Return sendCache2.GetCount
                    End If
                Else
                    Return 0
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCacheCount")
            End Try
            Return 0
        End Function
    End Class
    ''' <summary>
    ''' 通过流水号缓存的流水号序号队列
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Class ClassGBSendCache
        ''' <summary>
        ''' Keys are boxed UShort serial numbers, so lookups must pass a UShort; the same number
        ''' passed as an Integer does not match. Values are ClassGBSendCacheBase entries.
        ''' </summary>
        Private sendCache As Hashtable = Hashtable.Synchronized(New Hashtable())
        Public Sub New()

        End Sub
        ''' <summary>
        ''' The count comes back as a String through implicit conversion, and callers that need a
        ''' number convert it again.
        ''' </summary>
        Public Function GetCount() As String
            Return sendCache.Count
        End Function
        ''' <summary>
        ''' Joins every entry with no separator, in hashtable order, which need not match send
        ''' order.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim strb As Text.StringBuilder = New Text.StringBuilder()
            For Each sendCacheBase As ClassGBSendCacheBase In sendCache.Values
                strb.Append(sendCacheBase.ToString())
            Next
            Return strb.ToString
        End Function
        ''' <summary>
        ''' 获取头指令
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetHeadCache() As ClassGBSendCacheBase
            Try
                If sendCache.Count > 0 Then
                    Dim head As ClassGBSendCacheBase = Nothing
                    For Each v As ClassGBSendCacheBase In sendCache.Values
                        If head Is Nothing OrElse v.SendTime < head.SendTime Then head = v
                    Next
                    Return head
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGBSendCache_GetHeadCache")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' SendTime is stamped with the current time when the entry is added. An existing serial
        ''' number is left as it is, so resending under the same number does not reset its age.
        ''' </summary>
        Public Sub Add(ByVal sendBytes As Byte(), serialNo As UShort, msgId As UInt32)
            Try
                With sendCache
                    If Not .ContainsKey(serialNo) Then
                        .Add(serialNo, New ClassGBSendCacheBase() With {.MsgID = msgId, .SendBytes = sendBytes, .SendTime = Now, .SerialNo = serialNo})
                    End If
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassGBSendCache_Add")
            End Try
        End Sub
        ''' <summary>
        ''' 通过流水号获取发送的缓存指令
        ''' </summary>
        ''' <param name="serialNo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetBySerialNo(serialNo As UShort) As ClassGBSendCacheBase
            If sendCache.ContainsKey(serialNo) Then
                Return sendCache(serialNo)
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' 通过流水号删除缓存指令
        ''' </summary>
        ''' <param name="serialNo">流水号</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Remove(serialNo As UShort, simCard As String) As Boolean
            If sendCache.ContainsKey(serialNo) Then
                sendCache.Remove(serialNo)
                Return True
            End If
            Return False
        End Function
    End Class
    ''' <summary>
    ''' 通过流水号缓存的单个命令实体
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Class ClassGBSendCacheBase
        Private sendBytesValue As Byte()
        ''' <summary>
        ''' Defaults to the creation time; ClassGBSendCache.Add overwrites it with its own Now.
        ''' </summary>
        Private sendTimeValue As Date = Now
        Private msgIdValue As UInt32
        ''' <summary>
        ''' This is also the key under which ClassGBSendCache stores the entry.
        ''' </summary>
        Private serialNoValue As UShort

        Public Sub New()
        End Sub
        ''' <summary>
        ''' SendBytes must be set: BitConverter.ToString throws on a null array, which makes the
        ''' owning cache's ToString fail too.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("msgId:{0},ba:{1},st:{2},sn:{3}", MsgID, BitConverter.ToString(SendBytes), SendTime, SerialNo)
        End Function
#Region "属性"
        Public Property SendBytes As Byte()
            Get
                Return sendBytesValue
            End Get
            Set(value As Byte())
                sendBytesValue = value
            End Set
        End Property

        Public Property SendTime As Date
            Get
                Return sendTimeValue
            End Get
            Set(value As Date)
                sendTimeValue = value
            End Set
        End Property

        Public Property MsgID As UInt32
            Get
                Return msgIdValue
            End Get
            Set(value As UInt32)
                msgIdValue = value
            End Set
        End Property

        Public Property SerialNo As UShort
            Get
                Return serialNoValue
            End Get
            Set(value As UShort)
                serialNoValue = value
            End Set
        End Property

#End Region
    End Class
End Namespace
