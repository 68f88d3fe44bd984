' Collects ClassWorkState records and writes them on a timer into a per-day work-state table with
' SqlBulkCopy. Add files each record under a running counter sn in mainCache. The timer calls
' BatchDailyReportStore, which swaps mainCache for an empty table and resets sn under cacheLock,
' then gives the old table to BeginWrite. BeginWrite replaces stale dates, fills a table from
' GetInitTable through SetValue and copies it in one batch; a failed copy is only logged, with no
' retry or fail file.
Imports System.Data.SqlClient
Imports System.Data
Imports NetLibrary.Mapx.ModuleMapx
Imports System.Collections.Generic
Imports System.Timers
Imports NetLibrary
Imports System.Threading
Imports System.Security.Permissions
Imports CommonDll
Imports CommonDll.ClassMyLog
Public Class ClassWriteWorkState
    ''' <summary>
    ''' Maps a counter key to the caller's ClassWorkState object itself; BeginWrite may later change
    ''' that object's BeginDate and EndDate.
    ''' </summary>
    Private mainCache As Hashtable = Hashtable.Synchronized(New Hashtable())
    Private ReadOnly cacheLock As New Object()
    Private WithEvents checkTimer As New System.Timers.Timer
    Dim databaseConStr As String
    ''' <summary>
    ''' Next key for Add; it restarts at 0 with each new mainCache, so keys are unique within a
    ''' batch and no record overwrites another.
    ''' </summary>
    Dim sn As Integer = 0
    Public Sub New(ByVal interval As Integer, ByVal dbStr As String)
        With checkTimer
            .Interval = interval
            .Start()
        End With
        databaseConStr = dbStr
    End Sub
    Public Sub Add(dr As ClassWorkState)
        Try
            If dr IsNot Nothing Then
                SyncLock cacheLock
                    ' With sn unique per table this normally finds Nothing; the replace branch
                    ' keeps Add from throwing if the key is already present.
                    Dim o As ClassWorkState = DirectCast(mainCache.Item(sn), ClassWorkState)
                    If o Is Nothing Then
                        mainCache.Add(sn, dr)
                    Else
                        mainCache.Item(sn) = dr
                    End If
                    sn += 1
                End SyncLock
            End If
        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "AddClassWorkState")
        End Try
    End Sub
    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        BatchDailyReportStore()
    End Sub

    Public Sub BatchDailyReportStore()
        Try
            ' Count is read without the lock; a record added just after an empty check waits for
            ' the next tick.
            If mainCache.Count = 0 Then
                Exit Sub
            End If

            Dim preCache As Hashtable = Hashtable.Synchronized(New Hashtable())

            ' Resetting sn together with the swap makes the fresh table start at key 0 while Add
            ' is held off by the same lock.
            SyncLock cacheLock
                preCache = mainCache
                sn = 0
                mainCache = Hashtable.Synchronized(New Hashtable())
            End SyncLock

            Dim ie As IEnumerator = preCache.GetEnumerator()
            ' On Nothing the swapped-out records are dropped.
            Dim dt As DataTable = GetInitTable()

            If dt Is Nothing Then
                preCache = Nothing
                WriteEntry("datatable出错，退出")
                Exit Sub
            End If

            ' successful is not acted on: after a failed write the records are gone, with only
            ' BeginWrite's log entry left.
            Dim successful As Boolean = BeginWrite(ie, dt, SqlBulkCopyOptions.Default)

            preCache = Nothing
            dt = Nothing
        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "checkTimer_ElapsedWorkState")
        End Try
    End Sub
    ''' <summary>
    ''' Returns True if there were no rows or the copy finished, and False if the copy threw
    ''' (logged) or the row loop threw (not logged).
    ''' </summary>
    Public Function BeginWrite(ie As IEnumerator, dt As DataTable, copyMode As SqlBulkCopyOptions) As Boolean
        Try
            While ie.MoveNext

                Dim DictionaryEntry As DictionaryEntry = ie.Current
                Dim sms As ClassWorkState = DirectCast(DictionaryEntry.Value, ClassWorkState)
                ' DateDiff counts minute boundaries: a BeginDate 120 minutes back gives 120 > 100
                ' and becomes the current time, while a future date gives a negative count and is
                ' kept.
                If DateDiff(DateInterval.Minute, sms.BeginDate, Now()) > 100 Then
                    sms.BeginDate = Now()
                End If

                If DateDiff(DateInterval.Minute, sms.EndDate, Now()) > 100 Then
                    sms.EndDate = Now()
                End If
                SetValue(sms, dt)
            End While

            If dt.Rows.Count > 0 Then
                Try
                    Using bulkCopy As SqlBulkCopy = New SqlBulkCopy(databaseConStr, copyMode)
                        ' The day table comes from the write time, not from the record dates.
                        bulkCopy.DestinationTableName = GetTableName(Now(), ModuleEnum.EnumTableName.WorkState, ModuleEnum.EnumTableStoreType.everyday)
                        bulkCopy.BatchSize = dt.Rows.Count
                        With bulkCopy.ColumnMappings
                            .Add("tid", "tid")
                            .Add("beginDate", "beginDate")
                            .Add("endDate", "endDate")
                            .Add("currentWorkState", "currentWorkState")
                            .Add("speed", "speed")
                            .Add("IsPowerOn", "IsPowerOn")
                            .Add("BeginLng", "BeginLng")
                            .Add("BeginLat", "BeginLat")
                            .Add("EndLng", "EndLng")
                            .Add("EndLat", "EndLat")

                            .Add("BeginDistance", "BeginDistance")
                            .Add("EndDistance", "EndDistance")
                            .Add("BeginOil", "BeginOil")
                            .Add("EndOil", "EndOil")
                            .Add("createDate", "createDate")

                        End With
                        bulkCopy.WriteToServer(dt)
                    End Using
                Catch ex As System.Exception
                    WriteException(ex, TraceEventType.Critical, "BeginWriteWorkState")
                    Return False
                End Try
            End If
            Return True
        Catch ex As System.Exception
        End Try
    End Function

    ''' <summary>
    ''' Indexes follow GetInitTable's column order; a value that does not convert to its column type
    ''' is logged and the row is not added.
    ''' </summary>
    Public Sub SetValue(sm As ClassWorkState, dt As DataTable)
        Try

            Dim newDataRow As DataRow = dt.NewRow()
            newDataRow(0) = sm.Tid
            newDataRow(1) = sm.BeginDate
            newDataRow(2) = sm.EndDate
            newDataRow(3) = sm.CurrentWorkState
            newDataRow(4) = sm.speed
            newDataRow(5) = sm.IsPowerOn
            newDataRow(6) = sm.BeginLng
            newDataRow(7) = sm.BeginLat
            newDataRow(8) = sm.EndLng
            newDataRow(9) = sm.EndLat
            newDataRow(10) = sm.BeginDistance

            newDataRow(11) = sm.EndDistance

            newDataRow(12) = sm.BeginOil
            newDataRow(13) = sm.EndOil
            newDataRow(14) = sm.createDate
            dt.Rows.Add(newDataRow)

        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "SetValueWorkState")
        End Try
    End Sub
    ''' <summary>
    ''' Names match BeginWrite's column mappings and order matches SetValue's indexes. Returns
    ''' Nothing on failure, which BatchDailyReportStore checks.
    ''' </summary>
    Public Function GetInitTable() As DataTable
        Try
            Dim dt As New DataTable
            With dt.Columns
                .Add(New DataColumn("tid", GetType(String)))
                .Add(New DataColumn("beginDate", GetType(DateTime)))
                .Add(New DataColumn("endDate", GetType(DateTime)))
                .Add(New DataColumn("currentWorkState", GetType(Integer)))
                .Add(New DataColumn("speed", GetType(Integer)))
                .Add(New DataColumn("IsPowerOn", GetType(Byte)))
                .Add(New DataColumn("BeginLng", GetType(Double)))
                .Add(New DataColumn("BeginLat", GetType(Double)))
                .Add(New DataColumn("EndLng", GetType(Double)))
                .Add(New DataColumn("EndLat", GetType(Double)))
                .Add(New DataColumn("BeginDistance", GetType(Double)))
                .Add(New DataColumn("EndDistance", GetType(Double)))
                .Add(New DataColumn("BeginOil", GetType(Double)))
                .Add(New DataColumn("EndOil", GetType(Double)))
                .Add(New DataColumn("createDate", GetType(DateTime)))

            End With
            Return dt
        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "GetInitTableWorkState")
        End Try
        Return Nothing
    End Function

End Class
