' Drains a hashtable of ClassSendMsg position messages into the monthly location-data table
' through SqlBulkCopy. The constructor stores its arguments and immediately calls
' BatchPlanetdataStore, so constructing an instance performs the whole write. BatchPlanetdataStore
' snapshots the cache, optionally corrects vehicle numbers and dates, clamps oil, and splits
' messages into a first-per-port set and a deduplicated rest. It flushes both sets in chunks
' through WriteBySplit, BatchWriteData and BeginWrite. GetInitTable defines the 26 columns that
' SetValue fills by index and BeginWrite maps by name, so the three must stay aligned.
Imports System.Data.SqlClient
Imports System.IO
Imports CommonDll


Public Class ClassWriteDBManaual
    ''' <summary>
    ''' Replaced by the constructor's smHash argument, and again by an empty table inside
    ''' BatchPlanetdataStore once it has been snapshotted.
    ''' </summary>
    Private mainCache As Hashtable = Hashtable.Synchronized(New Hashtable())
	''' <summary>
	''' Written to the daily fail file and cleared at the end of each BatchPlanetdataStore run
	''' whenever it holds entries.
	''' </summary>
	Private failCache As Hashtable = Hashtable.Synchronized(New Hashtable())

	Private databaseConStr As String
    ''' <summary>
    ''' Only its year, month and day are used, to pick the destination table in BeginWrite.
    ''' </summary>
    Private writeMonth As DateTime

    ''' <summary>
    ''' Passed through to GetTableName to decide the table naming scheme.
    ''' </summary>
    Private _tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType
    '是否更新车辆类型
    Private _writeOnly As Boolean
    ''' <summary>
    ''' The inline instance is overwritten by the constructor argument, which is used for
    ''' terminal-to-vehicle lookups when _isReCorrectVsn is set.
    ''' </summary>
    Private _vehicleManager As New ClassVehicleInfoManager
    Private _isReCorrectVsn As Boolean
    ''' <summary>
    ''' The arguments must be fully prepared before construction, because the last step runs the
    ''' entire batch write synchronously.
    ''' </summary>
    Public Sub New(wm As DateTime,
                   dbStr As String,
                   smHash As Hashtable,
                   tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType,
                   isWriteOnly As Boolean,
                   vehicleManager As ClassVehicleInfoManager,
                   isReCorrectVsn As Boolean)
        writeMonth = wm
        databaseConStr = dbStr
        mainCache = smHash

        _tableStoreType = tableStoreType
        _writeOnly = isWriteOnly
        _vehicleManager = vehicleManager
        _isReCorrectVsn = isReCorrectVsn

        '从mem文件中读取数据，批量入库，或缓存自动批量入库
        BatchPlanetdataStore()
    End Sub

    ''' <summary>
    ''' Ordering matters: the cache is snapshotted and reset before iteration, and the fail file is
    ''' written only after every chunk has been flushed.
    ''' </summary>
    Public Sub BatchPlanetdataStore()
        Try
            Dim writeCache As Hashtable = Hashtable.Synchronized(New Hashtable())

            ' GetInitTable returns Nothing only when building the schema threw, so this acts as an
            ' early check that a table can be created at all.
            If GetInitTable() Is Nothing Then
                writeCache = Nothing
                ClassMyLog.WriteEntry("datatable出错，退出")
                Return
            End If

            Dim writeCacheTmp As Hashtable = Hashtable.Synchronized(New Hashtable())
            Dim writeCacheTmpOnly As Hashtable = Hashtable.Synchronized(New Hashtable())

            ' Hashtable.Clone is shallow, so the ClassSendMsg objects edited below are the same
            ' instances the caller put in smHash.
            writeCache = mainCache.Clone()
            ' Only this object's reference is reset; the caller's smHash table itself is left
            ' unchanged.
            mainCache = Hashtable.Synchronized(New Hashtable())

            Dim ie = writeCache.GetEnumerator()
            Dim i As Integer = 0
            ' Survives chunk flushes (unlike the two temp tables), so the one-second spacing check
            ' carries across chunk boundaries for each port.
            Dim lastTimeByPort As New Dictionary(Of Integer, Date)
            While ie.MoveNext()
                Dim de As DictionaryEntry = CType(ie.Current, DictionaryEntry)
                Dim tmpSM = CType(de.Value, ClassSendMsg)
                ' Messages whose terminal has no vehicle record keep their vehicleSn and are not
                ' date-clamped.
                If _isReCorrectVsn Then
                    Dim vi = _vehicleManager.GetVehicleInfoByTid(tmpSM.MyTerminalID, databaseConStr, False, False, -1)
                    If vi IsNot Nothing Then
                        tmpSM.vehicleSn = vi.vehiclesn
                        '矫正发送时间和接收时间
                        If (tmpSM.SystemTime.Year < 1970) Or (tmpSM.SystemTime.Year > Now.Year) Then
                            ' Example: a SystemTime in year 1969, or in any year after the current
                            ' one, becomes 1970-01-01; years from 1970 through the current year
                            ' are kept.
                            tmpSM.SystemTime = New Date(1970, 1, 1)
                        End If
                        If (tmpSM.MyRecDate.Year < 1970) Or (tmpSM.MyRecDate.Year > Now.Year) Then
                            tmpSM.MyRecDate = New Date(1970, 1, 1)
                        End If
                    End If
                End If

                ' The Now default is only reached for a port's first message in a chunk, and that
                ' branch overwrites it with the message's SystemTime.
                Dim lastTimeTmp As Date = Now()
                If lastTimeByPort.ContainsKey(tmpSM.MyRemotePort) Then
                    lastTimeTmp = lastTimeByPort(tmpSM.MyRemotePort)
                End If
                ' The first message for each MyRemotePort goes only into writeCacheTmpOnly, which
                ' WriteBySplit writes with triggers when _writeOnly is set and with Default
                ' options otherwise. Later messages for the same port go to writeCacheTmp.
                If writeCacheTmpOnly.Item(tmpSM.MyRemotePort) Is Nothing Then
                    ' Non-numeric oil is logged with the full message and replaced by 0.
                    If Not IsNumeric(tmpSM.Oil) Then
                        ClassMyLog.WriteEntry(String.Format("sm.oil isnot num,oil:{0},sm.tostr:{1}", tmpSM.Oil, tmpSM.ToString()))
                        tmpSM.Oil = 0
                    Else
                        ' Only 0 to 1 inclusive is kept; for example, 1.5 or -0.2 becomes 0.
                        If tmpSM.Oil > 1 Or tmpSM.Oil < 0 Then
                            tmpSM.Oil = 0
                        End If
                    End If
                    writeCacheTmpOnly.Add(tmpSM.MyRemotePort, tmpSM)
                    lastTimeTmp = tmpSM.SystemTime
                    lastTimeByPort(tmpSM.MyRemotePort) = lastTimeTmp
                Else
                    If Not IsNumeric(tmpSM.Oil) Then
                        ClassMyLog.WriteEntry(String.Format("sm.oil isnot num,oil:{0},sm.tostr:{1}", tmpSM.Oil, tmpSM.ToString()))
                        tmpSM.Oil = 0
                    Else
                        If tmpSM.Oil > 1 Or tmpSM.Oil < 0 Then
                            tmpSM.Oil = 0
                        End If
                    End If

                    '一秒内 不重复写入
                    If Math.Abs(DateDiff(DateInterval.Second, lastTimeTmp, tmpSM.SystemTime)) >= 1 Then
                        ' Keying by port plus SystemTime means that two messages with the same
                        ' port and timestamp keep only the first one.
                        Dim kTmp As New KeyValuePair(Of Integer, DateTime)(tmpSM.MyRemotePort, tmpSM.SystemTime)
                        If writeCacheTmp.Item(kTmp) Is Nothing Then
                            writeCacheTmp.Add(kTmp, tmpSM)
                        End If
                        lastTimeTmp = tmpSM.SystemTime
                        lastTimeByPort(tmpSM.MyRemotePort) = lastTimeTmp
                    End If
                End If


                ' i is tested before it is incremented, so the first flush happens after 1002
                ' messages and each later flush after 1001; both temp tables restart empty, so the
                ' next message per port becomes a first-per-port entry again.
                If i > 1000 Then
                    WriteBySplit(writeCacheTmp, writeCacheTmpOnly)
                    writeCacheTmp = Hashtable.Synchronized(New Hashtable())
                    writeCacheTmpOnly = Hashtable.Synchronized(New Hashtable())
                    i = 0
                    ClassMyLog.WriteEntry("写入1000行")
                End If
                i += 1
            End While

            '不足1000行的 执行收尾工作
            If i > 0 Then
                WriteBySplit(writeCacheTmp, writeCacheTmpOnly)
                ' Logs the size of the final rest set only; the first-per-port entries are not
                ' counted.
                ClassMyLog.WriteEntry(String.Format("写入{0}行，完成", writeCacheTmp.Count))
            End If

            ' Appends the whole failed set to a file named by GetFailFile.
            If failCache.Count > 0 Then
                ModuleMem.SaveMemFileFromHashtable(Of Hashtable)(GetFailFile, failCache, "BatchPlanetDataStore", FileMode.Append)
                ClassMyLog.WriteEntry("failCache:" & failCache.Count)
                failCache.Clear()
            End If

            writeCache.Clear()
            writeCache = Nothing

            writeCacheTmp = Nothing
            writeCacheTmpOnly = Nothing
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchPlanetdataStore_checkTimer_Elapsed")
        End Try
    End Sub

    ''' <summary>
    ''' The first-per-port set is always written before the rest set, so each port's earliest
    ''' message in the chunk reaches the table first.
    ''' </summary>
    Public Sub WriteBySplit(writeCacheTmp As Hashtable, writeCacheTmpOnly As Hashtable)
        Try
            Dim dt As DataTable = GetInitTable()

            If _writeOnly Then
                Dim ie = writeCacheTmpOnly.GetEnumerator()
                dt = GetInitTable()
                ' The first-per-port set is written with triggers fired, and unwritten messages
                ' are logged. The main set below is written with Default options, which do not
                ' fire triggers.
                If Not BeginWrite(ie, dt, SqlBulkCopyOptions.FireTriggers, "FireTriggers", -1, Now,
                           _tableStoreType) Then
                    ClassMyLog.WriteEntry("以下内容未写入------------------------------" & Now)
                    ' BeginWrite has already consumed the first enumerator, so a fresh one is
                    ' needed to log the unwritten messages.
                    ie = writeCacheTmpOnly.GetEnumerator()
                    While ie.MoveNext()
                        Dim de As DictionaryEntry = CType(ie.Current, DictionaryEntry)
                        ClassMyLog.WriteEntry(CType(de.Value, ClassSendMsg).ToString)
                    End While
                    ClassMyLog.WriteEntry("以上内容未写入-------------------------------" & Now)
                End If
            Else
                ' Without _writeOnly, the first-per-port set goes through the same Default-option
                ' path as the rest set, tagged "writeCacheTmpOnly" in logs.
                BatchWriteData(writeCacheTmpOnly.GetEnumerator(), GetInitTable(), writeCacheTmpOnly, "writeCacheTmpOnly")
            End If

            Dim ieT = writeCacheTmp.GetEnumerator()
            dt = GetInitTable()
            '将所有数据写入，批量，最大；触发器完全触发
            '写入不成功，则以逐行写入方式，只更新主数据
            BatchWriteData(ieT, dt, writeCacheTmp, "writeCacheTmp")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' One file per calendar day: application base directory, an eight-digit yyyyMMdd stamp, then
    ''' failPlanet.Mem.
    ''' </summary>
    Public Function GetFailFile() As String
        Return AppDomain.CurrentDomain.BaseDirectory & "\" & Now().ToString("yyyyMMdd") & "failPlanet.Mem"
    End Function

    ''' <summary>
    ''' Wraps BeginWrite with Default options. On failure it dumps every message of the given cache
    ''' to the log, so nothing is retried here.
    ''' </summary>
    Public Sub BatchWriteData(ie As IEnumerator,
                              dt As DataTable,
                              writeCacheTmp As Hashtable,
                              cacheName As String)
        Try
            Dim removeKeyR As Integer = -1
            Dim removeValueR As DateTime = Now
            ' The log tag becomes "Default-" plus cacheName, which separates failures of the two
            ' sets.
            If Not BeginWrite(ie, dt, SqlBulkCopyOptions.Default, "Default-" & cacheName, removeKeyR, removeValueR, _tableStoreType) Then
                ClassMyLog.WriteEntry("以下内容未写入------------------------------" & Now)
                ' The passed-in enumerator was consumed by BeginWrite, so the cache is enumerated
                ' again for logging.
                ie = writeCacheTmp.GetEnumerator
                While ie.MoveNext()
                    Dim de As DictionaryEntry = CType(ie.Current, DictionaryEntry)
                    ClassMyLog.WriteEntry(CType(de.Value, ClassSendMsg).ToString)
                End While
                ClassMyLog.WriteEntry("以上内容未写入-------------------------------" & Now)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchWriteData_manaual")
        End Try
    End Sub

    ''' <summary>
    ''' Parses a server error message for the marker text and a parenthesized "key,date" pair,
    ''' returning them through the ByRef parameters; removeKey = -1 means there is no duplicate to
    ''' remove.
    ''' </summary>
    Public Sub RemoveDupKey(exMsg As String,
                            ByRef removeKey As Integer,
                            ByRef removeValue As Date)
        Try
            '如果是主键重复，则移除一行，继续
            If exMsg.Contains("重复键") Then
                ' Only the first "(" and first ")" are used, so the pair must be the first
                ' parenthesized text in the message.
                Dim posKeyStart As Integer = exMsg.IndexOf("(")
                Dim posKeyEnd As Integer = exMsg.IndexOf(")")
                If posKeyStart >= 0 AndAlso posKeyEnd >= 0 Then
                    ' Mid is 1-based. Example: "(" at index 10 and ")" at index 30 gives start 12,
                    ' the character right after "(", and length 19, exactly the text between the
                    ' parentheses.
                    Dim mKeyStr As String = Mid(exMsg, posKeyStart + 2, posKeyEnd - posKeyStart - 1)
                    ' The part before the first comma must parse as Integer and the part after as
                    ' a date; a parse failure is caught and logged, leaving the ByRef values as
                    ' they were.
                    Dim mKey As Integer = CInt((mKeyStr.Split(","))(0))
                    Dim mValue As Date = CDate(((mKeyStr.Split(","))(1)))
                    removeKey = mKey
                    removeValue = mValue
                End If
            Else
                ' If the marker is present but no parentheses are found, neither ByRef value is
                ' changed.
                removeKey = -1
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "RemoveDupKey")
        End Try
    End Sub

    ''' <summary>
    ''' 使用bulkcopy批量写入数据
    ''' </summary>
    ''' <param name="ie"></param>
    ''' <param name="dt"></param>
    ''' <param name="copyMode"></param>
    ''' <returns>返回true则写入成功，否则写入失败</returns>
    Public Function BeginWrite(ie As IEnumerator,
                               dt As DataTable,
                               copyMode As SqlBulkCopyOptions,
                               ext As String,
                               ByRef removeKey As Integer,
                               ByRef removeValue As Date,
                               tableStoreType As NetLibrary.ModuleEnum.EnumTableStoreType) As Boolean
        ' Fills dt from every enumerated message, then bulk-copies all rows in one batch. It
        ' returns True when there were no rows or the copy succeeded, and False when WriteToServer
        ' or setup threw.
        Try
            While ie.MoveNext()
                Dim de As DictionaryEntry = CType(ie.Current, DictionaryEntry)
                Dim sMsg As ClassSendMsg = CType(de.Value, ClassSendMsg)
                SetValue(sMsg, dt)
            End While

            ' An empty chunk makes no connection and counts as success.
            If dt.Rows.Count > 0 Then
                Try
                    Using bulkCopy As SqlBulkCopy = New SqlBulkCopy(Me.databaseConStr, copyMode)
                        ' Uses writeMonth's year, month and day, so the table for that month of
                        ' that year is targeted.
                        Dim tmpTime As New DateTime(writeMonth.Year,
                                                    writeMonth.Month,
                                                    writeMonth.Day)
                        ' The table name comes from the shared NetLibrary helper using the
                        ' location-data table kind and the configured store type.
                        bulkCopy.DestinationTableName = NetLibrary.ModulePublicFunction.GetTableName(
                            tmpTime, NetLibrary.ModuleEnum.EnumTableName.定位数据, tableStoreType)
                        ' Setting the batch size to the row count sends everything as a single
                        ' batch.
                        bulkCopy.BatchSize = dt.Rows.Count

                        ' Source and destination columns share names, so each mapping must match a
                        ' column added in GetInitTable.
                        bulkCopy.ColumnMappings.Add("VehicleSN", "VehicleSN")
                        bulkCopy.ColumnMappings.Add("SystemTime", "SystemTime")
                        bulkCopy.ColumnMappings.Add("IsNavigation", "IsNavigation")
                        bulkCopy.ColumnMappings.Add("PlanetTime", "PlanetTime")
                        bulkCopy.ColumnMappings.Add("Longitude", "Longitude")
                        bulkCopy.ColumnMappings.Add("Latitude", "Latitude")
                        bulkCopy.ColumnMappings.Add("Speed", "Speed")
                        bulkCopy.ColumnMappings.Add("Direction", "Direction")
                        bulkCopy.ColumnMappings.Add("EnterArea", "EnterArea")
                        bulkCopy.ColumnMappings.Add("LeaveArea", "LeaveArea")
                        bulkCopy.ColumnMappings.Add("AreaName", "AreaName")
                        bulkCopy.ColumnMappings.Add("oil", "oil")
                        bulkCopy.ColumnMappings.Add("BigLongitude", "BigLongitude")
                        bulkCopy.ColumnMappings.Add("mile", "mile")
                        bulkCopy.ColumnMappings.Add("BigLatitude", "BigLatitude")
                        bulkCopy.ColumnMappings.Add("AreaOverSpeed", "AreaOverSpeed")
                        bulkCopy.ColumnMappings.Add("OverSpeed", "OverSpeed")
                        bulkCopy.ColumnMappings.Add("Alert", "Alert")
                        bulkCopy.ColumnMappings.Add("CutElectricity", "CutElectricity")
                        bulkCopy.ColumnMappings.Add("LowerVoltage", "LowerVoltage")
                        bulkCopy.ColumnMappings.Add("ConnectedElectricity", "ConnectedElectricity")
                        bulkCopy.ColumnMappings.Add("LoadedOn", "LoadedOn")
                        bulkCopy.ColumnMappings.Add("PowerOn", "PowerOn")
                        bulkCopy.ColumnMappings.Add("temp", "temp")
                        bulkCopy.ColumnMappings.Add("altitude", "altitude")
                        bulkCopy.ColumnMappings.Add("voltage", "voltage")

                        bulkCopy.WriteToServer(dt)
                    End Using
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, ext)
                    Return False
                End Try
            End If
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FireTriggers2" & ext)
        End Try
    End Function


    ''' <summary>
    ''' Builds one row whose index order must match GetInitTable. Rows.Add is the last step, so any
    ''' conversion error drops the message after logging it instead of adding a partial row.
    ''' </summary>
    Public Sub SetValue(sm As ClassSendMsg, dt As DataTable)
        Try
            ' CDbl throws on non-numeric coordinates, which sends the message to the catch and
            ' skips it.
            Dim blgps = CDbl(sm.MyRecLongtitude())
            Dim blgtd = CDbl(sm.MyRecLatitude())

            ' blgps and blgtd are handed to CorrectLngLat, then stored in BigLongitude and
            ' BigLatitude, while Longitude and Latitude take the raw received values.
            NetLibrary.Mapx.ModuleMapx.CorrectLngLat(CommonDll.ClassLngLat.EnumIsGoogleMap.GPS数据, blgps, blgtd)

            Dim dr As DataRow = dt.NewRow()
            ' The VehicleSN column is filled from MyRemotePort, the same value used as the
            ' per-port grouping key in BatchPlanetdataStore.
            dr(0) = sm.MyRemotePort
            dr(1) = sm.SystemTime
            dr(2) = sm.IsValideGpsInfo
            dr(3) = sm.MyRecDate
            dr(4) = sm.MyRecLongtitude
            dr(5) = sm.MyRecLatitude
            dr(6) = sm.MyRecSpeed
            dr(7) = sm.MyRecAngel
            dr(8) = False
            dr(9) = False
            Dim accStateByte As Byte = sm.LastLoadOnState

            With sm
                ' The AreaName string column carries 22 comma-separated values in this fixed
                ' order; any reader has to split by the same positions.
                dr(10) = String.Format(
                    "{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11},{12},{13},{14},{15},{16},{17},{18},{19},{20},{21}",
                     .LastAccStateTime,
                     .CurAccStateTime,
                     accStateByte,
                     .LastLoadOnTime,
                     .CurLoadOnTime,
                     .DataUsage,
                     .presure,
                     .weight,
                     .AccX,
                     .AccY,
                     .AccZ,
                     .ps1,
                     .ps2,
                     .ps3,
                     .ps4,
                     .pd1,
                     .pd2,
                     .pd3,
                     .pd4,
                     .humidity,
                     .ocSensor,
                     .driverWorkInfo)
            End With

            dr(11) = sm.Oil
            dr(12) = blgps
            dr(13) = sm.Distance
            dr(14) = blgtd

            '20180516新增字段
            dr(15) = False
            ' Indices 15 to 20 are the alarm-style Boolean columns, always written as False.
            dr(16) = False
            dr(17) = False
            dr(18) = False
            dr(19) = False
            dr(20) = False

            ' IsLoadOn and IsPowerOn go into Byte columns, so they must convert to Byte.
            dr(21) = sm.IsLoadOn
            dr(22) = sm.IsPowerOn
            '新增字段
            dr(23) = sm.temp
            dr(24) = sm.altitude
            dr(25) = sm.voltage

            ' The row joins dt only after every column has been assigned successfully.
            dt.Rows.Add(dr)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetValueWriteDB")
        End Try
    End Sub

    Public Function GetInitTable() As DataTable
        Try
            ' 26 columns, indices 0 to 25, whose order SetValue relies on and whose names
            ' BeginWrite maps.
            Dim dt As New DataTable()
            'add columns
            dt.Columns.Add(New DataColumn("VehicleSN", GetType(Integer)))
            dt.Columns.Add(New DataColumn("SystemTime", GetType(DateTime)))
            dt.Columns.Add(New DataColumn("IsNavigation", GetType(Byte)))
            dt.Columns.Add(New DataColumn("PlanetTime", GetType(DateTime)))
            dt.Columns.Add(New DataColumn("Longitude", GetType(Single)))
            dt.Columns.Add(New DataColumn("Latitude", GetType(Single)))
            dt.Columns.Add(New DataColumn("Speed", GetType(Integer)))
            dt.Columns.Add(New DataColumn("Direction", GetType(Integer)))
            dt.Columns.Add(New DataColumn("EnterArea", GetType(Boolean)))
            dt.Columns.Add(New DataColumn("LeaveArea", GetType(Boolean)))
            dt.Columns.Add(New DataColumn("AreaName", GetType(String)))
            dt.Columns.Add(New DataColumn("oil", GetType(Single)))
            dt.Columns.Add(New DataColumn("BigLongitude", GetType(Single)))
            dt.Columns.Add(New DataColumn("mile", GetType(Single)))
            dt.Columns.Add(New DataColumn("BigLatitude", GetType(Single)))
            dt.Columns.Add(New DataColumn("AreaOverSpeed", GetType(Boolean)))
            dt.Columns.Add(New DataColumn("OverSpeed", GetType(Boolean)))
            dt.Columns.Add(New DataColumn("Alert", GetType(Boolean)))
            dt.Columns.Add(New DataColumn("CutElectricity", GetType(Boolean)))
            dt.Columns.Add(New DataColumn("LowerVoltage", GetType(Boolean)))
            dt.Columns.Add(New DataColumn("ConnectedElectricity", GetType(Boolean)))
            dt.Columns.Add(New DataColumn("LoadedOn", GetType(Byte)))
            dt.Columns.Add(New DataColumn("PowerOn", GetType(Byte)))
            dt.Columns.Add(New DataColumn("temp", GetType(Single)))
            dt.Columns.Add(New DataColumn("altitude", GetType(Int16)))
            dt.Columns.Add(New DataColumn("voltage", GetType(Single)))

            Return dt
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetInitTable")
        End Try
        ' Reached only when column creation threw; callers treat Nothing as a schema failure.
        Return Nothing
    End Function

    ''' <summary>
    ''' Equality comparer that treats two messages as the same when SystemTime and MyRemotePort both
    ''' match.
    ''' </summary>
    Private Class DataRowCompare
        Implements IEqualityComparer(Of ClassSendMsg)

        Public Function Equals1(ByVal x As ClassSendMsg, ByVal y As ClassSendMsg) _
        As Boolean Implements IEqualityComparer(Of ClassSendMsg).Equals
            ' If either message is Nothing, the pair counts as equal.
            If x Is Nothing Or y Is Nothing Then
                Return True
            End If
            If DateTime.Compare(x.SystemTime, y.SystemTime) = 0 And x.MyRemotePort = y.MyRemotePort Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' The body is empty, so it returns the Integer default 0 for every message, leaving
        ''' Equals1 to decide all comparisons.
        ''' </summary>
        Public Function GetHashCode1(ByVal obj As ClassSendMsg) _
        As Integer Implements IEqualityComparer(Of ClassSendMsg).GetHashCode

        End Function
    End Class


End Class
