' Keeps an in-memory cache of info-point records, keyed by terminal ID, and moves those records
' between the cache and the infopoint table. SelectInfoPointByTid reads the cache first and falls
' back to the database. The Boolean overloads of SelectInfoPointByTid and SelectAll fill the
' shared Hashtable from rows built by GetInfoPointFromReader. The other database methods leave the
' cache alone, and UpdateInfoPoint changes it directly. GetGuanWangRoadListFromMemory reads the
' cache (or a passed list), groups points by guanWangNo and chains each group into an order by
' following the nextJings links. Methods taking a connection string open and dispose their own
' connection, while the IDbConnection overloads use an open connection owned by the caller.
Imports System.Data.SqlClient
Imports CommonDll.ClassMyLog
Imports NetLibrary
Public Class ClassInfoPointManager
    ''' <summary>
    ''' Cache of ClassInfoPoint values keyed by terminal ID. Keys written from rows use the trimmed
    ''' TerminalID, but SelectInfoPointByTid and UpdateInfoPoint overwrite under the caller's tid
    ''' when that exact key is already present.
    ''' </summary>
    Private infoPointList As Hashtable
    Public Sub New()
        ' The synchronized wrapper makes each single Hashtable call thread-safe. Multi-step work
        ' such as copying all values still needs SyncLock on SyncRoot, as
        ' GetGuanWangRoadListFromMemory does.
        infoPointList = Hashtable.Synchronized(New Hashtable)
    End Sub

    ''' <summary>
    ''' Returns, for each non-empty guanWangNo, that group's points ordered along their nextJings
    ''' links, keyed by the number in a SortedDictionary, or Nothing if anything throws. For each
    ''' point, the points it names in nextJings are placed relative to it, then the points that name
    ''' it are placed relative to it. Every insertion is guarded by an index lookup, so a
    ''' jingBianHao appears at most once per group.
    ''' </summary>
    Public Function GetGuanWangRoadListFromMemory(_ipList As ClassInfoPoint()) As SortedDictionary(Of String, List(Of ClassInfoPoint))
        Try
            '已局编号为键的进行初始化
            Dim ipList(infoPointList.Count - 1) As ClassInfoPoint
            '如果有传入列表的，就用传入的列表
            If _ipList IsNot Nothing Then
                ' A passed list is used as it is, and the cache is not read at all.
                ipList = _ipList
            Else
                SyncLock infoPointList.SyncRoot
                    ' Resized again inside the lock because the count may have changed since the
                    ' allocation above. CopyTo throws if the array is smaller than the number of
                    ' values copied.
                    ReDim ipList(infoPointList.Count - 1)
                    infoPointList.Values.CopyTo(ipList, 0)
                End SyncLock
            End If

            ' Distinct group numbers in first-seen order. A point whose guanWangNo is Nothing
            ' makes the Length check below throw, which ends in the catch and a Nothing result.
            Dim gwNoArr = ipList.Select(Function(ip) ip.guanWangNo).Distinct.ToList
            ' Keys are unique because they come from the Distinct list, so the Add at the end of
            ' each pass cannot hit a duplicate.
            Dim allGwList As New SortedDictionary(Of String, List(Of ClassInfoPoint))
            '第一步：分离所有的关爱区域
            For Each item In gwNoArr

                ' Points with an empty group number are left out of the result entirely.
                If item.Length > 0 Then

                    ' Both lookups below search only this group, so a nextJings entry that names a
                    ' point of another group is ignored.
                    Dim gwIp = ipList.Select(Function(ip) ip).Where(Function(ip) ip.guanWangNo = item).ToList
                    '第二步：先按next排序
                    Dim sortedGw As New List(Of ClassInfoPoint)
                    ' Example: group A(nextJings B), B(C), C(empty), visited as A, B, C. A with
                    ' next B: the list is empty so A goes in, then B is missing and is inserted
                    ' after A, giving [A,B]; no point names A. B with next C: C is inserted after
                    ' B, giving [A,B,C]; A names B but both are already present. C has no next
                    ' entry and is skipped. Visiting C, B, A instead gives [B,C] first, then A is
                    ' inserted before B, which is the same result.
                    For Each ip In gwIp
                        ' Only the ASCII comma splits here. Entries are trimmed and empty ones are
                        ' skipped, so a point with an empty nextJings never runs either placement
                        ' step itself, and the up step below runs once per non-empty entry.
                        Dim jings As String() = ip.nextJings.Split(",")
                        For Each jj As String In jings
                            '先把不是错误的遍历进，假如A不空，B
                            jj = Trim(jj)
                            If jj.Length > 0 Then
                                ' All group points whose jingBianHao equals the entry are
                                ' returned, and each one is placed in turn.
                                Dim nextIp = GetNextInfoPoint(jj, gwIp)
                                If nextIp IsNot Nothing Then
                                    For Each nextItem In nextIp
                                        'nextItem是后一个,需要知道自己的b和下一个的a是否已经存在另外一个序列中
                                        If sortedGw.Count = 0 Then
                                            '先把a放入 sortedGw,暂时不考虑不通a的问题
                                            sortedGw.Add(ip)
                                        End If

                                        ' If this point is not yet placed, it goes just before its
                                        ' next point when that point is placed. Otherwise the next
                                        ' point is appended to the end and this point stays out
                                        ' for now.
                                        Dim myIndexInGw = GetInfoPointIndexByJingBianHao(ip.jingBianHao, sortedGw)
                                        If myIndexInGw = -1 Then
                                            '自己不存在于当前数组，检查下家是否存在于现有数组
                                            Dim nextIndexInGw = GetInfoPointIndexByJingBianHao(nextItem.jingBianHao, sortedGw)
                                            If nextIndexInGw <> -1 Then
                                                '下家已存在，此时的状况是下家的上家是自己
                                                sortedGw.Insert(nextIndexInGw, ip)
                                            Else
                                                '下家不存在，新增一个
                                                sortedGw.Add(nextItem)
                                            End If
                                        End If

                                        '检查下家是否已经存在现有数组
                                        Dim nextIndexInGw2 = GetInfoPointIndexByJingBianHao(nextItem.jingBianHao, sortedGw)
                                        ' If the next point is still missing and this point is
                                        ' placed, the next point goes directly after it, e.g. [A]
                                        ' with A naming B becomes [A,B].
                                        If nextIndexInGw2 = -1 Then
                                            '不一定
                                            '说明现有数列中不存在下个井的信息,检查自己是否存在
                                            Dim myIndexInGw2 = GetInfoPointIndexByJingBianHao(ip.jingBianHao, sortedGw)
                                            If myIndexInGw2 <> -1 Then
                                                '自己在数列中存在
                                                sortedGw.Insert(myIndexInGw2 + 1, nextItem)
                                            End If
                                        End If
                                    Next
                                End If
                                '第三步，再按up排序
                                Dim upIp = GetUpInfoPoint(ip.jingBianHao, gwIp)
                                ' These are the points whose nextJings lists this point; they
                                ' belong before it in the sequence.
                                If upIp IsNot Nothing Then
                                    For Each upItem In upIp
                                        'upItem是前一个,需要知道自己的a和唯一一个下一个是否已经存在另外一个序列中
                                        If sortedGw.Count = 0 Then
                                            '先把b放入 sortedGw,暂时不考虑不通a的问题
                                            sortedGw.Add(ip)
                                        End If
                                        '检查自己是否存在于数列中
                                        Dim myIndexInGw = GetInfoPointIndexByJingBianHao(ip.jingBianHao, sortedGw)
                                        ' An unplaced point is inserted right after its placed
                                        ' predecessor. If the predecessor is also missing, nothing
                                        ' happens here.
                                        If myIndexInGw = -1 Then
                                            '自己不存在于现数列中,检查上家的位置
                                            Dim upIndexGw = GetInfoPointIndexByJingBianHao(upItem.jingBianHao, sortedGw)
                                            If upIndexGw <> -1 Then
                                                '上家在当前数列中时，插在上家的后面
                                                sortedGw.Insert(upIndexGw + 1, ip)
                                            End If
                                        End If

                                        '检查上家是否已存在于数列中
                                        Dim updx = GetInfoPointIndexByJingBianHao(upItem.jingBianHao, sortedGw)
                                        ' A missing predecessor is inserted at this point's own
                                        ' index, which shifts this point one place later, e.g.
                                        ' [B,C] with A naming B becomes [A,B,C].
                                        If updx = -1 Then
                                            '上家不存在时,检查自己的位置
                                            Dim myIndexInGw2 = GetInfoPointIndexByJingBianHao(ip.jingBianHao, sortedGw)
                                            If myIndexInGw2 <> -1 Then
                                                sortedGw.Insert(myIndexInGw2, upItem)
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next

                    Next


                    ' A point with no links to or from other points of its group is never placed,
                    ' so it is absent from this list.
                    allGwList.Add(item, sortedGw)
                End If
            Next
            Return allGwList
        Catch ex As Exception
            ' Any exception is logged with its stack trace, and the method then returns Nothing
            ' rather than a partial result.
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGuanWangRoadListFromMemory" & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Linear search returning the index of the first entry with this jingBianHao, or -1. The
    ''' ordering code uses it both as a membership test and to find insertion points.
    ''' </summary>
    Public Function GetInfoPointIndexByJingBianHao(jingBianHao As String, sortedGw As List(Of ClassInfoPoint)) As Integer
        For i = 0 To sortedGw.Count - 1
            If sortedGw(i).jingBianHao = jingBianHao Then
                Return i
            End If
        Next
        Return -1
    End Function


    '返回一个列表，只取第一个作参考
    Private Function GetNextInfoPoint(jingBianHao As String, ipList As List(Of ClassInfoPoint)) As List(Of ClassInfoPoint)
        ' Compares exactly, with no trimming of the stored jingBianHao; the caller trims the
        ' requested number.
        Return ipList.Select(Function(ip) ip).Where(Function(ip) ip.jingBianHao = jingBianHao).ToList
    End Function

    '返回一个列表，只取第一个作参考
    Private Function GetUpInfoPoint(jingBianHao As String, ipList As List(Of ClassInfoPoint)) As List(Of ClassInfoPoint)
        ' The nextJings setter stores "," as "，", so both marks separate the numbers.
        Return ipList.Select(Function(ip) ip).Where(Function(ip) ip.nextJings.Split({","c, "，"c}).Select(Function(j) Trim(j)).Contains(jingBianHao)).ToList
    End Function


    ''' <summary>
    ''' Returns the cached point for the trimmed tid and loads it from the database on a miss. With
    ''' isForceDb True, the database is always queried and the cache refreshed first. Returns
    ''' Nothing when no row is found or on error.
    ''' </summary>
    Public Function SelectInfoPointByTid(tid As String, dbStr As String, isForceDb As Boolean) As ClassInfoPoint
        Try
            If isForceDb = False Then
                If infoPointList.ContainsKey(Trim(tid)) Then
                    Return infoPointList.Item(Trim(tid))
                Else
                    ' The Boolean overload stores the row under the existing key tid or under the
                    ' row's trimmed TerminalID. This read by trimmed tid finds it only when one of
                    ' those equals Trim(tid); Hashtable returns Nothing for a missing key.
                    If SelectInfoPointByTid(tid, dbStr) Then
                        Return infoPointList.Item(Trim(tid))
                    Else
                        Return Nothing
                    End If
                End If
            ElseIf SelectInfoPointByTid(tid, dbStr) Then
                Return infoPointList.Item(Trim(tid))
            Else
                Return Nothing
            End If

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "SelectInfoPointByTid")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same cache-first logic as the connection-string overload, but it queries over the caller's
    ''' open connection, which is not closed here.
    ''' </summary>
    Public Function SelectInfoPointByTid(tid As String, sqlCon As IDbConnection, isForceDb As Boolean) As ClassInfoPoint

        Try
            If isForceDb = False Then
                If infoPointList.ContainsKey(Trim(tid)) Then
                    Return infoPointList.Item(Trim(tid))
                Else
                    If SelectInfoPointByTid(tid, sqlCon) Then
                        Return infoPointList.Item(Trim(tid))
                    Else
                        Return Nothing
                    End If
                End If
            ElseIf SelectInfoPointByTid(tid, sqlCon) Then
                Return infoPointList.Item(Trim(tid))
            Else
                Return Nothing
            End If

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "SelectInfoPointByTid")

        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Opens a connection of its own for the cache refresh. On exception it logs and falls off the
    ''' end, so the result is False.
    ''' </summary>
    Public Function SelectInfoPointByTid(tid As String, dbStr As String) As Boolean
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return SelectInfoPointByTid(tid, sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "SelectInfoPointByTid")
        End Try
    End Function

    ''' <summary>
    ''' Replaces the entry if tid is already a key; otherwise adds ip under its TerminalID rather
    ''' than under tid.
    ''' </summary>
    Public Sub UpdateInfoPoint(tid As String, ip As ClassInfoPoint)
        If infoPointList.ContainsKey(tid) Then
            infoPointList.Item(tid) = ip
        Else
            ' Hashtable.Add throws ArgumentException if this TerminalID is already a key, and
            ' nothing here catches it.
            infoPointList.Add(ip.TerminalID, ip)
        End If
    End Sub

    ''' <summary>
    ''' Exact match on the trimmed number. Returns the first row that converts into a point,
    ''' skipping rows that GetInfoPointFromReader rejects, or Nothing when none converts or on
    ''' error. The cache is not touched.
    ''' </summary>
    Public Function GetInfoPointByBianHao(bianHao As String, sqlCon As IDbConnection) As ClassInfoPoint
        Try
            Using command As IDbCommand = sqlCon.CreateCommand
                command.CommandText = "select * from infopoint where jingBianHao=@jingBianHao"
                AddIdbSQLParameter("@jingBianHao", Trim(bianHao), command)
                Using r As IDataReader = command.ExecuteReader
                    While (r.Read)
                        Dim ip As ClassInfoPoint = GetInfoPointFromReader(r)
                        If ip IsNot Nothing Then
                            Return ip
                        End If
                    End While
                End Using
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetInfoPointByBianHao")
        End Try
        Return Nothing
    End Function

    Public Function GetInfoPointListByBianHao(bianHao As String, sqlCon As IDbConnection) As List(Of ClassInfoPoint)
        Try
            Using command As IDbCommand = sqlCon.CreateCommand
                ' Substring match: the number is wrapped in % on the database side, so 12 matches
                ' 012 and 1203. Any % or _ in the input also acts as a LIKE wildcard.
                command.CommandText = "select * from infopoint where jingBianHao like '%' + @jingBianHao + '%'"
                AddIdbSQLParameter("@jingBianHao", Trim(bianHao), command)
                Using r As IDataReader = command.ExecuteReader
                    Dim list As New List(Of ClassInfoPoint)
                    While (r.Read)
                        Dim ip As ClassInfoPoint = GetInfoPointFromReader(r)
                        If ip IsNot Nothing Then
                            list.Add(ip)
                        End If
                    End While
                    ' An empty list means no match; Nothing below means an exception was logged.
                    Return list
                End Using
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetInfoPointListByBianHao")
        End Try
        Return Nothing
    End Function

    Public Function GetInfoPointBySn(sn As Integer, sqlCon As IDbConnection) As ClassInfoPoint
        Try
            ' sn is an Integer, so the concatenated text holds only its sign and decimal digits.
            Dim cmdText As String = "select * from infopoint where sn=" & sn
            Using r As IDataReader = SqlGetReader(sqlCon, cmdText, "GetInfoPointBySn")
                While (r.Read)
                    Dim ip As ClassInfoPoint = GetInfoPointFromReader(r)
                    If ip IsNot Nothing Then
                        Return ip
                    End If
                End While
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetInfoPointBySn")
        End Try
        Return Nothing
    End Function

    Public Function DeleteInfoPointBySn(sn As Integer, sqlCon As IDbConnection) As Integer
        Try
            Dim cmdText As String = "delete from infopoint where sn=" & sn
            ' Returns whatever SqlExecuteNonQuery reports, or -1 when an exception is caught here.
            Return SqlExecuteNonQuery(sqlCon, cmdText)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "DeleteInfoPointBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Database-only lookup on a connection it opens and disposes itself; the cache is neither read
    ''' nor filled.
    ''' </summary>
    Public Function GetInfoPointByTerminalID(terminalid As String, dbStr As String) As ClassInfoPoint
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()

                Return GetInfoPointByTerminalID(terminalid, sqlCon)

            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetInfoPointByTerminalID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Exact match on the trimmed terminal ID. The first row that converts is returned, else
    ''' Nothing.
    ''' </summary>
    Public Function GetInfoPointByTerminalID(terminalid As String, sqlCon As IDbConnection) As ClassInfoPoint
        Try
            Using command As IDbCommand = sqlCon.CreateCommand
                command.CommandText = "select * from infopoint where terminalid=@terminalid"
                AddIdbSQLParameter("@terminalid", Trim(terminalid), command)
                Using r As IDataReader = command.ExecuteReader
                    While (r.Read)
                        Dim ip As ClassInfoPoint = GetInfoPointFromReader(r)
                        If ip IsNot Nothing Then
                            Return ip
                        End If
                    End While
                End Using
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetInfoPointByTerminalID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads every row into a new list and skips rows that fail to convert. Gives an empty list for
    ''' an empty table and Nothing on error.
    ''' </summary>
    Public Function GetInfoPointList(sqlCon As IDbConnection) As List(Of ClassInfoPoint)
        Try
            Dim cmdText As String = "select * from infopoint"
            Using r As IDataReader = SqlGetReader(sqlCon, cmdText, "GetInfoPointList")
                Dim list As New List(Of ClassInfoPoint)
                While (r.Read)
                    Dim ip As ClassInfoPoint = GetInfoPointFromReader(r)
                    If ip IsNot Nothing Then
                        list.Add(ip)
                    End If
                End While
                Return list
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetInfoPointList")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Runs infoPointSelectBytid and caches the first row that converts, returning True. A row that
    ''' fails to convert is logged and the next row is tried. False means no usable row or an error.
    ''' </summary>
    Public Function SelectInfoPointByTid(tid As String, sqlCon As IDbConnection) As Boolean
        Try

            Using command As IDbCommand = sqlCon.CreateCommand

                command.Connection = sqlCon
                command.CommandType = CommandType.StoredProcedure
                command.CommandText = "infoPointSelectBytid"
                With command
                    ' tid is passed untrimmed here, unlike the cache lookups in the calling
                    ' overloads.
                    AddIdbSQLParameter("@TerminalID", tid, command)
                End With

                Using r As IDataReader = command.ExecuteReader
                    While (r.Read)
                        Dim ip As ClassInfoPoint = GetInfoPointFromReader(r)
                        If ip IsNot Nothing Then


                            ' An existing entry under the caller's tid is overwritten in place.
                            ' Otherwise the row is stored under its trimmed TerminalID, and the
                            ' indexer setter adds or replaces without throwing.
                            If infoPointList.ContainsKey(tid) Then
                                infoPointList.Item(tid) = ip
                                WriteEntry(String.Format("从数据库查询：{0},刷新缓存,{1}", tid, ip.ToString))
                            Else
                                infoPointList.Item(ip.TerminalID) = ip
                                WriteEntry(String.Format("从数据库查询：{0},添加缓存{1}", tid, ip.ToString))
                            End If
                            Return True
                        Else
                            WriteEntry(String.Format("从数据库查询：{0},未得到结果", tid))
                        End If
                    End While
                End Using

            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "SelectInfoPointByTid")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Opens and disposes its own connection. On exception it logs and falls off the end, which
    ''' returns False.
    ''' </summary>
    Public Function SelectAll(dbStr As String) As Boolean
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return SelectAll(sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "SelectAll")
        End Try

    End Function

    ''' <summary>
    ''' Reloads the whole cache from InfoPointSelectAll. The cache is cleared before the query, so a
    ''' failure partway leaves it empty or partly filled and returns False. True is returned even
    ''' when the procedure yields no rows.
    ''' </summary>
    Public Function SelectAll(sqlCon As IDbConnection) As Boolean
        Try
            infoPointList.Clear()
            Using command As IDbCommand = sqlCon.CreateCommand
                command.Connection = sqlCon
                command.CommandType = CommandType.StoredProcedure
                command.CommandText = "InfoPointSelectAll"

                Using r As IDataReader = command.ExecuteReader
                    While (r.Read)
                        Dim ip As ClassInfoPoint = GetInfoPointFromReader(r)
                        If (ip Is Nothing) = False Then
                            ' Both branches assign through the indexer, which adds or replaces, so
                            ' rows sharing a TerminalID end with the last one read.
                            If Not infoPointList.ContainsKey(ip.TerminalID) Then
                                infoPointList.Item(ip.TerminalID) = ip
                            Else
                                infoPointList.Item(ip.TerminalID) = ip
                            End If
                        End If
                    End While
                End Using
            End Using
            Return True
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "SelectAll")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Copies the named columns into a new point and trims TerminalID so that it matches the cache
    ''' keys built from it. If any column is missing or its value cannot be assigned, the exception
    ''' is logged and Nothing is returned. Every caller here skips Nothing rows.
    ''' </summary>
    Public Function GetInfoPointFromReader(r As IDataReader) As ClassInfoPoint
        Try
            Dim ip As New ClassInfoPoint
            ip.Lng = r.Item("Lng")
            ip.Lat = r.Item("Lat")
            ip.CreateDate = r.Item("CreateDate")
            ip.Sn = r.Item("Sn")
            ip.TerminalID = Trim(r.Item("TerminalID"))
            ip.addr = r.Item("addr")
            ip.baoJingShen = r.Item("baoJingShen")
            ip.chuanGanQiShen = r.Item("chuanGanQiShen")
            ip.collectDate = r.Item("collectDate")
            ip.collectMan = r.Item("collectMan")
            ip.contactCompany = r.Item("contactCompany")
            ip.contactMan = r.Item("contactMan")
            ip.guanWangNo = r.Item("guanWangNo")
            ip.jingBianHao = r.Item("jingBianHao")
            ip.jingGaiXingHao = r.Item("jingGaiXingHao")
            ip.jingKouDiMianGaoCheng = r.Item("jingKouDiMianGaoCheng")
            ip.jingKouGuanDiGaoCheng = r.Item("jingKouGuanDiGaoCheng")
            ip.jingLeiBie = r.Item("jingLeiBie")
            ip.jingShen = r.Item("jingShen")
            ip.memoInfo = r.Item("memoInfo")
            ip.phone = r.Item("phone")
            ip.alertPhone = r.Item("alertPhone")
            ip.nextJings = r.Item("nextJings")
            ip.extInfo = r.Item("extInfo")
            Return ip
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetInfoPointFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection and updates the row matching ip.Sn; returns False on any exception,
    ''' including a failed open.
    ''' </summary>
    Public Function UpDateDBBySn(ip As ClassInfoPoint, dbstr As String) As Boolean
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbstr)
                sqlCon.Open()
                Return UpDateDBBySn(ip, sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpDateDBBySn")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Sends every field plus sn to infoPointUpdateBySn. True only means the call did not throw,
    ''' not that a row with that sn existed. The cache is not updated.
    ''' </summary>
    Public Function UpDateDBBySn(ip As ClassInfoPoint, sqlCon As IDbConnection) As Boolean
        Try
            Using command As IDbCommand = sqlCon.CreateCommand
                command.Connection = sqlCon
                command.CommandType = CommandType.StoredProcedure
                command.CommandText = "infoPointUpdateBySn"
                With command
                    AddIdbSQLParameter("@Lng", ip.Lng, command)
                    AddIdbSQLParameter("@Lat", ip.Lat, command)
                    AddIdbSQLParameter("@TerminalID", ip.TerminalID, command)
                    AddIdbSQLParameter("@CreateDate", ip.CreateDate, command)
                    AddIdbSQLParameter("@addr", ip.addr, command)
                    AddIdbSQLParameter("@baoJingShen", ip.baoJingShen, command)
                    AddIdbSQLParameter("@chuanGanQiShen", ip.chuanGanQiShen, command)
                    AddIdbSQLParameter("@collectDate", ip.collectDate, command)
                    AddIdbSQLParameter("@collectMan", ip.collectMan, command)
                    AddIdbSQLParameter("@contactCompany", ip.contactCompany, command)
                    AddIdbSQLParameter("@contactMan", ip.contactMan, command)
                    AddIdbSQLParameter("@guanWangNo", ip.guanWangNo, command)
                    AddIdbSQLParameter("@jingBianHao", ip.jingBianHao, command)
                    AddIdbSQLParameter("@jingGaiXingHao", ip.jingGaiXingHao, command)
                    AddIdbSQLParameter("@jingKouDiMianGaoCheng", ip.jingKouDiMianGaoCheng, command)
                    AddIdbSQLParameter("@jingKouGuanDiGaoCheng", ip.jingKouGuanDiGaoCheng, command)
                    AddIdbSQLParameter("@jingLeiBie", ip.jingLeiBie, command)
                    AddIdbSQLParameter("@jingShen", ip.jingShen, command)
                    ' Always sent as 0, not taken from ip.
                    AddIdbSQLParameter("@guanjing", 0, command)
                    AddIdbSQLParameter("@memoInfo", ip.memoInfo, command)
                    AddIdbSQLParameter("@phone", ip.phone, command)
                    AddIdbSQLParameter("@sn", ip.Sn, command)
                    AddIdbSQLParameter("@alertPhone", ip.alertPhone, command)
                    AddIdbSQLParameter("@extInfo", ip.extInfo, command)
                    AddIdbSQLParameter("@nextJings", ip.nextJings, command)
                    .ExecuteNonQuery()
                    Return True
                End With
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpDateDBBySn")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Opens its own connection and updates by terminal ID; returns False on any exception.
    ''' </summary>
    Public Function UpDateDB(ip As ClassInfoPoint, dbstr As String) As Boolean
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbstr)
                sqlCon.Open()
                Return UpDateDB(ip, sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpDateDB")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sends the same fields as UpDateDBBySn except sn and guanjing, and the procedure matches on
    ''' TerminalID. True means only that ExecuteNonQuery did not throw. The cache is left unchanged.
    ''' </summary>
    Public Function UpDateDB(ip As ClassInfoPoint, sqlCon As IDbConnection) As Boolean
        Try

            Using command As IDbCommand = sqlCon.CreateCommand

                command.Connection = sqlCon
                command.CommandType = CommandType.StoredProcedure
                command.CommandText = "infoPointUpdateByTerminalid"   '按终端号更新
                With command
                    AddIdbSQLParameter("@Lng", ip.Lng, command)
                    AddIdbSQLParameter("@Lat", ip.Lat, command)
                    AddIdbSQLParameter("@TerminalID", ip.TerminalID, command)
                    AddIdbSQLParameter("@CreateDate", ip.CreateDate, command)
                    AddIdbSQLParameter("@addr", ip.addr, command)
                    AddIdbSQLParameter("@baoJingShen", ip.baoJingShen, command)
                    AddIdbSQLParameter("@chuanGanQiShen", ip.chuanGanQiShen, command)
                    AddIdbSQLParameter("@collectDate", ip.collectDate, command)
                    AddIdbSQLParameter("@collectMan", ip.collectMan, command)
                    AddIdbSQLParameter("@contactCompany", ip.contactCompany, command)
                    AddIdbSQLParameter("@contactMan", ip.contactMan, command)
                    AddIdbSQLParameter("@guanWangNo", ip.guanWangNo, command)
                    AddIdbSQLParameter("@jingBianHao", ip.jingBianHao, command)
                    AddIdbSQLParameter("@jingGaiXingHao", ip.jingGaiXingHao, command)
                    AddIdbSQLParameter("@jingKouDiMianGaoCheng", ip.jingKouDiMianGaoCheng, command)
                    AddIdbSQLParameter("@jingKouGuanDiGaoCheng", ip.jingKouGuanDiGaoCheng, command)
                    AddIdbSQLParameter("@jingLeiBie", ip.jingLeiBie, command)
                    AddIdbSQLParameter("@jingShen", ip.jingShen, command)
                    AddIdbSQLParameter("@memoInfo", ip.memoInfo, command)
                    AddIdbSQLParameter("@phone", ip.phone, command)
                    AddIdbSQLParameter("@alertPhone", ip.alertPhone, command)
                    AddIdbSQLParameter("@extInfo", ip.extInfo, command)
                    AddIdbSQLParameter("@nextJings", ip.nextJings, command)
                    .ExecuteNonQuery()
                    Return True
                End With
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "UpDateDB")
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Opens its own connection for the insert and returns -1 on any exception, including a failed
    ''' open.
    ''' </summary>
    Public Function WriteToDB(ip As ClassInfoPoint, dbstr As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbstr)
                sqlCon.Open()
                Return WriteToDB(ip, sqlCon)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "WriteToDB")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Inserts through infoPointInsert and returns the procedure's RETURN value. A SqlCommand is
    ''' created directly, so sqlCon must be a SqlConnection. Any other IDbConnection fails on the
    ''' Connection assignment, and the method returns -1.
    ''' </summary>
    Public Function WriteToDB(ip As ClassInfoPoint, sqlCon As IDbConnection) As Integer
        Try
            Using command As New SqlCommand
                command.Connection = sqlCon
                command.CommandType = CommandType.StoredProcedure
                command.CommandText = "infoPointInsert"
                With command
                    AddIdbSQLParameter("@Lng", ip.Lng, command)
                    AddIdbSQLParameter("@Lat", ip.Lat, command)
                    AddIdbSQLParameter("@TerminalID", ip.TerminalID, command)
                    AddIdbSQLParameter("@createDate", ip.CreateDate, command)
                    AddIdbSQLParameter("@addr", ip.addr, command)
                    AddIdbSQLParameter("@baoJingShen", ip.baoJingShen, command)
                    AddIdbSQLParameter("@chuanGanQiShen", ip.chuanGanQiShen, command)
                    AddIdbSQLParameter("@collectDate", ip.collectDate, command)
                    AddIdbSQLParameter("@collectMan", ip.collectMan, command)
                    AddIdbSQLParameter("@contactCompany", ip.contactCompany, command)
                    AddIdbSQLParameter("@contactMan", ip.contactMan, command)
                    AddIdbSQLParameter("@guanWangNo", ip.guanWangNo, command)
                    AddIdbSQLParameter("@jingBianHao", ip.jingBianHao, command)
                    AddIdbSQLParameter("@jingGaiXingHao", ip.jingGaiXingHao, command)
                    AddIdbSQLParameter("@jingKouDiMianGaoCheng", ip.jingKouDiMianGaoCheng, command)
                    AddIdbSQLParameter("@jingKouGuanDiGaoCheng", ip.jingKouGuanDiGaoCheng, command)
                    AddIdbSQLParameter("@jingLeiBie", ip.jingLeiBie, command)
                    AddIdbSQLParameter("@jingShen", ip.jingShen, command)
                    AddIdbSQLParameter("@memoInfo", ip.memoInfo, command)
                    AddIdbSQLParameter("@phone", ip.phone, command)
                    AddIdbSQLParameter("@alertPhone", ip.alertPhone, command)
                    AddIdbSQLParameter("@extInfo", ip.extInfo, command)
                    AddIdbSQLParameter("@nextJings", ip.nextJings, command)
                    '设置一个输出参数
                    .Parameters.Add("@output", SqlDbType.Int)
                    ' ReturnValue direction binds this parameter to the procedure's RETURN value,
                    ' not to an OUTPUT parameter. SQL Server returns 0 when the procedure ends
                    ' without an explicit RETURN value.
                    .Parameters("@output").Direction = ParameterDirection.ReturnValue   '输出
                    .ExecuteNonQuery()
                    ' The value is read only after ExecuteNonQuery completes and is converted
                    ' implicitly to Integer.
                    Return .Parameters("@output").Value
                End With
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "WriteToDB1")
        End Try
        Return -1
    End Function

End Class
