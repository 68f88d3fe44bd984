' Keeps an in-memory cache of sensor configuration rows keyed by terminal id, and provides the
' database reads and writes for the OcSensorConfig table and its OcSensorConfigTmp companion.
' InitHash loads every config joined to an enabled vehicle and groups the rows into per-terminal
' lists; the GetConfigFromHash overloads then filter those lists by sensor type and sensor id.
' EnableMonitor attaches a change monitor whose event reloads only the affected terminals, using
' the connection string stored by InitHash, so InitHash should run before changes arrive. Each
' database operation comes as a pair: a connection-string overload opens a connection and
' delegates to an IDbConnection overload that builds the SQL text. Failures are logged and
' reported as Nothing or -1 rather than thrown.
Option Strict On
Option Explicit On
Imports WindowsControlLibrary.Toilet
Imports NetLibrary.ModuleSql
Imports CommonDll.ModuleMem
Imports CommonDll

Namespace Toilet

Public Class ClassOCSensorConfigManager
    Implements InterfaceSqlCommon(Of ClassOCSensorConfig)
    ''' <summary>
    ''' Assigning an instance here is what wires dbMonitor_OCSensorConfigChangeEvent through its
    ''' Handles clause; while this is Nothing, the cache is never refreshed.
    ''' </summary>
    Private WithEvents dbMonitor As ClassMonitorOcSensorConfigTmpChange
    ''' <summary>
    ''' Maps terminal id (String) to List(Of ClassOCSensorConfig). Hashtable.Synchronized locks each
    ''' single read and write, so writes from the change event and reads from callers do not
    ''' collide. A list taken out of it is still the shared stored object.
    ''' </summary>
    Dim sensorConfigHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Connection string remembered by InitHash for later reloads; it stays empty until InitHash
    ''' runs.
    ''' </summary>
    Dim _dbStr As String = ""

    ''' <summary>
    ''' The connection is cast to SqlConnection, so a connection of another provider fails the cast.
    ''' That failure and any constructor failure are logged, and dbMonitor keeps its previous value.
    ''' </summary>
    Public Sub EnableMonitor(monitorConn As IDbConnection, monitorDBStr As String, isWriteLog As Boolean)
        Try
            dbMonitor = New ClassMonitorOcSensorConfigTmpChange(CType(monitorConn, SqlClient.SqlConnection), monitorDBStr, isWriteLog)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "EnableMonitor")
        End Try
    End Sub

    ''' <summary>
    ''' 刷新缓存
    ''' </summary>
    Private Sub dbMonitor_OCSensorConfigChangeEvent(sender As Object, e As SqlClient.SqlNotificationEventArgs, ocSensorConfigList As List(Of ClassOCSensorConfig)) Handles dbMonitor.OCSensorConfigChangeEvent
        Try
            '显示所有的更新
            For Each one In ocSensorConfigList
                ' Add, update and delete all take the same path: the terminal's whole list is
                ' fetched again and replaces the cached entry. A deleted sensor disappears because
                ' it is missing from the fresh rows. After the last sensor of a terminal is
                ' deleted, the key keeps an empty list. If the reload fails, the key holds
                ' Nothing, and GetConfigFromHash returns Nothing for that terminal.
                Select Case one.oprState
                    Case EnumDatabaseOprState.更新
                        sensorConfigHash(one.terminalid) = ReloadListByExactTid(one.terminalid)
                    Case EnumDatabaseOprState.删除
                        sensorConfigHash(one.terminalid) = ReloadListByExactTid(one.terminalid)
                    Case EnumDatabaseOprState.添加
                        sensorConfigHash(one.terminalid) = ReloadListByExactTid(one.terminalid)
                End Select
                ' Every received row is logged, including one whose oprState matches no case and
                ' leaves the cache untouched.
                ClassMyLog.WriteEntry("收到更新：" & ConvertClassToString(one))
            Next
        Catch ex As Exception
            ' An exception ends the loop, so rows after the failing one are not applied to the
            ' cache.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "dbMonitor_OCSensorConfigChangeEvent")
        End Try
    End Sub

    ''' <summary>
    ''' GetListByTid matches with LIKE '%tid%', so asking for terminal 12 also returns rows for 112
    ''' or 1234. The exact-equality filter keeps only the requested terminal. A Nothing from a
    ''' failed query is passed through unchanged.
    ''' </summary>
    Private Function ReloadListByExactTid(tid As String) As List(Of ClassOCSensorConfig)
        Dim l = GetListByTid(_dbStr, tid)
        If l IsNot Nothing Then
            l = (From oc In l Where oc.terminalid = tid).ToList
        End If
        Return l
    End Function

    ''' <summary>
    ''' An empty tid turns the LIKE pattern into '%%', which matches every terminal id, so one query
    ''' loads all configs of enabled vehicles. The connection string is stored first because later
    ''' reloads depend on it.
    ''' </summary>
    Public Sub InitHash(dbStr As String)
        _dbStr = dbStr
        '先加载所有，然后分组添加到hash
        Dim list = Me.GetListByTid(dbStr, "")
        If list IsNot Nothing Then
            ' Rows are grouped by distinct terminal id. For example, rows for terminals A, A, B
            ' give key A with two configs and key B with one.
            Dim tidlist As List(Of String) = (From oc In list Select oc.terminalid).Distinct.ToList
            For Each tid In tidlist
                Dim l = (From oc In list Where oc.terminalid = tid).ToList
                ' Hashtable.Add throws if the key already exists, so InitHash expects an empty
                ' cache. Calling it a second time fails on the first repeated terminal, and that
                ' exception reaches the caller. A failed query leaves the cache empty.
                sensorConfigHash.Add(tid, l)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns the cached list object itself. An unknown terminal gives Nothing, because the
    ''' Hashtable indexer yields Nothing for a missing key and CType passes it through.
    ''' </summary>
    Public Function GetConfigFromHash(tid As String) As List(Of ClassOCSensorConfig)
        Return CType(sensorConfigHash(tid), List(Of ClassOCSensorConfig))
    End Function
    ''' <summary>
    ''' Builds a new list that holds only the given sensor type. An unknown terminal gives Nothing;
    ''' a known terminal with no sensor of that type gives an empty list.
    ''' </summary>
    Public Function GetConfigFromHash(tid As String, sensorType As EnumExternalDeviceIDF3) As List(Of ClassOCSensorConfig)
        Dim ll As List(Of ClassOCSensorConfig) = CType(sensorConfigHash(tid), List(Of ClassOCSensorConfig))
        If ll IsNot Nothing Then
            ll = (From oc In ll Where oc.sensorType = sensorType).ToList
        End If
        Return ll
    End Function
    ''' <summary>
    ''' Narrows the result further by sensorID and returns the first match. The result is Nothing
    ''' when the terminal, the type or the id is not found.
    ''' </summary>
    Public Function GetConfigFromHash(tid As String, sensorType As EnumExternalDeviceIDF3, sensorID As Integer) As ClassOCSensorConfig
        Dim ll As List(Of ClassOCSensorConfig) = Me.GetConfigFromHash(tid, sensorType)
        If ll IsNot Nothing AndAlso ll.Count > 0 Then
            ll = (From oc In ll Where oc.sensorID = sensorID).ToList
            If ll IsNot Nothing AndAlso ll.Count > 0 Then
                Return ll(0)
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' The connection-string overloads all follow this pattern: open a connection, delegate to the
    ''' other overload, and let Using close the connection even when the inner call returns.
    ''' </summary>
    Public Function GetListFromTmp(dbStr As String) As List(Of ClassOCSensorConfig)
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListFromTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads every row of OcSensorConfigTmp, including oprState, through GetClassFromReaderTmp.
    ''' Rows that fail to convert are skipped. An empty table gives an empty list, while a query
    ''' failure gives Nothing.
    ''' </summary>
    Public Function GetListFromTmp(ByVal sqlCon As IDbConnection) As List(Of ClassOCSensorConfig)
        Try
            Dim sql As String = "select * FROM OcSensorConfigTmp "
            Dim list As New List(Of ClassOCSensorConfig)
            Using r As IDataReader = SqlGetReader(sqlCon, sql, "GetListFromTmp")
                While r.Read
                    Dim p As ClassOCSensorConfig = GetClassFromReaderTmp(r)
                    If p IsNot Nothing Then
                        list.Add(p)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function

    Public Function truncateTmp(dbStr As String) As Integer
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return truncateTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ truncateTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Empties OcSensorConfigTmp. The result of SqlExecuteNonQuery is returned, or -1 after a
    ''' logged failure.
    ''' </summary>
    Public Function truncateTmp(ByVal sqlCon As IDbConnection) As Integer
        Try
            Dim sql As String = "truncate table OcSensorConfigTmp"
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ truncateTmp")
        End Try
        Return -1
    End Function

    Public Function Delete(dbStr As String, t As ClassOCSensorConfig) As Integer Implements InterfaceSqlCommon(Of ClassOCSensorConfig).Delete
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The row is chosen by sn alone, and every other field of t is ignored. A Nothing t throws on
    ''' t.sn and is reported as -1.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, t As ClassOCSensorConfig) As Integer Implements InterfaceSqlCommon(Of ClassOCSensorConfig).Delete
        Try
            Dim sql As String = "DELETE FROM OcSensorConfig where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ Delete")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Despite the interface member name, this removes the row whose sn equals the given number.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassOCSensorConfig).DeleteByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    Public Function DeleteBySn(ByVal sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassOCSensorConfig).DeleteByFlag
        Try
            Dim sql As String = "DELETE FROM OcSensorConfig where sn=" & sn
            Return SqlExecuteNonQuery(sqlCon, sql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    Public Function GetClassByFlag(dbStr As String, sn As Integer) As ClassOCSensorConfig Implements InterfaceSqlCommon(Of ClassOCSensorConfig).GetClassByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The While returns on the first row, so at most one object comes back. No row, a conversion
    ''' failure or a query error all give Nothing.
    ''' </summary>
    Public Function GetClassBySn(ByVal sqlCon As IDbConnection, sn As Integer) As ClassOCSensorConfig Implements InterfaceSqlCommon(Of ClassOCSensorConfig).GetClassByFlag
        Try
            Dim sql As String = "select * FROM OcSensorConfig where sn=" & sn
            Using r As IDataReader = SqlGetReader(sqlCon, sql, "GetClassBySn")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByTidSensorID(dbStr As String, sensorID As Integer, tid As String, sensorType As EnumExternalDeviceIDF3) As ClassOCSensorConfig
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClassByTidSensorID(sqlCon, sensorID, tid, sensorType)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ GetClassByTidSensorID")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByTidSensorID(ByVal sqlCon As IDbConnection, sensorID As Integer, tid As String, sensorType As EnumExternalDeviceIDF3) As ClassOCSensorConfig
        Try
            ' CByte throws OverflowException for an enum value above 255; the exception is caught
            ' and the method returns Nothing.
            Dim etype As Integer = CByte(sensorType)
            ' tid is trimmed and its single quotes are doubled so that it stays inside the SQL
            ' string literal. This is an exact match, unlike the LIKE in GetListByTid.
            Dim sql As String = "select * FROM OcSensorConfig where sensorID=" & sensorID & " and terminalid='" & Replace(Trim(tid), "'", "''") & "' and sensorType=" & etype
            Using r As IDataReader = SqlGetReader(sqlCon, sql, "GetClassByTidSensorID")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ GetClassByTidSensorID")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Satisfies the string-flag form of GetClassByFlag. It always returns Nothing and never
    ''' touches the database.
    ''' </summary>
    Public Function GetClassByFlagNotUse(dbStr As String, flag As String) As ClassOCSensorConfig Implements InterfaceSqlCommon(Of ClassOCSensorConfig).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, flag As String) As ClassOCSensorConfig Implements InterfaceSqlCommon(Of ClassOCSensorConfig).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one row by column name. A DBNull in any string or date column makes CStr or CDate
    ''' throw. The whole row then becomes Nothing, and the list readers drop it. oprState is not
    ''' read here, so it keeps its default.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassOCSensorConfig Implements InterfaceSqlCommon(Of ClassOCSensorConfig).GetClassFromReader
        Try
            Dim p As New ClassOCSensorConfig
            p.createDate = CDate(r("createDate"))
            p.displayName = CStr(r("displayName"))
            p.installPos = CStr(r("installPos"))
            p.sensorID = CInt(r("sensorID"))
            p.sn = CInt(r("sn"))
            p.terminalid = CStr(r("terminalid"))
            ' sensorType is stored as a byte and converted back to the enum. Insert and Update use
            ' CByte for the same mapping in the other direction.
            p.sensorType = CType(CByte(r("sensorType")), EnumExternalDeviceIDF3)
            p.tag = CStr(r("tag"))
            Return p
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Uses the same mapping as GetClassFromReader plus oprState, which is read only from the temp
    ''' table rows.
    ''' </summary>
    Public Function GetClassFromReaderTmp(r As IDataReader) As ClassOCSensorConfig
        Try
            Dim p As New ClassOCSensorConfig
            p.createDate = CDate(r("createDate"))
            p.displayName = CStr(r("displayName"))
            p.installPos = CStr(r("installPos"))
            p.sensorID = CInt(r("sensorID"))
            p.sn = CInt(r("sn"))
            p.terminalid = CStr(r("terminalid"))
            p.sensorType = CType(CByte(r("sensorType")), EnumExternalDeviceIDF3)
            p.oprState = CType(CByte(r("oprState")), EnumDatabaseOprState)
            p.tag = CStr(r("tag"))
            Return p
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function


    Public Function GetListByFlag(dbStr As String, centesn As Integer) As List(Of ClassOCSensorConfig) Implements InterfaceSqlCommon(Of ClassOCSensorConfig).GetListByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centesn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function
    Public Function GetListByCentersn(ByVal sqlCon As IDbConnection, centesn As Integer) As List(Of ClassOCSensorConfig) Implements InterfaceSqlCommon(Of ClassOCSensorConfig).GetListByFlag
        Try
            ' The integer center number is formatted into the SQL text, so no quoting is needed.
            ' Select * returns columns from all three joined tables, and GetClassFromReader picks
            ' the ones it needs by name. Only configs of enabled vehicles grouped under the given
            ' center are returned.
            Dim sql As String = String.Format("SELECT   * FROM _Grouping INNER JOIN 
Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN 
OcSensorConfig ON Vehicle.TerminalID = OcSensorConfig.terminalID 
where _Grouping.CenterSN={0} and Vehicle.VehicleEnableState='true'", centesn)
            Using r As IDataReader = SqlGetReader(sqlCon, sql, "ClassSensorConfigManager_ GetListByCentersn")
                Dim list As New List(Of ClassOCSensorConfig)
                While r.Read
                    Dim p As ClassOCSensorConfig = GetClassFromReader(r)
                    If p IsNot Nothing Then
                        list.Add(p)
                    End If
                End While
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetListByTid(dbStr As String, tid As String) As List(Of ClassOCSensorConfig) Implements InterfaceSqlCommon(Of ClassOCSensorConfig).GetListByFlag
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTid(sqlCon, tid)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ GetListByTid")
        End Try
        Return Nothing
    End Function

    Public Function GetListByTid(ByVal sqlCon As IDbConnection, tid As String) As List(Of ClassOCSensorConfig) Implements InterfaceSqlCommon(Of ClassOCSensorConfig).GetListByFlag
        Try
            ' The join requires an enabled vehicle, so configs of disabled vehicles, or of
            ' terminals without a vehicle, are never returned or cached. Quotes in tid are
            ' doubled, and LIKE makes this a substring match, which ReloadListByExactTid narrows
            ' afterwards.
            Dim sql As String = String.Format("SELECT   OcSensorConfig.* 
FROM      OcSensorConfig INNER JOIN
                Vehicle ON OcSensorConfig.terminalID = Vehicle.TerminalID
WHERE   (OcSensorConfig.terminalID LIKE '%{0}%' and Vehicle.VehicleEnableState='true')", Replace(tid, "'", "''"))
            Using r As IDataReader = SqlGetReader(sqlCon, sql, "GetListByTid")
                Dim list As New List(Of ClassOCSensorConfig)
                While r.Read
                    Dim p As ClassOCSensorConfig = GetClassFromReader(r)
                    If p IsNot Nothing Then
                        list.Add(p)
                    End If
                End While
                Return list
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ GetListByTid")
        End Try
        Return Nothing
    End Function

    Public Function Insert(dbStr As String, t As ClassOCSensorConfig) As Integer Implements InterfaceSqlCommon(Of ClassOCSensorConfig).Insert
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(ByVal sqlCon As IDbConnection, t As ClassOCSensorConfig) As Integer Implements InterfaceSqlCommon(Of ClassOCSensorConfig).Insert
        Try
            With t
                ' sn is left out of the column list. Text fields are trimmed and their quotes
                ' doubled. createDate is written in the ISO 8601 "T" form with invariant culture,
                ' so the text does not depend on the machine's regional settings.
                Dim sql As String = "INSERT INTO OcSensorConfig " & _
                                    " (sensorID, terminalID, displayName, installPos, createDate, sensorType, tag) " & _
                                    " VALUES(" & .sensorID & ",'" & Replace(Trim(.terminalid), "'", "''") & "' ,'" & Replace(Trim(.displayName), "'", "''") & "' ,'" & Replace(Trim(.installPos), "'", "''") & "' ,'" & .createDate.ToString("yyyy-MM-ddTHH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture) & "'," & CByte(.sensorType) & ",'" & Replace(Trim(.tag), "'", "''") & "')"
                Return SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(dbStr As String, t As ClassOCSensorConfig) As Integer Implements InterfaceSqlCommon(Of ClassOCSensorConfig).Update
        Try
            Using sqlCon = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal sqlCon As IDbConnection, t As ClassOCSensorConfig) As Integer Implements InterfaceSqlCommon(Of ClassOCSensorConfig).Update
        Try
            With t
                ' createDate is set to the current local time instead of t.createDate, so every
                ' update restamps the row. The row is chosen by t.sn, and every other listed
                ' column is overwritten with the values from t.
                Dim sql As String = "UPDATE    OcSensorConfig " & _
                                    " SET sensorID =" & .sensorID & ", terminalID ='" & Replace(Trim(.terminalid), "'", "''") & "', displayName ='" & Replace(Trim(.displayName), "'", "''") & "', installPos ='" & Replace(Trim(.installPos), "'", "''") & "', createDate ='" & Now.ToString("yyyy-MM-ddTHH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture) & "',sensorType=" & CByte(.sensorType) & ",tag='" & Replace(Trim(.tag), "'", "''") & "' where sn=" & t.sn
                Return SqlExecuteNonQuery(sqlCon, sql)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassSensorConfigManager_ Update")
        End Try
        Return -1
    End Function


End Class

End Namespace
