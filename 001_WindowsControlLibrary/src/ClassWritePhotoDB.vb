' Buffers photo records per terminal in memory and bulk-writes them to SQL Server on a timer. Add
' deep-copies each photo into a list keyed by TerminalID. On each tick, BatchPlanetdataStore swaps
' the cache for an empty one under cacheLock, copies the taken records into a DataTable shaped by
' GetInitTable, and BeginWrite sends them with SqlBulkCopy. The destination table name is chosen
' from the flush date and the store type. The column order in GetInitTable, the index positions in
' SetValue and the column mappings in BeginWrite must stay in step.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports NetLibrary
Imports CommonDll
Imports System.Data.OleDb
Public Class ClassWritePhotoDB
    ''' <summary>
    ''' Maps TerminalID to a List(Of ClassPhotos). The whole table is replaced on each flush, so Add
    ''' and the swap must both hold cacheLock.
    ''' </summary>
    Dim mainCache As Hashtable = Hashtable.Synchronized(New Hashtable())
    Private ReadOnly cacheLock As New Object
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on thread-pool threads, so a flush can run at the same
    ''' time as Add, or overlap another flush if a write outlasts the interval.
    ''' </summary>
    Dim WithEvents checkTimer As New Timers.Timer

    Dim databaseConStr As String
    Dim _tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType
    Dim _addrStr As String, _src As String = ""

    ''' <summary>
    ''' interval is in milliseconds. The timer starts here, so flushing begins as soon as the object
    ''' is built.
    ''' </summary>
    Public Sub New(ByVal interval As Integer, ByVal dbStr As String, ByVal tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType, ByVal src As String, ByVal addrStr As String)
        With checkTimer
            .Interval = interval
            .Start()
        End With

        _src = src
        _addrStr = addrStr
        _tableStoreType = tableStoreType
        databaseConStr = dbStr
    End Sub
    Public Sub Add(ByVal sm1 As ClassPhotos)
        Try
            ' The deep copy keeps later changes the caller makes to sm1 out of the buffer. If the
            ' copy yields Nothing, the photo is dropped.
            Dim sm As ClassPhotos = ModulePublic.DeepCopyByReflect(Of ClassPhotos)(sm1, "")
            If sm Is Nothing Then Return
            ' Holding cacheLock makes the lookup and the add one step, so two photos for a new
            ' terminal cannot both create a list.
            SyncLock (cacheLock)
                Dim al As List(Of ClassPhotos) = CType(mainCache(sm.TerminalID), List(Of ClassPhotos))
                If al Is Nothing Then
                    al = New List(Of ClassPhotos)
                    al.Add(sm)
                    mainCache.Add(sm.TerminalID, al)
                Else
                    al.Add(sm)
                    mainCache(sm.TerminalID) = al
                End If
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassWriteDB_Add")
        End Try
    End Sub
    Private Sub checkTimer_Elapsed(sender As System.Object, e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Me.BatchPlanetdataStore()
    End Sub

    Public Sub BatchPlanetdataStore()
        Try
            ' The first table only checks that a table can be built. The second one, built below,
            ' is the one that is filled.
            Dim dt As DataTable = Me.GetInitTable
            If dt Is Nothing Then ClassMyLog.WriteEntry("datatable出错，退出") : Return
            Dim cloneMainCach As Hashtable
            SyncLock (cacheLock)
                ' Clone is shallow, so the lists themselves are shared. Because mainCache is
                ' replaced under the same lock, later Adds go to the new table and never touch
                ' these lists.
                cloneMainCach = CType(mainCache.Clone, System.Collections.Hashtable)
                mainCache = Hashtable.Synchronized(New Hashtable())
            End SyncLock
            Dim en As IEnumerator = cloneMainCach.GetEnumerator
            dt = Me.GetInitTable

            ' Passing Now as writeDate picks the destination table by flush time, not by each
            ' photo's SystemTime. The photos taken from the cache are not put back if the write
            ' fails.
            Me.BeginWrite(en, dt, SqlBulkCopyOptions.Default, "Default-photo", Nothing, Now, _tableStoreType, Now)
            cloneMainCach.Clear()
            dt = Nothing

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "BatchPlanetdataStore_checkTimer_Elapsed")
        End Try

    End Sub
    ''' <summary>
    ''' Returns True when there are no rows or the bulk copy succeeds, and False when the copy
    ''' throws. If an earlier step throws, the function ends with no Return and yields False.
    ''' </summary>
    Public Function BeginWrite(ByVal ie As IEnumerator, ByVal dt As DataTable, ByVal copyMode As SqlBulkCopyOptions, ByVal ext As String, ByRef removeKey As Integer, ByRef removeValue As Date, ByVal tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType, ByVal writeDate As Date) As Boolean
        Try
            While ie.MoveNext
                Dim mainCachDE As DictionaryEntry = CType(ie.Current, DictionaryEntry)
                Dim al As List(Of ClassPhotos) = CType(mainCachDE.Value, List(Of ClassPhotos))
                For Each sm As ClassPhotos In al
                    Me.SetValue(sm, dt)
                Next
            End While
            If dt.Rows.Count > 0 Then
                Try
                    Using sqlbc As New SqlBulkCopy(databaseConStr, copyMode)
                        sqlbc.DestinationTableName = NetLibrary.ModulePublicFunction.GetTableName(writeDate, NetLibrary.ModuleEnum.EnumTableName.PhotoData, tableStoreType)
                        ' Setting BatchSize to the row count sends all rows as one batch.
                        sqlbc.BatchSize = dt.Rows.Count
                        ' Mappings are by name, so the destination table must have columns with
                        ' these exact names.
                        sqlbc.ColumnMappings.Add("VehicleSN", "VehicleSN")
                        sqlbc.ColumnMappings.Add("SystemTime", "SystemTime")
                        sqlbc.ColumnMappings.Add("photo", "photo")
                        sqlbc.ColumnMappings.Add("longititude", "longititude")
                        sqlbc.ColumnMappings.Add("latitude", "latitude")
                        sqlbc.ColumnMappings.Add("speed", "speed")
                        sqlbc.ColumnMappings.Add("cameraNo", "cameraNo")
                        sqlbc.ColumnMappings.Add("mmType", "mmType")
                        sqlbc.ColumnMappings.Add("mmFormat", "mmFormat")
                        sqlbc.ColumnMappings.Add("mmSource", "mmSource")
                        sqlbc.ColumnMappings.Add("addr", "addr")

                        sqlbc.WriteToServer(dt)
                        ClassMyLog.WriteEntry(String.Format("{0}写入{1}行", _src, dt.Rows.Count))
                    End Using
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, ext)
                    Return False
                End Try
            End If
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "FireTriggers2" & ext)
        End Try
    End Function
    ''' <summary>
    ''' Writes by position, so the indexes must match the column order in GetInitTable. A record
    ''' that fails is logged and left out, and the rest still go through.
    ''' </summary>
    Public Sub SetValue(ByVal sm As ClassPhotos, ByVal dt As DataTable)
        Try
            Dim dr As DataRow = dt.NewRow
            dr.Item(0) = sm.VehicleSN
            dr.Item(1) = sm.SystemTime
            dr.Item(2) = sm.photo
            dr.Item(3) = sm.longititude
            dr.Item(4) = sm.latitude
            dr.Item(5) = sm.speed
            dr.Item(6) = sm.cameraNo
            dr.Item(7) = sm.mmType
            dr.Item(8) = sm.mmFormat
            dr.Item(9) = sm.mmSource
            dr.Item(10) = sm.addr
            dt.Rows.Add(dr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "SetValueWriteDB")
        End Try
    End Sub
    Public Function GetInitTable() As DataTable
        Try
            Dim dt As New DataTable
            Dim mycolumns() As DataColumn = _
                 {
                         New DataColumn("VehicleSN", GetType(Integer)), _
                          New DataColumn("SystemTime", GetType(Date)), _
                           New DataColumn("photo", GetType(Byte())), _
                           New DataColumn("longititude", GetType(Single)), _
                           New DataColumn("latitude", GetType(Single)), _
                           New DataColumn("speed", GetType(Single)), _
                           New DataColumn("cameraNo", GetType(Integer)), _
                           New DataColumn("mmType", GetType(Byte)), _
                           New DataColumn("mmFormat", GetType(Byte)), _
                           New DataColumn("mmSource", GetType(Byte)), _
                           New DataColumn("addr", GetType(String))
                 }

            dt.Columns.AddRange(mycolumns)
            Return dt

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetInitTable")
        End Try
        Return Nothing
    End Function
End Class
