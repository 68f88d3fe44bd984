' Buffers daily report records from callers and, on each timer tick, bulk-copies them into a SQL
' Server table chosen by each record's date. Add queues a deep copy under cacheLock. The Elapsed
' handler calls BatchDailyReportStore, which swaps the buffer for an empty list under the same
' lock, then groups the snapshot by calendar day and terminal id. For each day, BeginWrite fills a
' fresh DataTable from GetInitTable through SetValue and sends it with SqlBulkCopy. If a day's
' write fails, BatchWriteData logs that day's records, and they are not put back in the buffer.
Imports System.Data.SqlClient
Imports CommonDll
Imports CommonDll.ClassMyLog
Imports NetLibrary

Public Class ClassWriteDailyReport
    Private mainCache As New List(Of ClassDailyReport) '主任务缓冲
    Private ReadOnly cacheLock As New Object

    ''' <summary>
    ''' Timers.Timer takes its interval in milliseconds and is started here, so flushes begin one
    ''' interval after construction. Elapsed is raised on a thread-pool thread, which is why the
    ''' buffer is shared only under cacheLock.
    ''' </summary>
    Public Sub New(ByVal interval As Integer, dbStr As String)
        With checkTimer
            .Interval = interval
            .Start()
        End With
        databaseConStr = dbStr
    End Sub

    Public Sub Add(ByVal dr As ClassDailyReport)
        Try
            If dr Is Nothing = False Then
                SyncLock cacheLock
                    ' The record is deep-copied, so later changes the caller makes to the same
                    ' object do not alter what is queued. A Nothing argument is ignored.
                    mainCache.Add(DeepCopyByReflect(dr, ""))
                End SyncLock
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "AddDailyReport")
        End Try
    End Sub
    Private databaseConStr As String
    Private WithEvents checkTimer As New Timers.Timer
    Private Sub checkTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        BatchDailyReportStore()
    End Sub
    Public Sub BatchDailyReportStore()
        Try
            If mainCache.Count = 0 Then
                Exit Sub
            End If
            '原始数据复制
            Dim dataCache As New List(Of ClassDailyReport)
            SyncLock cacheLock
                ' The buffer is snapshotted and replaced in one locked step. Records added after
                ' this point go into the new list and wait for the next tick.
                dataCache = DeepCopyByReflect(mainCache, "")
                mainCache = New List(Of ClassDailyReport)
            End SyncLock
            Dim writeCacheTmp = Hashtable.Synchronized(New Hashtable)
            Try
                For Each sm As ClassDailyReport In dataCache
                    ' Every record from the same calendar day maps to one key, whatever its time
                    ' of day, so each day becomes one group and one write.
                    Dim cday As New Date(sm.currentTime.Year, sm.currentTime.Month, sm.currentTime.Day, 0, 0, 1)
                    If writeCacheTmp.ContainsKey(cday) = False Then
                        '如果不包含此天，则新建
                        writeCacheTmp.Add(cday, Hashtable.Synchronized(New Hashtable))
                    End If
                    Dim smCache As Hashtable = writeCacheTmp.Item(cday)
                    ' Only the first record per terminal per day in this batch is kept, in the
                    ' order Add was called. Later records for the same terminal and day are
                    ' dropped.
                    If smCache.ContainsKey(sm.terminalid) = False Then
                        smCache.Add(sm.terminalid, sm)
                        writeCacheTmp.Item(cday) = smCache
                    End If
                Next
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "checkTimer_ElapsedDailyReport1")
            End Try
            Try
                'db cache中每一天是一个hashtable,遍历每一天
                For Each dayCache As DictionaryEntry In writeCacheTmp
                    Dim daycache1 As Hashtable = dayCache.Value
                    Dim cday As Date = dayCache.Key
                    Dim ie As IEnumerator = daycache1.GetEnumerator
                    ' A new table is built for each day because each day is written separately, to
                    ' the destination table that GetTableName derives from that day's date.
                    Dim dt As DataTable = GetInitTable()
                    ' The snapshot has already been taken out of mainCache. Exiting here therefore
                    ' drops this day's group and all remaining groups.
                    If dt Is Nothing Then
                        dataCache = Nothing
                        WriteEntry("datatable出错，退出")
                        Exit Sub
                    End If
                    BatchWriteData(ie, dt, daycache1, cday)
                Next
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "checkTimer_ElapsedDailyReport2")
            End Try
            dataCache = Nothing
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "checkTimer_ElapsedDailyReport")
        End Try
    End Sub
    ''' <summary>
    ''' The ie argument is consumed by BeginWrite. On failure, a fresh enumerator over the day's
    ''' hashtable is used to log every record that was not written.
    ''' </summary>
    Public Sub BatchWriteData(ByVal ie As IEnumerator, ByVal dt As DataTable, writeCacheTmp As Hashtable, writeDate As Date)
        Try
            If BeginWrite(ie, dt, SqlBulkCopyOptions.Default, writeDate) = False Then
                Dim cacheCountBefore As Integer = writeCacheTmp.Count
                ie = writeCacheTmp.GetEnumerator
                WriteEntry("以下内容未写入------------------------------" + Now())
                While ie.MoveNext
                    Dim entry As DictionaryEntry = ie.Current
                    WriteEntry(CType(entry.Value, ClassDailyReport).ToString)
                End While
                WriteEntry("以上内容未写入-------------------------------" + Now())
                ie.Reset()
            Else
                WriteEntry("内容写入完成------------------------------" + Now())
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "BatchWriteData_daily")
        End Try
    End Sub

    ''' <summary>
    ''' Returns False if building rows or the bulk copy throws. A day with no rows returns True
    ''' without contacting the database. SetValue swallows its own errors, so a bad record only
    ''' loses its row.
    ''' </summary>
    Public Function BeginWrite(ByVal ie As IEnumerator, ByVal dt As DataTable,
                                ByVal copyMode As SqlBulkCopyOptions, writeDate As Date) As Boolean
        Try
            While ie.MoveNext
                Dim entry As DictionaryEntry = ie.Current
                Dim sm As ClassDailyReport = entry.Value
                SetValue(sm, dt)
            End While
            If dt.Rows.Count > 0 Then
                Try
                    Using sbc As New SqlClient.SqlBulkCopy(databaseConStr, copyMode)
                        sbc.DestinationTableName = GetTableName(writeDate, EnumTableName.tb_DailyReport, EnumTableStoreType.IndividualDB)
                        ' Setting the batch size to the row count sends the whole day's rows as a
                        ' single batch.
                        sbc.BatchSize = dt.Rows.Count
                        ' Columns are mapped by name, so the DataTable's column order need not
                        ' match the destination table. Columns left out of the mappings are not
                        ' sent.
                        sbc.ColumnMappings.Add("terminalid", "terminalid")
                        sbc.ColumnMappings.Add("currentTime", "currentTime")
                        sbc.ColumnMappings.Add("longititude", "longititude")
                        sbc.ColumnMappings.Add("latitude", "latitude")
                        sbc.ColumnMappings.Add("totalDistance", "totalDistance")
                        sbc.ColumnMappings.Add("dayDistance", "dayDistance")
                        sbc.ColumnMappings.Add("accCount", "accCount")
                        sbc.ColumnMappings.Add("angle", "angle")
                        sbc.ColumnMappings.Add("speed", "speed")
                        sbc.ColumnMappings.Add("dataUsage", "dataUsage")
                        sbc.ColumnMappings.Add("systemTime", "systemTime")
                        sbc.ColumnMappings.Add("endLng", "endLng")
                        sbc.ColumnMappings.Add("endLat", "endLat")
                        sbc.ColumnMappings.Add("endDate", "endDate")
                        sbc.WriteToServer(dt)
                    End Using
                Catch ex As Exception
                    WriteException(ex, TraceEventType.Critical, "BeginWriteDailyReport")
                    Return False
                End Try
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    Public Sub SetValue(ByVal sm As ClassDailyReport, ByVal dt As DataTable)
        Try
            Dim dr As DataRow = dt.NewRow
            ' These index positions must follow the column order in GetInitTable, so adding or
            ' moving a column means changing both methods. Each value is converted to its column's
            ' type, and a failed conversion is logged and the row is skipped.
            dr.Item(0) = sm.terminalid
            dr.Item(1) = sm.totalDistance
            dr.Item(2) = sm.dayDistance
            dr.Item(3) = sm.accCount
            dr.Item(4) = sm.currentTime
            dr.Item(5) = sm.longititude
            dr.Item(6) = sm.latitude
            dr.Item(7) = sm.angle
            dr.Item(8) = sm.speed
            dr.Item(9) = sm.dataUsage
            dr.Item(10) = sm.systemTime
            dr.Item(11) = sm.endLng
            dr.Item(12) = sm.endLat
            dr.Item(13) = sm.endDate

            dt.Rows.Add(dr)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "SetValueDailyReport")
        End Try
    End Sub
    ''' <summary>
    ''' Returns Nothing on failure, and BatchDailyReportStore takes that as the signal to abort the
    ''' whole flush.
    ''' </summary>
    Public Function GetInitTable() As DataTable
        Try
            Dim dt As New DataTable
            With dt.Columns
                .Add(New DataColumn("terminalid", GetType(String)))
                .Add(New DataColumn("totalDistance", GetType(Double)))
                .Add(New DataColumn("dayDistance", GetType(Double)))
                .Add(New DataColumn("accCount", GetType(Integer)))
                .Add(New DataColumn("currentTime", GetType(Date)))
                .Add(New DataColumn("longititude", GetType(Double)))
                .Add(New DataColumn("latitude", GetType(Double)))
                .Add(New DataColumn("angle", GetType(Integer)))
                .Add(New DataColumn("speed", GetType(Integer)))
                .Add(New DataColumn("dataUsage", GetType(Double)))
                .Add(New DataColumn("systemTime", GetType(Date)))
                .Add(New DataColumn("endLng", GetType(Decimal)))
                .Add(New DataColumn("endLat", GetType(Decimal)))
                .Add(New DataColumn("endDate", GetType(Date)))
            End With
            Return dt
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetInitTableDailyReport")
        End Try
        Return Nothing
    End Function
End Class
