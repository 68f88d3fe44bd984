' Records driver work-state changes for vehicle terminals in the DriverWorkLog table, queries them
' back, and keeps an in-memory cache of each terminal's current 登签 record. Init fills the cache
' from the database, UpdateWorkLogHash keeps it current after a state change, and GetLastDengQian
' reads it. The BatchRecDriverWorkLog overloads turn a terminal report into a new row after
' resolving the vehicle and driver and skipping a repeat of the last state. Most queries come in
' pairs, where the connection-string form opens a connection and delegates to the IDbConnection
' form. Failures are logged and returned as Nothing, -1 or a failure enum value instead of being
' thrown.
Imports CommonDll
Imports System.Data.SqlClient
Imports System.Data
Imports NetLibrary.ModuleSql

Public Class ClassDriverWorkLogManager

    ''' <summary>
    ''' Cache keyed by terminal id with a ClassDriverWorkLog as value. Every Add is preceded by a
    ''' check or a Remove of the same key, so each terminal has at most one entry. Reading a missing
    ''' key through the Hashtable indexer gives Nothing rather than an exception.
    ''' </summary>
    Private driverWorkLogHash As Hashtable = Hashtable.Synchronized(New Hashtable)

    ''' <summary>
    ''' Connection string kept by Init for later use by UpdateWorkLogHash, so Init has to run before
    ''' any cache update.
    ''' </summary>
    Private _dbStr As String = ""
    ''' <summary>
    ''' Loads the cache and stores the connection string. If the query fails it returns Nothing, the
    ''' For Each then throws, and the exception is logged, leaving the cache empty.
    ''' </summary>
    Public Sub Init(ByVal dbStr As String)
        Try
            Me._dbStr = dbStr
            ' The query returns, for each terminal, only its newest row, and only when that row's
            ' state is 登签. Terminals whose newest row is any other state get no cache entry.
            Dim workLogList As List(Of ClassDriverWorkLog) = GetAllLastDriverWorkLogByWorkState(dbStr, EnumDriverWorkState.登签)
            For Each dwl As ClassDriverWorkLog In workLogList
                ' If two rows for one terminal share the same newest createDate, both come back
                ' from the query; the check keeps the first and skips the second, which would
                ' otherwise make Add throw.
                If Me.driverWorkLogHash(dwl.terminalid) Is Nothing Then
                    Me.driverWorkLogHash.Add(dwl.terminalid, dwl)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDriverWorkLogManager_init")
        End Try
    End Sub


    ''' <summary>
    ''' Returns the cached 登签 record for the terminal, or Nothing when no entry exists. Only Init
    ''' and UpdateWorkLogHash change the cache, and nothing here touches the database.
    ''' </summary>
    Public Function GetLastDengQian(ByVal tid As String) As ClassDriverWorkLog
        Return Me.driverWorkLogHash(tid)
    End Function

    ''' <summary>
    ''' Reloads the terminal's newest database row at or before the current time and applies ws to
    ''' the cache. With 登签 the entry is replaced by that row, with DriverName set to the argument
    ''' and createDate stamped with the current time. With 退签 the entry is removed. Any other state
    ''' leaves the cache as it is, and so does a terminal with no row. Because driverName defaults
    ''' to "", a call that omits it overwrites the name taken from the row.
    ''' </summary>
    Public Sub UpdateWorkLogHash(ByVal tid As String, ByVal ws As EnumDriverWorkState, Optional ByVal driverName As String = "")
        Try
            ' Reads through the stored connection string, so the new state row has to be inserted
            ' before this call if the cache should reflect it.
            Dim driverWorkLog As ClassDriverWorkLog = Me.GetDriverLastWorkLogByTid(_dbStr, tid, Now())
            If Not driverWorkLog Is Nothing Then
                Select Case ws
                    Case EnumDriverWorkState.登签
                        ' Both branches store the same stamped record. The Else branch removes the
                        ' old entry first because Hashtable.Add throws on a key that already
                        ' exists.
                        If Me.driverWorkLogHash(tid) Is Nothing Then
                            With driverWorkLog
                                .DriverName = driverName
                                .createDate = Now()
                            End With
                            Me.driverWorkLogHash.Add(tid, driverWorkLog)
                        Else
                            Me.driverWorkLogHash.Remove(tid)
                            With driverWorkLog
                                .DriverName = driverName
                                .createDate = Now()
                            End With
                            Me.driverWorkLogHash.Add(tid, driverWorkLog)
                        End If
                    Case EnumDriverWorkState.退签
                        ' Remove on an absent key does nothing, so 退签 for an uncached terminal is
                        ' harmless.
                        Me.driverWorkLogHash.Remove(tid)
                End Select
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateWorkLogHash")
        End Try
    End Sub

    ''' <summary>
    ''' Resolves a terminal id to its vehicle for every BatchRecDriverWorkLog call and is shared by
    ''' all of them.
    ''' </summary>
    Private vehicleInfoManager As New ClassVehicleInfoManager
    ''' <summary>
    ''' 登签，退签信息入库
    ''' </summary>
    Public Function BatchRecDriverWorkLog(ByVal tid As String, ByVal lng As Double, ByVal lat As Double, ByVal driverCard As String, ByVal wd As EnumDriverWorkState, _
        ByVal sqlCon As IDbConnection, ByVal driverManager As ClassDriverManager, ByVal endDate As Date, ByVal tag As String) As EnumDatabaseOprFaultResult
        ' Order of steps: resolve the vehicle, compare with the last stored state, resolve the
        ' driver, build and insert the row. Each early return happens before anything is written.
        Try
            ClassMyLog.WriteEntry("rec AckCmdDriverCard")
            ' With no vehicle for the terminal, nothing is written and 无车辆信息 is returned.
            Dim vi As ClassVehicleInfo = vehicleInfoManager.GetVehicleInfoByTid(tid, sqlCon, False, False, -1)
            If vi Is Nothing Then
                ClassMyLog.WriteEntry(" driverWorkLog vi Is Nothing:" + driverCard)
                Return EnumDatabaseOprFaultResult.无车辆信息
            End If

            ' Last row at or before endDate, so the caller's endDate decides which earlier record
            ' counts as the current state.
            Dim dwl As ClassDriverWorkLog = Me.GetDriverLastWorkLogByTid(sqlCon, tid, endDate)

            ' Suppresses repeats of the same state. For example, a last row of 登签 and wd = 登签
            ' gives 已存在, while a last row of 登签 and wd = 退签 goes on to insert. Rows with 其它 are
            ' never treated as repeats, so last 其它 plus wd 其它 still inserts. With no earlier row,
            ' the insert always proceeds.
            If (Not dwl Is Nothing) AndAlso dwl.workState <> EnumDriverWorkState.其它 AndAlso dwl.workState = wd Then Return EnumDatabaseOprFaultResult.已存在

            Dim drlog As New ClassDriverWorkLog
            With drlog

                ' The row is stamped with the local clock rather than endDate, so it can fall
                ' after endDate.
                .createDate = Now()

                Dim dr As ClassDriver = driverManager.GetDriverByDriverCard(driverCard, sqlCon)
                ' An unknown card still produces a row. It gets driverID -1 and the terminal id as
                ' the driver name, which the INNER JOIN on Driver in the list queries then leaves
                ' out unless a Driver row with that id exists.
                If dr Is Nothing Then
                    ClassMyLog.WriteEntry("driverWorkLog dr Is Nothing:" + driverCard)
                    .driverID = -1
                    .DriverName = tid
                Else
                    .driverID = dr.DriverID
                    .DriverName = dr.DriverName
                End If
                .lat = lat
                .lng = lng
                .terminalid = tid
                .VehicleNo = vi.VehicleNO
                .workState = wd
                .tag = tag
            End With
            ClassMyLog.WriteEntry("InsertDriverWorkLog:" + drlog.ToString)
            ' The row count returned by the insert is not checked; 成功 is returned once the call
            ' completes without an exception.
            Me.InsertDriverWorkLog(sqlCon, drlog)

            Return EnumDatabaseOprFaultResult.成功
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRecDriverWorkLog")
        End Try
        ' Reached only after an exception in the body has been logged.
        Return EnumDatabaseOprFaultResult.意外失败
    End Function

    Public Function BatchRecDriverWorkLog(ByVal tid As String, ByVal lng As Double, ByVal lat As Double, ByVal driverCard As String, ByVal wd As EnumDriverWorkState, _
        ByVal dbStr As String, ByVal driverManager As ClassDriverManager, ByVal endDate As Date, ByVal tag As String) As EnumDatabaseOprFaultResult
        ' Owns the connection for the duration of the call and disposes it afterwards. The inner
        ' overload catches its own errors, so 打开数据库失败 comes back only when creating or opening the
        ' connection throws.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return BatchRecDriverWorkLog(tid, lng, lat, driverCard, wd, sqlCon, driverManager, endDate, tag)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRecDriverWorkLog")
        End Try
        Return EnumDatabaseOprFaultResult.打开数据库失败
    End Function

    ''' <summary>
    ''' 司机卡登签退签
    ''' </summary>
    Public Function BatchRecDriverWorkLog(ByVal sm As ClassSendMsg, _
        ByVal sqlCon As IDbConnection, ByVal driverManager As ClassDriverManager, ByVal endDate As Date) As EnumDatabaseOprFaultResult
        ' Same flow as the coordinate overload, but every input comes from the message object. The
        ' card number is read from MyRemoteHostIP, the state from MyRecBytesTotal, and the
        ' position from MyRecLatitude and MyRecLongtitude. Unlike that overload, tag is not set.
        Try
            ClassMyLog.WriteEntry("rec AckCmdDriverCard")
            Dim driverCard As String = sm.MyRemoteHostIP
            ' CByte throws OverflowException for a value outside 0 to 255. That exception is
            ' caught below, and the call returns 意外失败 with no row written.
            Dim wd As EnumDriverWorkState = CByte(sm.MyRecBytesTotal)
            Dim vi As ClassVehicleInfo = vehicleInfoManager.GetVehicleInfoByTid(sm.MyTerminalID, sqlCon, False, False, -1)
            If vi Is Nothing Then
                ClassMyLog.WriteEntry(" driverWorkLog vi Is Nothing:" + driverCard)
                Return EnumDatabaseOprFaultResult.无车辆信息
            End If

            Dim dwl As ClassDriverWorkLog = Me.GetDriverLastWorkLogByTid(sqlCon, sm.MyTerminalID, endDate)

            If (Not dwl Is Nothing) AndAlso dwl.workState <> EnumDriverWorkState.其它 AndAlso dwl.workState = wd Then Return EnumDatabaseOprFaultResult.已存在

            Dim drlog As New ClassDriverWorkLog
            With drlog

                .createDate = Now()

                Dim dr As ClassDriver = driverManager.GetDriverByDriverCard(driverCard, sqlCon)
                If dr Is Nothing Then
                    ClassMyLog.WriteEntry("driverWorkLog dr Is Nothing:" + driverCard)
                    .driverID = -1
                    .DriverName = sm.MyTerminalID
                Else
                    .driverID = dr.DriverID
                    .DriverName = dr.DriverName
                End If
                ' CDbl throws on text that is not numeric, and that ends in 意外失败 as well.
                .lat = CDbl(sm.MyRecLatitude)
                .lng = CDbl(sm.MyRecLongtitude)
                .terminalid = sm.MyTerminalID
                .VehicleNo = vi.VehicleNO
                .workState = wd
            End With
            ClassMyLog.WriteEntry("InsertDriverWorkLog:" + drlog.ToString)
            Me.InsertDriverWorkLog(sqlCon, drlog)

            Return EnumDatabaseOprFaultResult.成功
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRecDriverWorkLog")
        End Try
        Return EnumDatabaseOprFaultResult.意外失败
    End Function

    Public Function BatchRecDriverWorkLog(ByVal sm As ClassSendMsg, _
        ByVal dbStr As String, ByVal driverManager As ClassDriverManager, ByVal endDate As Date) As EnumDatabaseOprFaultResult
        ' Connection wrapper for the message overload. It behaves the same as the coordinate
        ' wrapper, including returning 打开数据库失败 only when the connection itself fails.
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return BatchRecDriverWorkLog(sm, sqlCon, driverManager, endDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRecDriverWorkLog")
        End Try
        Return EnumDatabaseOprFaultResult.打开数据库失败
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates. Any failure is logged and gives Nothing.
    ''' </summary>
    Public Function GetDriverNextWorkLogByTidState(ByVal dbStr As String, ByVal tid As String, ByVal driverName As String, ByVal endDate As Date, ByVal ws As EnumDriverWorkState) As ClassDriverWorkLog
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetDriverNextWorkLogByTidState(sqlCon, tid, driverName, endDate, ws)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDriverNextWorkLogByTidState")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the earliest row for this terminal, driver name and state whose createDate is at or
    ''' after endDate. Quotes in tid and driverName are doubled before they go into the SQL text.
    ''' The date goes in as CStr text in the current culture's format, so the server has to parse it
    ''' in that same format.
    ''' </summary>
    Public Function GetDriverNextWorkLogByTidState(ByVal sqlCon As IDbConnection, ByVal tid As String, ByVal driverName As String, ByVal endDate As Date, ByVal ws As EnumDriverWorkState) As ClassDriverWorkLog
        Try
            Dim wspar As Byte = CByte(ws)
            Dim strSQL As String = "select top 1 * from driverworklog where terminalid='" + Replace(tid, "'", "''") + "' and  createDate>='" + CStr(endDate) + "' and workState=" + CStr(wspar) + " and driverName='" + Replace(driverName, "'", "''") + "' order by createdate asc"
            Using idr As IDataReader = SqlGetReader(sqlCon, strSQL, "GetDriverNextWorkLogByTidState")
                ' Returns from inside the loop on the first row, and with no rows it falls through
                ' to Nothing. Disposing the reader on return closes it before the caller sees the
                ' result.
                While idr.Read
                    Return Me.GetDriverWorkLogFromReader(idr, False, False, "GetDriverNextWorkLogByTidState")
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDriverNextWorkLogByTidState")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates. Any failure is logged and gives Nothing.
    ''' </summary>
    Public Function GetDriverPreWorkLogByTidState(ByVal dbStr As String, ByVal tid As String, ByVal driverName As String, ByVal endDate As Date, ByVal ws As EnumDriverWorkState) As ClassDriverWorkLog
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetDriverPreWorkLogByTidState(sqlCon, tid, driverName, endDate, ws)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDriverPreWorkLogByTidState")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Mirror of GetDriverNextWorkLogByTidState. It takes the latest matching row whose createDate
    ''' is at or before endDate, by sorting descending and taking the top row.
    ''' </summary>
    Public Function GetDriverPreWorkLogByTidState(ByVal sqlCon As IDbConnection, ByVal tid As String, ByVal driverName As String, ByVal endDate As Date, ByVal ws As EnumDriverWorkState) As ClassDriverWorkLog
        Try
            Dim wspar As Byte = CByte(ws)
            Dim strSQL As String = "select top 1 * from driverworklog where terminalid='" + Replace(tid, "'", "''") + "' and  createDate<='" + CStr(endDate) + "' and workState=" + CStr(wspar) + " and driverName='" + Replace(driverName, "'", "''") + "' order by createdate desc"
            Using idr As IDataReader = SqlGetReader(sqlCon, strSQL, "GetDriverPreWorkLogByTidState")
                While idr.Read
                    Return Me.GetDriverWorkLogFromReader(idr, False, False, "GetDriverPreWorkLogByTidState")
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDriverPreWorkLogByTidState")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates. An exception gives Nothing, while a query with no
    ''' rows gives an empty list.
    ''' </summary>
    Public Function GetDriverWorkLogListByTid(ByVal dbStr As String, ByVal tid As String, ByVal st As Date, ByVal et As Date, ByVal centersn As Integer) As List(Of ClassDriverWorkLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetDriverWorkLogListByTid(sqlCon, tid, st, et, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDriverWorkLogListByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists a terminal's rows strictly between st and et, with both bounds exclusive, for vehicles
    ''' in groups of the given centre, oldest first. Because every join is INNER, a row drops out
    ''' when its terminal has no Vehicle, the vehicle has no grouping or group, or its driverID
    ''' matches no Driver. A vehicle in two groups of the same centre yields each row twice.
    ''' </summary>
    Public Function GetDriverWorkLogListByTid(ByVal sqlCon As IDbConnection, ByVal tid As String, ByVal st As Date, ByVal et As Date, ByVal centersn As Integer) As List(Of ClassDriverWorkLog)
        Try
            Dim strSQL As String = "SELECT     DriverWorkLog.*, GroupInfo.GroupName, Vehicle.SimNO, Driver.DriverCardId, Driver.DriverPhone, Driver.DriverICCard" & vbCrLf &
"FROM         DriverWorkLog INNER JOIN" & vbCrLf &
"                      Vehicle ON DriverWorkLog.terminalid = Vehicle.TerminalID INNER JOIN" & vbCrLf &
"                      _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN" & vbCrLf &
"                      GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN" & vbCrLf &
"                      Driver ON DriverWorkLog.driverID = Driver.DriverID " &
" WHERE (DriverWorkLog.createDate > '" + CStr(st) + "') AND (DriverWorkLog.createDate < '" + CStr(et) + "') AND (DriverWorkLog.terminalid = '" + Replace(Trim(tid), "'", "''") + "') and  GroupInfo.CenterSN=" + CStr(centersn) & _
" order by DriverWorkLog.createdate asc"

            Using idr As IDataReader = SqlGetReader(sqlCon, strSQL, "GetDriverWorkLogListByTid")
                Dim tmpObjectList As New List(Of ClassDriverWorkLog)
                While idr.Read
                    ' True, True because this join selects GroupName and SimNO. A row that fails
                    ' mapping comes back as Nothing and is skipped rather than failing the whole
                    ' list.
                    Dim tmpObject As ClassDriverWorkLog = Me.GetDriverWorkLogFromReader(idr, True, True, "GetDriverWorkLogListByTid")
                    If Not tmpObject Is Nothing Then
                        tmpObject.driverIcCard = idr("driverIcCard")
                        tmpObject.driverPhone = idr("DriverPhone")
                        tmpObjectList.Add(tmpObject)
                    End If
                End While
                ' An empty list means no matching rows; Nothing from this method means an
                ' exception was logged.
                Return tmpObjectList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDriverWorkLogListByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates. Any failure is logged and gives Nothing.
    ''' </summary>
    Public Function GetDriverWorkLogListByDriverName(ByVal dbStr As String, ByVal driverName As String, ByVal st As Date, ByVal et As Date, ByVal centersn As Integer) As List(Of ClassDriverWorkLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetDriverWorkLogListByDriverName(sqlCon, driverName, st, et, centersn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDriverWorkLogListByDriverName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same join, ordering and exclusive bounds as the terminal query, but it matches the trimmed
    ''' driver name exactly. The centre filter is applied on _Grouping.centersn rather than
    ''' GroupInfo.CenterSN.
    ''' </summary>
    Public Function GetDriverWorkLogListByDriverName(ByVal sqlCon As IDbConnection, ByVal driverName As String, ByVal st As Date, ByVal et As Date, ByVal centersn As Integer) As List(Of ClassDriverWorkLog)
        Try
            Dim strSQL As String = "SELECT     DriverWorkLog.*, GroupInfo.GroupName, Vehicle.SimNO, Driver.DriverCardId, Driver.DriverPhone, Driver.DriverICCard" & vbCrLf &
"FROM         DriverWorkLog INNER JOIN" & vbCrLf &
"                      Vehicle ON DriverWorkLog.terminalid = Vehicle.TerminalID INNER JOIN" & vbCrLf &
"                      _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN" & vbCrLf &
"                      GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN" & vbCrLf &
"                      Driver ON DriverWorkLog.driverID = Driver.DriverID " &
" WHERE (DriverWorkLog.createDate > '" + CStr(st) + "') AND (DriverWorkLog.createDate < '" + CStr(et) + "') AND (DriverWorkLog.driverName = '" + Replace(Trim(driverName), "'", "''") + "') and _Grouping.centersn=" + CStr(centersn) & _
" order by DriverWorkLog.createdate asc"

            Using idr As IDataReader = SqlGetReader(sqlCon, strSQL, "GetDriverWorkLogListByDriverName")
                Dim tmpObjectList As New List(Of ClassDriverWorkLog)
                While idr.Read
                    Dim tmpObject As ClassDriverWorkLog = Me.GetDriverWorkLogFromReader(idr, True, True, "GetDriverWorkLogListByDriverName")
                    If Not tmpObject Is Nothing Then
                        tmpObject.driverIcCard = idr("driverIcCard")
                        tmpObject.driverPhone = idr("DriverPhone")
                        tmpObjectList.Add(tmpObject)
                    End If
                End While
                Return tmpObjectList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDriverWorkLogListByDriverName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates. Any failure is logged and gives Nothing.
    ''' </summary>
    Public Function GetAllLastDriverWorkLogByWorkState(ByVal dbStr As String, ByVal workState As EnumDriverWorkState) As List(Of ClassDriverWorkLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetAllLastDriverWorkLogByWorkState(sqlCon, workState)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllLastDriverWorkLogByWorkState")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The NOT EXISTS keeps each row for which no later row of the same terminal exists, which is
    ''' the terminal's newest row. The state filter is applied afterwards. For example, a terminal
    ''' with 登签 at 08:00 and 退签 at 17:00 has 退签 as its newest row and is absent from a 登签 request,
    ''' rather than returning the 08:00 row. Rows that tie for the newest time are all returned.
    ''' </summary>
    Public Function GetAllLastDriverWorkLogByWorkState(ByVal sqlCon As IDbConnection, ByVal workState As EnumDriverWorkState) As List(Of ClassDriverWorkLog)
        Try
            Dim workstatebyte As Byte = CByte(workState)
            Dim strSQL As String = "select * from driverworklog as t where not exists(select top 1 * from driverworklog where  terminalid=t.terminalid and createdate>t.createdate ) and t.workstate=" + CStr(workstatebyte)
            Using idr As IDataReader = SqlGetReader(sqlCon, strSQL, "GetAllLastDriverWorkLogByWorkState")
                Dim tmpList As New List(Of ClassDriverWorkLog)
                While idr.Read
                    Dim tmpObject As ClassDriverWorkLog = Me.GetDriverWorkLogFromReader(idr, False, False, "GetAllLastDriverWorkLogByWorkState")
                    If Not tmpObject Is Nothing Then
                        tmpList.Add(tmpObject)
                    End If
                End While
                Return tmpList
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllLastDriverWorkLogByWorkState")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates. Any failure is logged and gives Nothing.
    ''' </summary>
    Public Function GetDriverLastWorkLogByTid(ByVal dbStr As String, ByVal tid As String, ByVal endDate As Date) As ClassDriverWorkLog
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetDriverLastWorkLogByTid(sqlCon, tid, endDate)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDriverLastWorkLogByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Newest row for the terminal at or before endDate, or Nothing when there is none.
    ''' BatchRecDriverWorkLog and UpdateWorkLogHash both rely on it to read the current state.
    ''' </summary>
    Public Function GetDriverLastWorkLogByTid(ByVal sqlCon As IDbConnection, ByVal tid As String, ByVal endDate As Date) As ClassDriverWorkLog
        Try
            Dim strSQL As String = "select top 1 * from driverworklog where terminalid='" + Replace(tid, "'", "''") + "' and  createDate<='" + CStr(endDate) + "' order by createdate desc"
            Using idr As IDataReader = SqlGetReader(sqlCon, strSQL, "GetDriverLastWorkLogByTid")
                While idr.Read
                    Return Me.GetDriverWorkLogFromReader(idr, False, False, "GetDriverLastWorkLogByTid")
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDriverLastWorkLogByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates. Any failure is logged and gives Nothing.
    ''' </summary>
    Public Function GetDriverLast2WorkLogByTid(ByVal dbStr As String, ByVal tid As String) As ClassDriverWorkLog
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.GetDriverLast2WorkLogByTid(sqlCon, tid)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDriverLast2WorkLogByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the second-newest row for the terminal. The query reads at most two rows in
    ''' descending time order, skips the first with the counter, and maps the second. A terminal
    ''' with zero or one row gets Nothing.
    ''' </summary>
    Public Function GetDriverLast2WorkLogByTid(ByVal sqlCon As IDbConnection, ByVal tid As String) As ClassDriverWorkLog
        Try
            Dim strSQL As String = "select top 2 * from driverworklog where terminalid='" + Replace(tid, "'", "''") + "' order by createdate desc"
            Dim i As Integer = 0
            Using idr As IDataReader = SqlGetReader(sqlCon, strSQL, "GetDriverLast2WorkLogByTid")
                While idr.Read
                    If i = 1 Then
                        Return Me.GetDriverWorkLogFromReader(idr, False, False, "GetDriverLast2WorkLogByTid")
                    Else
                        i += 1
                    End If
                End While
            End Using
            Return Nothing
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDriverLast2WorkLogByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates. Any failure is logged and gives -1.
    ''' </summary>
    Public Function InsertDriverWorkLog(ByVal dbStr As String, ByVal drLog As ClassDriverWorkLog) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Me.InsertDriverWorkLog(sqlCon, drLog)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertDriverWorkLog")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Calls the InsertDriverWorkLog stored procedure with one parameter per field and returns the
    ''' ExecuteNonQuery count, or -1 after a logged exception. ExecuteNonQuery also returns -1 when
    ''' the procedure suppresses row counts, so -1 alone does not separate the two cases.
    ''' </summary>
    Public Function InsertDriverWorkLog(ByVal sqlCon As IDbConnection, ByVal drlog As ClassDriverWorkLog) As Integer
        Try
            Using dc As IDbCommand = sqlCon.CreateCommand
                dc.Connection = sqlCon
                dc.CommandType = CommandType.StoredProcedure
                dc.CommandText = "InsertDriverWorkLog"
                With drlog
                    AddIdbSQLParameter("@driverID", .driverID, dc)
                    ' The enum is passed as its Byte value, the same form in which the queries
                    ' compare workState.
                    Dim wsbyte As Byte = CByte(.workState)
                    AddIdbSQLParameter("@workState", wsbyte, dc)
                    AddIdbSQLParameter("@createDate", .createDate, dc)
                    AddIdbSQLParameter("@vehicleNo", .VehicleNo, dc)
                    AddIdbSQLParameter("@terminalid", .terminalid, dc)
                    AddIdbSQLParameter("@driverName", .DriverName, dc)
                    AddIdbSQLParameter("@lng", .lng, dc)
                    AddIdbSQLParameter("@lat", .lat, dc)
                    AddIdbSQLParameter("@tag", .tag, dc)
                    AddIdbSQLParameter("@temp", .temp, dc)
                    AddIdbSQLParameter("@oil", .oil, dc)
                    AddIdbSQLParameter("@mile", .mile, dc)
                    AddIdbSQLParameter("@speed", .speed, dc)
                    AddIdbSQLParameter("@weight", .weight, dc)
                    Return dc.ExecuteNonQuery
                End With
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertDriverWorkLog1")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates. Any failure is logged and gives Nothing.
    ''' </summary>
    Public Function SelectDriverWorkLogByTidList(ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String, ByVal tidArr As String(), ByVal csn As Integer) As List(Of ClassDriverWorkLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return SelectDriverWorkLogByTidList(startTime, endTime, sqlCon, tidArr, csn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SelectDriverWorkLogByTidList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Fetches every row for the centre between startTime and endTime, both inclusive, then filters
    ''' in memory by terminal. The result is grouped in tidArr order, with rows inside a group in
    ''' reader order, since the SQL has no ORDER BY. For example, tidArr {"B","A","B"} gives B's
    ''' rows, then A's, then B's again. The terminal match is exact and untrimmed, and a Nothing
    ''' tidArr makes the loop throw, which yields Nothing.
    ''' </summary>
    Public Function SelectDriverWorkLogByTidList(ByVal startTime As Date, ByVal endTime As Date, ByVal sqlCon As IDbConnection, ByVal tidArr As String(), ByVal csn As Integer) As List(Of ClassDriverWorkLog)
        Try
            Dim strSQL As String = "SELECT     DriverWorkLog.*, GroupInfo.GroupName, Vehicle.SimNO, Driver.DriverCardId, Driver.DriverPhone, Driver.DriverICCard" & vbCrLf &
"FROM         DriverWorkLog INNER JOIN" & vbCrLf &
"                      Vehicle ON DriverWorkLog.terminalid = Vehicle.TerminalID INNER JOIN" & vbCrLf &
"                      _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN" & vbCrLf &
"                      GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN" & vbCrLf &
"                      Driver ON DriverWorkLog.driverID = Driver.DriverID" & vbCrLf &
"where DriverWorkLog.createDate>='" + CStr(startTime) + "' and DriverWorkLog.createDate<='" + CStr(endTime) + "'  and _Grouping.CenterSN=" + CStr(csn)

            Dim all As New List(Of ClassDriverWorkLog)

            Using idr As IDataReader = SqlGetReader(sqlCon, strSQL, "SelectDriverWorkLogByTidList")
                While idr.Read
                    Dim tmpObject As ClassDriverWorkLog = Me.GetDriverWorkLogFromReader(idr, True, True, "SelectDriverWorkLogByTidList")
                    If Not tmpObject Is Nothing Then
                        tmpObject.driverIcCard = idr("driverIcCard")
                        tmpObject.driverPhone = idr("DriverPhone")
                        all.Add(tmpObject)
                    End If
                End While
            End Using

            Dim al As New List(Of ClassDriverWorkLog)
            For Each tid As String In tidArr

                ' ToList never returns Nothing, so only the Count check in the next line has an
                ' effect.
                Dim tmpList As List(Of ClassDriverWorkLog) = (From dw In all Select dw Where dw.terminalid = tid).ToList()
                If Not tmpList Is Nothing AndAlso tmpList.Count > 0 Then al.AddRange(tmpList)

            Next

            Return al
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SelectDriverWorkLogByTidList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates. Any failure is logged and gives Nothing.
    ''' </summary>
    Public Function SelectDriverWorkLogByTidList(ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String) As List(Of ClassDriverWorkLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return SelectDriverWorkLogByTidList(startTime, endTime, sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SelectDriverWorkLogByTidList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same join and inclusive time range as the filtered overload, but with no centre or terminal
    ''' filter and no ordering. Every joined row in the range is returned.
    ''' </summary>
    Public Function SelectDriverWorkLogByTidList(ByVal startTime As Date, ByVal endTime As Date, ByVal sqlCon As IDbConnection) As List(Of ClassDriverWorkLog)
        Try
            Dim strSQL As String = "SELECT     DriverWorkLog.*, GroupInfo.GroupName, Vehicle.SimNO, Driver.DriverCardId, Driver.DriverPhone, Driver.DriverICCard" & vbCrLf &
"FROM         DriverWorkLog INNER JOIN" & vbCrLf &
"                      Vehicle ON DriverWorkLog.terminalid = Vehicle.TerminalID INNER JOIN" & vbCrLf &
"                      _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN" & vbCrLf &
"                      GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN" & vbCrLf &
"                      Driver ON DriverWorkLog.driverID = Driver.DriverID " &
" where DriverWorkLog.createDate>='" + CStr(startTime) + "' and DriverWorkLog.createDate<='" + CStr(endTime) + "'"
            Dim all As New List(Of ClassDriverWorkLog)
            Using idr As IDataReader = SqlGetReader(sqlCon, strSQL, "SelectDriverWorkLogByTidList")
                While idr.Read
                    Dim tmpObject As ClassDriverWorkLog = Me.GetDriverWorkLogFromReader(idr, True, True, "SelectDriverWorkLogByTidList")
                    If Not tmpObject Is Nothing Then
                        tmpObject.driverIcCard = idr("driverIcCard")
                        tmpObject.driverPhone = idr("DriverPhone")
                        all.Add(tmpObject)
                    End If
                End While
            End Using

            Return all
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SelectDriverWorkLogByTidList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and delegates. Any failure is logged and gives Nothing.
    ''' </summary>
    Public Function SelectDriverWorkLogByTid(ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String, ByVal tid As String) As List(Of ClassDriverWorkLog)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return SelectDriverWorkLogByTid(startTime, endTime, sqlCon, tid)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SelectDriverWorkLogByTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Inclusive time range for a single terminal, whose id is trimmed and quote-doubled. Mapping
    ''' errors are logged under SelectDriverWorkLogByTidList, and an outer exception is logged under
    ''' GetDriverWorkLog1.
    ''' </summary>
    Public Function SelectDriverWorkLogByTid(ByVal startTime As Date, ByVal endTime As Date, ByVal sqlCon As IDbConnection, ByVal tid As String) As List(Of ClassDriverWorkLog)
        Try
            Dim strSQL As String = "SELECT     DriverWorkLog.*, GroupInfo.GroupName, Vehicle.SimNO, Driver.DriverCardId, Driver.DriverPhone, Driver.DriverICCard" & vbCrLf &
"FROM         DriverWorkLog INNER JOIN" & vbCrLf &
"                      Vehicle ON DriverWorkLog.terminalid = Vehicle.TerminalID INNER JOIN" & vbCrLf &
"                      _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN" & vbCrLf &
"                      GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN" & vbCrLf &
"                      Driver ON DriverWorkLog.driverID = Driver.DriverID" & vbCrLf &
"where DriverWorkLog.createDate>='" + CStr(startTime) + "' and DriverWorkLog.createDate<='" + CStr(endTime) + "'  and DriverWorkLog.terminalid='" + Replace(Trim(tid), "'", "''") + "'"
            Dim all As New List(Of ClassDriverWorkLog)
            Using idr As IDataReader = SqlGetReader(sqlCon, strSQL, "SelectDriverWorkLogByTidList")
                While idr.Read
                    Dim tmpObject As ClassDriverWorkLog = Me.GetDriverWorkLogFromReader(idr, True, True, "SelectDriverWorkLogByTidList")
                    If Not tmpObject Is Nothing Then
                        tmpObject.driverIcCard = idr("driverIcCard")
                        tmpObject.driverPhone = idr("DriverPhone")
                        all.Add(tmpObject)
                    End If
                End While
            End Using

            Return all
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDriverWorkLog1")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one record from the current reader row by column name. The flags have to be True only
    ''' when the query selects simno and groupName, as the join queries do, because a missing column
    ''' throws. Any exception is logged with src and gives Nothing, which the list methods skip and
    ''' the single-row methods return as is. driverName and vehicleNo are trimmed, while terminalid
    ''' is not.
    ''' </summary>
    Public Function GetDriverWorkLogFromReader(ByVal r As IDataReader, ByVal isContainsGroupName As Boolean, ByVal isContainsSimNo As Boolean, ByVal src As String) As ClassDriverWorkLog
        Try
            Dim driverWorkLog As New ClassDriverWorkLog
            With driverWorkLog
                .createDate = r("createDate")
                .driverID = r("driverID")
                .DriverName = Trim(r("driverName"))
                .logID = r("logID")
                .VehicleNo = Trim(r("vehicleNo"))
                .workState = r("workState")
                ' lng and lat go through isDoubleDbNull, unlike the other numeric columns, which
                ' are assigned straight from the reader.
                .lng = isDoubleDbNull(r, "lng")
                .lat = isDoubleDbNull(r, "lat")
                .terminalid = r("terminalid")
                If isContainsSimNo Then
                    .simNo = r("simno")
                End If
                .tag = r("tag")
                .oil = r("oil")
                .weight = r("weight")
                .mile = r("mile")
                .temp = r("temp")
                .speed = r("speed")
                If isContainsGroupName Then
                    .groupName = r("groupName")
                End If
            End With
            Return driverWorkLog
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetClassDriverWorkLogFromReader:" + src)
        End Try
        Return Nothing
    End Function
End Class
