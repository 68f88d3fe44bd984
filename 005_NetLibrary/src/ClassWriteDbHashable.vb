' Buffers records of type T in memory, grouped under string keys, and bulk-inserts them into a SQL
' Server table on a timer. Add stores a deep copy of each record in mainCache. On each timer tick,
' BatchPlanetdataStore takes a deep-copied snapshot of mainCache under its lock and clears it. It
' then builds an empty DataTable from the destination table's columns that match a property of T.
' BatchWriteData fills the table and bulk-copies it; on failure it splits the keys in halves and
' retries each half, and groups of fewer than five keys that still fail go to failCache. After
' each flush, failCache is appended to a per-day file and cleared; each cache is guarded by a lock
' on itself.
Imports CommonDll
Imports System.IO
Imports System.Reflection
Imports System.Timers

''' <summary>
''' 可哈希数据，写入数据库
''' </summary>
''' <typeparam name="T"></typeparam>
''' <remarks></remarks>
Public Class ClassWriteDbHashable(Of T)
    ''' <summary>
    ''' 主缓存区
    ''' </summary>
    ''' <remarks></remarks>
    Dim mainCache As New ClassHashtableHelper(Of List(Of T))
    ''' <summary>
    ''' 失败缓存区
    ''' </summary>
    ''' <remarks></remarks>
    Dim failCache As New ClassHashtableHelper(Of List(Of T))
    ''' <summary>
    ''' 写缓存定时器
    ''' </summary>
    ''' <remarks></remarks>
    Dim WithEvents checkTimer As New Timers.Timer
    ''' <summary>
    ''' 数据库连接字符串
    ''' </summary>
    ''' <remarks></remarks>
    Dim _dbStr As String = ""
    ''' <summary>
    ''' _tableName is passed with _storeType and the current time to GetTableName whenever the
    ''' schema is read and whenever rows are bulk-copied.
    ''' </summary>
    Dim _tableName As ModuleEnum.EnumTableName
    ''' <summary>
    ''' 主键列名
    ''' </summary>
    ''' <remarks></remarks>
    Dim _mainColId As String = ""
    ''' <summary>
    ''' 存储类型
    ''' </summary>
    ''' <remarks></remarks>
    Dim _storeType As ModuleEnum.EnumTableStoreType
    ''' <summary>
    ''' 初始化
    ''' </summary>
    ''' <param name="interval">缓存写入间隔单位毫秒</param>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <param name="tableName">表名</param>
    ''' <param name="mainColId">主键列名</param>
    ''' <param name="storeType"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal interval As Integer, dbStr As String, ByVal tableName As ModuleEnum.EnumTableName, mainColId As String, ByVal storeType As ModuleEnum.EnumTableStoreType)
        _dbStr = dbStr
        _tableName = tableName
        _mainColId = mainColId
        _storeType = storeType
        With checkTimer
            ' The timer starts in the constructor, so flushes begin as soon as the object exists;
            ' the interval is in milliseconds.
            .Interval = interval
            .Start()
        End With
    End Sub
    ''' <summary>
    ''' 添加记录---仅添加到缓存
    ''' </summary>
    ''' <param name="sm1"></param>
    ''' <param name="mainKey"></param>
    ''' <remarks></remarks>
    Public Sub Add(sm1 As T, mainKey As String)
        Try
            ' A deep copy is buffered so that later changes the caller makes to sm1 do not change
            ' what gets written; when the copy comes back as Nothing, the record is dropped with
            ' no log entry.
            Dim sm As T = ModulePublic.DeepCopyByReflect(Of T)(sm1, "ClassWriteDbHashable")
            If sm Is Nothing Then

            Else
                SyncLock mainCache
                    ' Records that share mainKey gather in one list, which is written back under
                    ' the same key after the new record is appended.
                    Dim slist As List(Of T) = mainCache.GetValue(mainKey)
                    If slist Is Nothing Then
                        slist = New List(Of T)
                    End If
                    slist.Add(sm)
                    mainCache.Add(mainKey, slist, 0)
                End SyncLock
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, String.Format("ClassWriteDbHashable_Add,{0},{1}", mainCache.GetCount, ex.StackTrace))
        End Try
    End Sub
    ''' <summary>
    ''' 检查缓存并批量写入数据库
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub checkTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles checkTimer.Elapsed
        BatchPlanetdataStore()
    End Sub
    ''' <summary>
    ''' 批量写入数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BatchPlanetdataStore()
        Try
            Dim writeCacheTmp As New ClassHashtableHelper(Of List(Of T))
            SyncLock mainCache
                ' Copying and clearing happen under one lock, so a record added at the same time
                ' lands either in this batch or the next; if the copy comes back as Nothing,
                ' mainCache is kept for the next tick.
                writeCacheTmp = ModulePublic.DeepCopyByReflect(Of ClassHashtableHelper(Of List(Of T)))(mainCache, "ClassWriteDbHashable1")
                If writeCacheTmp IsNot Nothing Then
                    ClassMyLog.WriteEntry($"当前缓存数量：{mainCache.GetCount()}")
                    mainCache.Clear()
                End If
            End SyncLock
            If writeCacheTmp Is Nothing Then
                Exit Sub
            End If
            If writeCacheTmp.GetCount = 0 Then
                Exit Sub
            End If
            ' The enumerator yields key and record-list pairs; BeginWrite consumes it, and
            ' BatchWriteData rewinds it when splitting.
            Dim ie As IEnumerator = writeCacheTmp.GetIe
            Dim dt As DataTable = GetInitTable()
            If dt Is Nothing Then
                ' mainCache is already cleared, so the snapshot is appended to the fail file here.
                SyncLock failCache
                    ModuleMem.SaveMemFileFromHashtable(GetFailFile(), writeCacheTmp, "ClassWriteDbHashable_ addfail ", FileMode.Append)
                End SyncLock
                writeCacheTmp = Nothing
                '如果是数据表结构不存在的问题无法修复，防止无限死循环
                ClassMyLog.WriteEntry("ClassWriteDbHashable_ add出错，退出")
                Exit Sub
            End If

            ' Write failures do not propagate from here; groups that are rejected end up in
            ' failCache.
            BatchWriteData(ie, dt, writeCacheTmp, "-writeCache-")

            SyncLock failCache
                If failCache.GetCount > 0 Then
                    ' Failed groups from this flush are appended to today's fail file and dropped
                    ' from memory, so failCache starts each flush empty.
                    ModuleMem.SaveMemFileFromHashtable(GetFailFile(), failCache, "ClassWriteDbHashable_ addfail ", FileMode.Append)
                    ClassMyLog.WriteEntry("failCache:" & failCache.GetCount)
                    failCache.Clear()
                End If
            End SyncLock
            ' The snapshot is cleared only after a write attempt, which occurs only when the
            ' schema was read.
            writeCacheTmp.Clear()
            writeCacheTmp = Nothing
            dt = Nothing
            ClassMyLog.WriteEntry("写入完成")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWriteDbHashable_Elapsed")
        End Try
    End Sub
    ''' <summary>
    ''' 返回存储失败的文件名
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFailFile() As String
        ' There is one fail file per day: the base directory, a backslash, the date in yyyyMMdd
        ' form and a fixed suffix, so every failure on the same day appends to the same file.
        Return System.AppDomain.CurrentDomain.BaseDirectory & "\" & Now.ToString("yyyyMMdd") & "failWriteDb.Mem"
    End Function
    ''' <summary>
    ''' 批量写数据，通过递归实现，假设在写入到数据库过程中不会出现其他错误
    ''' </summary>
    ''' <param name="ie"></param>
    ''' <param name="dt"></param>
    ''' <remarks></remarks>
    Public Sub BatchWriteData(ByVal ie As IEnumerator(Of KeyValuePair(Of String, List(Of T))), ByVal dt As DataTable, writeCacheTmp As ClassHashtableHelper(Of List(Of T)), cacheName As String)
        Try
            ' The whole group is tried first as a single bulk copy.
            If BeginWrite(ie, dt, SqlClient.SqlBulkCopyOptions.Default, "-Default-" & cacheName) = False Then
                Dim icount As Integer = writeCacheTmp.GetCount
                ' A group with fewer than five keys is not split further, and all of its entries
                ' move into failCache. For example, ten failing keys split into 5 and 5; a 5 that
                ' fails splits into 3 and 2; each of those that fails again goes to failCache.
                If icount < 5 Then
                    ie.Reset()
                    SyncLock failCache
                        While ie.MoveNext
                            Dim de As KeyValuePair(Of String, List(Of T)) = ie.Current
                            failCache.Add(de.Key, de.Value, 0)
                        End While
                    End SyncLock
                    Exit Sub
                End If
                Dim ctmp1 As New ClassHashtableHelper(Of List(Of T))
                Dim ctmp2 As New ClassHashtableHelper(Of List(Of T))
                ie.Reset()
                Dim i As Integer = 0
                While ie.MoveNext
                    Dim de As KeyValuePair(Of String, List(Of T)) = ie.Current
                    ' icount / 2 is a floating-point division, so with 5 keys, indexes 0, 1 and 2
                    ' go to the first half and the other two to the second.
                    If i < icount / 2 Then
                        ctmp1.Add(de.Key, de.Value, 0)
                    Else
                        ctmp2.Add(de.Key, de.Value, 0)
                    End If
                    i += 1
                End While
                ie = ctmp1.GetIe
                ' Each half gets a new table, because dt already holds rows filled from the whole
                ' group.
                dt = Me.GetInitTable()
                BatchWriteData(ie, dt, ctmp1, "BatchWriteData1")
                ie = ctmp2.GetIe
                dt = Me.GetInitTable()
                BatchWriteData(ie, dt, ctmp2, "BatchWriteData2")
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchWriteData")
        End Try

    End Sub
    ''' <summary>
    ''' 开始写入
    ''' </summary>
    ''' <param name="ie"></param>
    ''' <param name="dt"></param>
    ''' <param name="copyMode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BeginWrite(ByVal ie As IEnumerator(Of KeyValuePair(Of String, List(Of T))), ByVal dt As DataTable, copyMode As SqlClient.SqlBulkCopyOptions, ext As String) As Boolean
        Try
            ' Each record under each key becomes one row; SetValue skips a record whose row cannot
            ' be built and only logs it.
            While ie.MoveNext
                Dim de As KeyValuePair(Of String, List(Of T)) = ie.Current
                Dim itemList As List(Of T) = de.Value
                For Each sm As T In itemList
                    SetValue(sm, dt)
                Next
            End While
            ' An empty table counts as success, and the database is not contacted.
            If dt.Rows.Count > 0 Then
                Try
                    Using sqlBC As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(_dbStr, copyMode)
                        sqlBC.DestinationTableName = GetTableName(Now, _tableName, _storeType)
                        ' A BatchSize equal to the row count sends all rows in one batch.
                        sqlBC.BatchSize = dt.Rows.Count
                        For i As Integer = 0 To dt.Columns.Count - 1
                            Dim cname As String = dt.Columns(i).ColumnName
                            ' Columns are mapped to destination columns of the same name, with the
                            ' key column left out.
                            If (cname.ToLower = _mainColId.ToLower) Then
                                Continue For
                            End If
                            sqlBC.ColumnMappings.Add(cname, cname)
                        Next i
                        sqlBC.WriteToServer(dt)
                    End Using
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchWriteData1__ " & ext)
                    ' A failed bulk copy returns False, and BatchWriteData then splits or parks
                    ' the group.
                    Return False
                End Try
            End If
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchWriteData2__" & ext)
        End Try
        ' An exception while rows are being built also returns False.
        Return False
    End Function
    ''' <summary>
    ''' 将记录添加到数据表
    ''' </summary>
    ''' <param name="sm"></param>
    ''' <param name="dt"></param>
    ''' <remarks></remarks>
    Public Sub SetValue(sm As T, dt As DataTable)
        Try

            ' Each column except the key is filled from T's property of the same name, read
            ' through ModuleMem.GetDataByPropertyByName.
            Dim dr As DataRow = dt.NewRow
            For i As Integer = 0 To dt.Columns.Count - 1
                Dim clname As String = dt.Columns(i).ColumnName
                If clname.ToLower = _mainColId.ToLower Then
                    Continue For
                End If
                dr(clname) = ModuleMem.GetDataByPropertyByName(Of T)(sm, clname)
            Next i
            ' The row is added only after every column is set, so an exception on any column
            ' leaves the table unchanged.
            dt.Rows.Add(dr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetValue")
        End Try
    End Sub
    ''' <summary>
    ''' 获取写入数据库的表结构
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetInitTable() As DataTable
        Try
            ' The schema comes from the destination table, so columns follow the database's order,
            ' and only columns with a matching property on T are kept.
            Dim dt As DataTable = New DataTable
            Using Scon As IDbConnection = ModuleSql.GetIDbConntion(_dbStr)
                Scon.Open()
                ' select top 1 * is used only for its column names; no row is read.
                Using SDR As IDataReader = ModuleSql.SqlGetReader(Scon, $"select top 1 * from {GetTableName(Now, _tableName, _storeType)}", "GetInitTable")
                    ' Activator.CreateInstance(Of T) needs a public parameterless constructor on
                    ' T; without one, the outer handler logs the error and Nothing is returned.
                    Dim sm As T = Activator.CreateInstance(Of T)()
                    For i As Integer = 0 To SDR.FieldCount - 1
                        Try
                            Dim clname As String = SDR.GetName(i)
                            If clname.ToLower = _mainColId.ToLower Then
                                Continue For
                            End If
                            Dim pi As PropertyInfo = ModuleSql.GetPropertyByPropertyName(Of T)(sm, clname)
                            If pi Is Nothing Then
                                Continue For
                            End If
                            ' An enum property becomes an Integer column; any other property gives
                            ' a column of its own type.
                            If pi.PropertyType.IsEnum Then
                                dt.Columns.Add(New DataColumn(clname, GetType(Integer)))
                            Else
                                dt.Columns.Add(New DataColumn(clname, pi.PropertyType))
                            End If

                        Catch ex As Exception
                            ' A column that fails is logged and left out, and the remaining
                            ' columns are still processed.
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetInitTable1:" & ex.StackTrace)
                        End Try
                    Next i
                End Using

            End Using
            Return dt
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetInitTable2")
        End Try
        ' Nothing tells BatchPlanetdataStore that the schema could not be read, and the snapshot
        ' then goes to the fail file.
        Return Nothing
    End Function

End Class
