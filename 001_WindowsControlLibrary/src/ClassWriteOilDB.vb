' Buffers position and sensor messages per terminal and writes them on a timer into a per-day
' database table with SqlBulkCopy. Add keeps a new message for a terminal only when that
' terminal's last kept message is more than one minute boundary old. The timer calls
' BatchPlanetdataStore, which swaps mainCache for an empty table under mainCacheLock, flattens the
' lists and passes them to BatchWriteData. BatchWriteData fills a DataTable from GetInitTable
' through SetValue and calls BeginWrite. On a failed copy it halves the set recursively until
' groups under five are parked in failCache, whose entries are then appended to the daily file
' from GetFailFile.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Data
Imports NetLibrary.Mapx.ModuleMapx
Imports System.Collections.Generic
Imports System.Timers
Imports NetLibrary
Imports System.Threading
Imports System.Security.Permissions
Imports CommonDll
Imports CommonDll.ClassMyLog
Public Class ClassWriteOilDB
    ''' <summary>
    ''' Maps a terminal ID to a List(Of ClassSendMsg) of kept messages; BatchPlanetdataStore
    ''' replaces the whole table, so every read and swap of the field happens under mainCacheLock.
    ''' </summary>
    Private mainCache As Hashtable = Hashtable.Synchronized(New Hashtable())
    Private ReadOnly mainCacheLock As New Object
    ''' <summary>
    ''' Messages that still failed in a group of fewer than five, keyed like writeCacheTmp; cleared
    ''' after each batch once they are saved to the fail file.
    ''' </summary>
    Private failCache As Hashtable = Hashtable.Synchronized(New Hashtable())
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on pool threads, so a slow batch can overlap the next
    ''' one, and both then share failCache.
    ''' </summary>
    Private WithEvents checkTimer As New System.Timers.Timer
    Dim databaseConStr As String = ""

    ''' <summary>
    ''' interval is in milliseconds; dbStr is the connection string used by every SqlBulkCopy.
    ''' </summary>
    Public Sub New(ByVal interval As Integer, ByVal dbStr As String)
        databaseConStr = dbStr
        With checkTimer
            .Interval = interval
            .Start()
        End With
    End Sub
    Public Sub Add(sm1 As ClassSendMsg)
        Try
            ' The altitude clamp and the SystemTime stamp below are made on the object returned by
            ' DeepCopyByReflect, and that object is what gets cached.
            Dim sm As ClassSendMsg = DeepCopyByReflect(Of ClassSendMsg)(sm1, "")
            SyncLock mainCacheLock
                If sm IsNot Nothing Then
                    ' The altitude column is Int16, so readings at or above Int16.MaxValue are
                    ' stored as 0 instead of failing the row in SetValue.
                    If sm.altitude >= Int16.MaxValue Then
                        sm.altitude = 0
                    End If

                    ' Nothing for a terminal not yet seen; a Nothing MyTerminalID makes the
                    ' Hashtable throw, which the catch only logs.
                    Dim sendMsgList As List(Of ClassSendMsg) = DirectCast(mainCache.Item(sm.MyTerminalID), List(Of ClassSendMsg))
                    If sendMsgList Is Nothing Then
                        sendMsgList = New List(Of ClassSendMsg)
                        ' Only a terminal's first message is stamped here; later ones keep the
                        ' SystemTime they arrived with, and the comparison below reads that value.
                        sm.SystemTime = Now()
                        sendMsgList.Add(sm)
                        mainCache.Add(sm.MyTerminalID, sendMsgList)
                    Else
                        Dim lastTime As DateTime
                        lastTime = sendMsgList(sendMsgList.Count - 1).SystemTime

                        ' DateDiff with DateInterval.Minute counts minute boundaries crossed: with
                        ' lastTime 10:00:30, a message at 10:01:59 gives 1 and is discarded, and
                        ' one at 10:02:00 gives 2 and is kept.
                        If DateDiff(DateInterval.Minute, lastTime, Now()) > 1 Then
                            sendMsgList.Add(sm)
                            mainCache.Item(sm.MyTerminalID) = sendMsgList
                        End If
                    End If
                End If
            End SyncLock

        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "ClassWriteOilDB_Add")
        End Try
    End Sub
    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        BatchPlanetdataStore()
    End Sub

    Public Sub BatchPlanetdataStore()
        Try
            Dim preCache As Hashtable = Hashtable.Synchronized(New Hashtable())

            ' Add takes the same lock, so new messages go into the fresh table while this batch
            ' drains the old one without holding the lock.
            SyncLock mainCacheLock
                preCache = mainCache
                mainCache = Hashtable.Synchronized(New Hashtable())
            End SyncLock

            Dim ie As IEnumerator = preCache.GetEnumerator()

            ' This table only tests that GetInitTable works; on Nothing the swapped-out messages
            ' are dropped. A fresh table is built again below for the write.
            Dim dt As DataTable = GetInitTable()
            If dt Is Nothing Then
                preCache = Nothing
                WriteEntry("datatableOil出错，退出")
                Exit Sub
            End If

            Dim writeCacheTmp As Hashtable = Hashtable.Synchronized(New Hashtable())
            While ie.MoveNext

                Dim DictionaryEntry As DictionaryEntry = ie.Current
                Dim oneData As List(Of ClassSendMsg) = DirectCast(DictionaryEntry.Value, List(Of ClassSendMsg))
                If oneData Is Nothing Then
                    Continue While
                End If

                For Each sms As ClassSendMsg In oneData
                    ' KeyValuePair keys compare by value, so two messages with the same port and
                    ' SystemTime make Add throw; the outer catch logs this and the rest of the
                    ' batch, including the fail-file step, is skipped.
                    writeCacheTmp.Add(New KeyValuePair(Of Integer, DateTime)(sms.MyRemotePort, sms.SystemTime), sms)
                Next
            End While

            ie = writeCacheTmp.GetEnumerator
            dt = GetInitTable()

            BatchWriteData(ie, dt, writeCacheTmp, "writeOilCacheTmp")

            ' The file is written only when something failed; FileMode.Append adds each batch's
            ' failures to that day's file.
            If failCache.Count > 0 Then
                ModuleMem.SaveMemFileFromHashtable(Of Hashtable)(GetFailFile(), failCache, "BatchOilPlanetDataStore", FileMode.Append)
                WriteEntry("failOilCache:" & failCache.Count)
                failCache.Clear()
            End If

            preCache.Clear()
            preCache = Nothing
            writeCacheTmp = Nothing
            dt = Nothing

        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "BatchOilPlanetdataStore_checkTimer_Elapsed")
        End Try

    End Sub

    Public Function GetFailFile() As String
        ' Gives one file per calendar day in the application base directory, named from the
        ' current date in yyyyMMdd form; the date is taken at save time, not at arrival.
        Return AppDomain.CurrentDomain.BaseDirectory & "\" & Now.ToString("yyyyMMdd") & "failOilPlanet.Mem"
    End Function

    ''' <summary>
    ''' If the bulk copy fails, splits the set so good rows still reach the database and failing
    ''' ones end up isolated in failCache. writeCacheTmp must hold the same entries as ie, since its
    ''' Count decides the split.
    ''' </summary>
    Public Sub BatchWriteData(ie As System.Collections.IEnumerator, dt As DataTable, writeCacheTmp As Hashtable, cacheName As String)

        Try
            Dim successful As Boolean = BeginWrite(ie, dt, SqlBulkCopyOptions.Default, "Default-Oil" & cacheName)
            If successful = False Then
                Dim cacheDataCount As Integer = writeCacheTmp.Count
                ' Groups below five are not split further: all their entries go to failCache, good
                ' ones included.
                If cacheDataCount < 5 Then
                    ' Reset is needed because BeginWrite has already run the enumerator to its
                    ' end.
                    ie.Reset()
                    While ie.MoveNext
                        Dim DictionaryItem As DictionaryEntry = ie.Current
                        failCache.Add(DictionaryItem.Key, DictionaryItem.Value)
                    End While
                Else
                    Dim twoCache1 As Hashtable = Hashtable.Synchronized(New Hashtable())
                    Dim twoCache2 As Hashtable = Hashtable.Synchronized(New Hashtable())
                    ie.Reset()
                    Dim count As Integer = 0
                    While ie.MoveNext
                        Dim DictionaryItem As DictionaryEntry = ie.Current

                        ' Splits by enumeration order: 12 entries use count < 6, giving 6 and 6,
                        ' which fail again as 3 and 3 and are parked; 7 entries use count < 3.5,
                        ' giving 4 and 3.
                        If count < cacheDataCount / 2 Then
                            twoCache1.Add(DictionaryItem.Key, DictionaryItem.Value)
                        Else
                            twoCache2.Add(DictionaryItem.Key, DictionaryItem.Value)
                        End If
                        count += 1
                    End While

                    ' Each half needs a new table, because the failed one still holds every row.
                    ie = twoCache1.GetEnumerator
                    dt = GetInitTable()
                    BatchWriteData(ie, dt, twoCache1, "BatchOilWriteData-writeCacheTmp1")

                    ie = twoCache2.GetEnumerator
                    dt = GetInitTable()

                    BatchWriteData(ie, dt, twoCache2, "BatchOilWriteData-writeCacheTmp2")

                End If
            End If

        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "BatchOilWriteData")
        End Try
    End Sub
    ''' <summary>
    ''' Adds one row per ClassSendMsg in ie and bulk copies the table. Returns True when there were
    ''' no rows or the copy finished, and False when the copy or the row loop threw; ext tells the
    ''' calls apart in the log.
    ''' </summary>
    Public Function BeginWrite(ie As IEnumerator, dt As DataTable, copyMode As SqlBulkCopyOptions, ext As String) As Boolean
        Try
            While ie.MoveNext

                Dim DictionaryEntry As DictionaryEntry = ie.Current
                Dim sms As ClassSendMsg = DirectCast(DictionaryEntry.Value, ClassSendMsg)
                ' SetValue logs and skips a message it cannot convert, so such a message is
                ' neither written nor put in failCache.
                SetValue(sms, dt)
            End While

            If dt.Rows.Count > 0 Then
                Try
                    Using bulkCopy As SqlBulkCopy = New SqlBulkCopy(databaseConStr, copyMode)
                        ' The day table is picked from the write time, so messages cached before
                        ' midnight and written after it go into the next day's table.
                        bulkCopy.DestinationTableName = GetTableName(Now(), ModuleEnum.EnumTableName.SendMsgTable, ModuleEnum.EnumTableStoreType.everyday)
                        ' With one batch, a bad row makes WriteToServer throw for the whole call,
                        ' which is what lets BatchWriteData's halving narrow it down.
                        bulkCopy.BatchSize = dt.Rows.Count
                        ' Source names must equal the column names from GetInitTable.
                        With bulkCopy.ColumnMappings
                            .Add("VehicleSN", "VehicleSN")
                            .Add("SystemTime", "SystemTime")
                            .Add("IsNavigation", "IsNavigation")
                            .Add("PlanetTime", "PlanetTime")
                            .Add("Longitude", "Longitude")
                            .Add("Latitude", "Latitude")
                            .Add("Speed", "Speed")
                            .Add("Direction", "Direction")
                            .Add("EnterArea", "EnterArea")
                            .Add("LeaveArea", "LeaveArea")
                            .Add("AreaName", "AreaName")
                            .Add("oil", "oil")
                            .Add("BigLongitude", "BigLongitude")
                            .Add("mile", "mile")
                            .Add("BigLatitude", "BigLatitude")
                            .Add("AreaOverSpeed", "AreaOverSpeed")
                            .Add("OverSpeed", "OverSpeed")
                            .Add("Alert", "Alert")
                            .Add("CutElectricity", "CutElectricity")
                            .Add("LowerVoltage", "LowerVoltage")
                            .Add("ConnectedElectricity", "ConnectedElectricity")
                            .Add("LoadedOn", "LoadedOn")
                            .Add("PowerOn", "PowerOn")
                            .Add("temp", "temp")
                            .Add("altitude", "altitude")
                            .Add("voltage", "voltage")
                        End With
                        bulkCopy.WriteToServer(dt)
                    End Using
                Catch ex As System.Exception
                    WriteException(ex, TraceEventType.Critical, "FireOilTriggers " & ext)
                    Return False
                End Try
            End If
            Return True
        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "FireOilTriggers2" & ext)
        End Try
    End Function

    ''' <summary>
    ''' Fills columns by index, so the indexes must follow GetInitTable's column order; any
    ''' conversion error is logged and the row is not added.
    ''' </summary>
    Public Sub SetValue(sm As ClassSendMsg, dt As DataTable)
        Try
            ' The received coordinates go unchanged into Longitude and Latitude (4, 5); lng and
            ' lat, after they are passed to CorrectLngLat, go into BigLongitude and BigLatitude
            ' (12, 14).
            Dim lng As Double = Convert.ToDouble(sm.MyRecLongtitude)
            Dim lat As Double = Convert.ToDouble(sm.MyRecLatitude)
            CorrectLngLat(NetLibrary.Mapx.EnumIsGoogleMap.AMap, lng, lat)

            Dim newDataRow As DataRow = dt.NewRow()
            newDataRow(0) = sm.MyRemotePort
            newDataRow(1) = sm.SystemTime
            newDataRow(2) = sm.IsValideGpsInfo
            newDataRow(3) = sm.MyRecDate
            newDataRow(4) = sm.MyRecLongtitude
            newDataRow(5) = sm.MyRecLatitude
            newDataRow(6) = sm.MyRecSpeed
            newDataRow(7) = sm.MyRecAngel
            ' EnterArea, LeaveArea and the flags at 15 to 20 are always written as False.
            newDataRow(8) = False
            newDataRow(9) = False
            Dim lastLoadOnState As Byte = sm.LastLoadOnState
            With sm
                ' AreaName carries 22 comma-joined values in this fixed order, so readers split it
                ' by position and the order must not change.
                newDataRow(10) = String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11},{12},{13},{14},{15},{16},{17},{18},{19},{20},{21}", .LastAccStateTime, .CurAccStateTime, lastLoadOnState, .LastLoadOnTime, .CurLoadOnTime, .DataUsage, .presure, .weight, .AccX, .AccY, .AccZ, .ps1, .ps2, .ps3, .ps4, .pd1, .pd2, .pd3, .pd4, .humidity, .ocSensor, .driverWorkInfo)
            End With
            newDataRow(11) = sm.Oil
            newDataRow(12) = lng
            newDataRow(13) = sm.Distance
            newDataRow(14) = lat
            newDataRow(15) = False
            newDataRow(16) = False
            newDataRow(17) = False
            newDataRow(18) = False
            newDataRow(19) = False
            newDataRow(20) = False
            newDataRow(21) = sm.IsLoadOn
            newDataRow(22) = sm.IsPowerOn
            newDataRow(23) = sm.temp
            newDataRow(24) = sm.altitude
            newDataRow(25) = sm.voltage
            dt.Rows.Add(newDataRow)

        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "SetValueWriteOilDB")
        End Try
    End Sub

    ''' <summary>
    ''' Column order matches SetValue's indexes, and names match BeginWrite's mappings; the types
    ''' drive the conversions, e.g. altitude is Int16 and coordinates are Single. Returns Nothing on
    ''' failure, which BatchPlanetdataStore checks.
    ''' </summary>
    Public Function GetInitTable() As DataTable
        Try
            Dim dt As New DataTable
            With dt.Columns
                .Add(New DataColumn("VehicleSN", GetType(Integer)))
                .Add(New DataColumn("SystemTime", GetType(DateTime)))
                .Add(New DataColumn("IsNavigation", GetType(Byte)))
                .Add(New DataColumn("PlanetTime", GetType(DateTime)))
                .Add(New DataColumn("Longitude", GetType(Single)))
                .Add(New DataColumn("Latitude", GetType(Single)))
                .Add(New DataColumn("Speed", GetType(Integer)))
                .Add(New DataColumn("Direction", GetType(Integer)))
                .Add(New DataColumn("EnterArea", GetType(Boolean)))
                .Add(New DataColumn("LeaveArea", GetType(Boolean)))
                .Add(New DataColumn("AreaName", GetType(String)))
                .Add(New DataColumn("oil", GetType(Single)))
                .Add(New DataColumn("BigLongitude", GetType(Single)))
                .Add(New DataColumn("mile", GetType(Single)))
                .Add(New DataColumn("BigLatitude", GetType(Single)))
                .Add(New DataColumn("AreaOverSpeed", GetType(Boolean)))
                .Add(New DataColumn("OverSpeed", GetType(Boolean)))
                .Add(New DataColumn("Alert", GetType(Boolean)))
                .Add(New DataColumn("CutElectricity", GetType(Boolean)))
                .Add(New DataColumn("LowerVoltage", GetType(Boolean)))
                .Add(New DataColumn("ConnectedElectricity", GetType(Boolean)))
                .Add(New DataColumn("LoadedOn", GetType(Byte)))
                .Add(New DataColumn("PowerOn", GetType(Byte)))
                .Add(New DataColumn("temp", GetType(Single)))
                .Add(New DataColumn("altitude", GetType(Int16)))
                .Add(New DataColumn("voltage", GetType(Single)))

            End With
            Return dt
        Catch ex As System.Exception
            WriteException(ex, TraceEventType.Critical, "GetInitOilTable")
        End Try
        Return Nothing

    End Function

End Class
