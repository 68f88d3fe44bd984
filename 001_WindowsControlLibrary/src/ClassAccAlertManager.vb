' Keeps the per-terminal ACC alert settings in a shared, synchronized in-memory table and checks
' incoming position packets against it, raising accAlert with a copy of each packet that should
' alarm. ReadConfig fills the table from AccAlertSet rows joined to Vehicle, AddConfig and
' RemoveConfig adjust single entries, and BatchRec reads it, so settings must be loaded before any
' packet can alert. Each database operation comes as a pair: the connection-string overload opens
' and disposes a connection and delegates to the IDbConnection overload, which runs the SQL.
' Failures are logged and returned as -1 or Nothing instead of being thrown, and InsertAccAlertSet
' updates first and inserts only when no row changed.
Imports NetLibrary
Imports CommonDll

Public Class ClassAccAlertManager
    ''' <summary>
    ''' Maps a terminal ID to its ClassAccAlert setting and is the only state BatchRec reads. The
    ''' Synchronized wrapper serializes each single Hashtable call. It does not serialize a sequence
    ''' of calls such as ContainsKey followed by a read.
    ''' </summary>
    Private accAlertSetHash As Hashtable

    Public Sub New()
        accAlertSetHash = Hashtable.Synchronized(New Hashtable)
    End Sub

    ''' <summary>
    ''' 从数据库读取ACC报警配置信息
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <remarks></remarks>
    Public Sub ReadConfig(ByVal dbStr As String)
        ' A failed read returns Nothing and leaves the cache as it was. The cache is never cleared
        ' here, so a terminal whose setting was deleted from the database keeps its entry until
        ' RemoveConfig is called for it.
        Dim aas As List(Of ClassAccAlert) = GetAccAlertSet(dbStr)
        If aas IsNot Nothing Then
            For Each aa As ClassAccAlert In aas
                ' An entry already held, or a terminal that appears twice in the list, is
                ' replaced by the later setting.
                accAlertSetHash(aa.Terminalid) = aa
            Next
        End If
    End Sub

    ''' <summary>
    ''' 删除一条ACC报警配置信息
    ''' </summary>
    ''' <param name="aa"></param>
    ''' <remarks></remarks>
    Public Sub RemoveConfig(ByVal aa As ClassAccAlert)
        ' A Nothing setting is ignored. A setting whose Terminalid is Nothing still reaches
        ' ContainsKey, which throws because Hashtable rejects a null key.
        If aa IsNot Nothing Then
            If accAlertSetHash.ContainsKey(aa.Terminalid) Then
                accAlertSetHash.Remove(aa.Terminalid)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 更新一条ACC报警配置信息
    ''' </summary>
    ''' <param name="aa"></param>
    ''' <remarks></remarks>
    Public Sub AddConfig(ByVal aa As ClassAccAlert)
        ' Both branches store the setting under its Terminalid, so the call inserts a new entry or
        ' replaces an existing one. The object itself is stored, so later changes to it, such as
        ' the AlertDate stamp in BatchRec, are seen through the cache.
        If aa IsNot Nothing Then
            If accAlertSetHash.ContainsKey(aa.Terminalid) = False Then
                accAlertSetHash(aa.Terminalid) = aa
            Else
                accAlertSetHash(aa.Terminalid) = aa
            End If
        End If
    End Sub

    ''' <summary>
    ''' ACC报警(位置信息包)
    ''' </summary>
    ''' <remarks></remarks>
    Public Event accAlert(ByVal sender As Object, ByVal sm As ClassSendMsg)

    ''' <summary>
    ''' 接收到数据包
    ''' </summary>
    ''' <param name="sm"></param>
    ''' <remarks></remarks>
    Public Sub BatchRec(ByVal sm As ClassSendMsg, ByVal alertInterval As Integer)
        ' Every exception is logged and swallowed, so the caller is not told when a packet fails
        ' part-way. If the failure comes after SetAlertType, sm may already have been changed.
        Try
            ' Only the two interval-position protocol numbers are examined; any other packet
            ' passes through untouched.
            Select Case sm.MyProtocolNo
                Case AckInfo.RecIntervalPosition, AckInfo.RecIntervalPositionGps
                    ' A terminal with no cached setting never alerts, so ReadConfig or AddConfig
                    ' must have run for it first.
                    If accAlertSetHash.ContainsKey(sm.MyTerminalID) Then
                        Dim aa As ClassAccAlert = accAlertSetHash(sm.MyTerminalID)
                        ' CheckIsNeedAlert decides from the packet whether the setting applies at
                        ' all. The two checks below then pick the alert kind by the packet's power
                        ' state.
                        If aa.CheckIsNeedAlert(sm) Then
                            ' In VB the comparison binds tighter than And, so this reads as
                            ' accOffAlert And (IsPowerOn = ACC_OFF).
                            If (aa.accOffAlert And sm.IsPowerOn = EnumIsPowerOn.ACC_OFF) Then
                                ' This is a rate limit. With alertInterval 60 and AlertDate at
                                ' 10:00:00, a packet at 10:01:00 gives 60 and is dropped, while
                                ' one at 10:01:01 gives 61 and alerts. AlertDate is shared by both
                                ' branches, so an alert of either kind restarts the interval for
                                ' both.
                                If DateDiff(DateInterval.Second, aa.AlertDate, Now) > alertInterval Then
                                    aa.AlertDate = Now
                                    ' aa is the cached object itself, so this stores the same
                                    ' reference again.
                                    accAlertSetHash(sm.MyTerminalID) = aa
                                    ' The remote IP and byte total are saved so that the lines
                                    ' after the event can put them back to their entry values,
                                    ' whatever SetAlertType does to sm.
                                    Dim ip As String = sm.MyRemoteHostIP
                                    Dim kb As ULong = sm.MyRecBytesTotal
                                    SetAlertType(sm, EnumGBAlarm.解封报警, "", 0)
                                    ' Handlers receive a deep copy of the alert-tagged packet, so
                                    ' keeping or changing it does not touch the sm that the caller
                                    ' goes on using.
                                    RaiseEvent accAlert(Me, DeepCopyByReflect(Of ClassSendMsg)(sm, ""))
                                    ' The protocol number is set to RecIntervalPosition whichever
                                    ' of the two position numbers the packet arrived with. A
                                    ' RecIntervalPositionGps packet that alerts therefore leaves
                                    ' here as RecIntervalPosition.
                                    sm.MyProtocolNo = AckInfo.RecIntervalPosition
                                    sm.MyRemoteHostIP = ip
                                    sm.MyRecBytesTotal = kb
                                End If
                            End If
                            ' The same steps apply for the ACC_ON state, tagged with 封存报警 instead
                            ' of 解封报警.
                            If (aa.accOnAlert And sm.IsPowerOn = EnumIsPowerOn.ACC_ON) Then
                                If DateDiff(DateInterval.Second, aa.AlertDate, Now) > alertInterval Then
                                    aa.AlertDate = Now
                                    accAlertSetHash(sm.MyTerminalID) = aa
                                    Dim ip As String = sm.MyRemoteHostIP
                                    Dim kb As ULong = sm.MyRecBytesTotal
                                    SetAlertType(sm, EnumGBAlarm.封存报警, "", 0)
                                    RaiseEvent accAlert(Me, DeepCopyByReflect(Of ClassSendMsg)(sm, ""))
                                    sm.MyProtocolNo = AckInfo.RecIntervalPosition
                                    sm.MyRemoteHostIP = ip
                                    sm.MyRecBytesTotal = kb
                                End If
                            End If
                        End If
                    End If
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRec")
        End Try
    End Sub

    ''' <summary>
    ''' 删除临时表中所有
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteAccAlertSetTmp(ByVal dbStr As String) As Integer
        Try
            ' Each connection-string overload opens its own connection for one call and disposes
            ' it on return. To run several statements on one open connection, use the
            ' IDbConnection overloads.
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                ' The connection is opened here and disposed when the inner call returns. If
                ' opening fails, this overload returns -1, as the connection overload does on
                ' failure.
                Return DeleteAccAlertSetTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteAccAlertSetTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 删除临时表中所有
    ''' </summary>
    ''' <param name="sqlCon">数据库连接</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteAccAlertSetTmp(ByVal sqlCon As IDbConnection) As Integer
        Try
            ' TRUNCATE empties AccAlertSetTmp in one statement. The count returned is whatever
            ' SqlExecuteNonQuery reports for it.
            Dim insertDevSql As String = "truncate table accAlertSetTmp"
            Return SqlExecuteNonQuery(sqlCon, insertDevSql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteAccAlertSetTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 获得临时ACC报警配置信息表
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccAlertSetFromTmp(ByVal dbStr As String) As List(Of ClassAccAlert)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAccAlertSetFromTmp(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAccAlertSetFromTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获得临时ACC报警配置信息表
    ''' </summary>
    ''' <param name="sqlCon">数据库连接</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccAlertSetFromTmp(ByVal sqlCon As IDbConnection) As List(Of ClassAccAlert)
        Try
            ' The temporary table is read without the Vehicle join, so there is no TerminalID
            ' column and isContainsTid is False below. Terminalid stays unset on these settings.
            Dim sqlString As String = "SELECT * from AccAlertSetTmp"
            Dim aas As New List(Of ClassAccAlert)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlString, "GetAccAlertSetFromTmp")
                Dim aa As ClassAccAlert
                While r.Read
                    ' A row that GetAccAlertFromReader cannot read comes back as Nothing and is
                    ' skipped, so one bad row does not stop the load.
                    aa = GetAccAlertFromReader(r, False)
                    If aa IsNot Nothing Then
                        ' OprState exists only on the temporary table's rows, so it is copied here
                        ' rather than in GetAccAlertFromReader, which the main-table queries
                        ' share.
                        aa.OprState = r("oprState")
                        aas.Add(aa)
                    End If
                End While
            End Using
            ' An empty table gives an empty list. Nothing is returned only after an exception, so
            ' callers can tell "no rows" from "read failed".
            Return aas
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAccAlertSetFromTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 删除一条ACC报警配置信息
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="aa"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteAccAlertSetByVehiclesn(ByVal dbStr As String, ByVal aa As ClassAccAlert) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                ' As with DeleteAccAlertSetTmp, a failure to open the connection returns -1.
                Return DeleteAccAlertSetByVehiclesn(sqlCon, aa)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteAccAlertSetByVehiclesn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 删除一条ACC报警配置信息
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="aa"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteAccAlertSetByVehiclesn(ByVal sqlCon As IDbConnection, ByVal aa As ClassAccAlert) As Integer
        Try
            ' This deletes by vehicle serial number, so every AccAlertSet row for that vehicle is
            ' removed. The cache is keyed by terminal ID and is not touched here; RemoveConfig
            ' updates it. A Nothing aa throws here and is returned as -1.
            Dim insertDevSql As String = "delete from accAlertSet where vehiclesn=" & aa.Vehiclesn
            Return SqlExecuteNonQuery(sqlCon, insertDevSql)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DeleteAccAlertSetByVehiclesn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 更新ACC报警配置信息(使用vehiclesn去更新)
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="aa"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateAccAlertSetByVehicleSn(ByVal dbStr As String, ByVal aa As ClassAccAlert) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                ' A failure to open the connection returns -1.
                Return UpdateAccAlertSetByVehicleSn(sqlCon, aa)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateAccAlertSetByVehicleSn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 更新ACC报警配置信息(使用vehiclesn去更新)
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="aa"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateAccAlertSetByVehicleSn(ByVal sqlCon As IDbConnection, ByVal aa As ClassAccAlert) As Integer
        ' Returns the number of rows matched by vehiclesn. 0 means no setting exists for the
        ' vehicle, which is the case in which InsertAccAlertSet goes on to insert.
        Try
            ' The dates are passed as parameters, so no culture-specific text format is involved.
            Dim insertDevSql As String = "UPDATE AccAlertSet SET startDate =@startDate, endDate =@endDate" _
                & ", denyTime =@denyTime, isEnabled ='" & aa.isEnabled _
                & "', centersn =" & aa.centersn & ", accOnAlert ='" & aa.accOnAlert _
                & "', accOffAlert ='" & aa.accOffAlert _
                & "' where vehiclesn=" & aa.Vehiclesn
            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.CommandText = insertDevSql
                AddParameter(cmd, "@startDate", aa.StartDate)
                AddParameter(cmd, "@endDate", aa.endDate)
                ' A Nothing DenyTime is stored as an empty string rather than a null value.
                AddParameter(cmd, "@denyTime", If(aa.DenyTime, ""))
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateAccAlertSetByVehicleSn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 插入ACC报警配置信息
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="aa"></param>
    ''' <returns>-1:出现异常
    '''           1：存在并更新
    '''           其他:插入影响的行数</returns>
    ''' <remarks></remarks>
    Public Function InsertAccAlertSet(ByVal dbStr As String, ByVal aa As ClassAccAlert) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return InsertAccAlertSet(sqlCon, aa)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertAccAlertSet")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 插入ACC报警配置信息
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="aa"></param>
    ''' <returns>-1:出现异常
    '''           1：存在并更新
    '''           其他:插入影响的行数</returns>
    ''' <remarks></remarks>
    Public Function InsertAccAlertSet(ByVal sqlCon As IDbConnection, ByVal aa As ClassAccAlert) As Integer
        Try
            With aa
                ' This is an update-first upsert. Any positive update count returns 1 without
                ' inserting. A count of 0, and also -1 from a failed update, fall through to the
                ' INSERT.
                If UpdateAccAlertSetByVehicleSn(sqlCon, aa) > 0 Then
                    Return 1
                End If

                ' The INSERT sets the same columns as the UPDATE plus vehiclesn. createDate and Sn
                ' are left for the table to fill.
                Dim insertDevSql As String = "INSERT INTO AccAlertSet (vehiclesn, startDate, endDate, denyTime, isEnabled, centersn, accOnAlert, accOffAlert)" _
                                   & "VALUES (" & .Vehiclesn & ",@startDate,@endDate" _
                                   & ",@denyTime" _
                                   & ",'" & .isEnabled _
                                   & "'," & .centersn _
                                   & ",'" & .accOnAlert _
                                   & "','" & .accOffAlert & "')"
                Using cmd As IDbCommand = sqlCon.CreateCommand()
                    cmd.CommandText = insertDevSql
                    AddParameter(cmd, "@startDate", .StartDate)
                    AddParameter(cmd, "@endDate", .endDate)
                    AddParameter(cmd, "@denyTime", If(.DenyTime, ""))
                    ' Returns the number of rows the INSERT added.
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InsertAccAlertSet")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 获得ACC报警配置信息
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="terminalid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccAlertSetByTerminalid(ByVal dbStr As String, ByVal terminalid As String) As ClassAccAlert
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAccAlertSetByTerminalid(sqlCon, terminalid)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAccAlertSetByTerminalid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获得ACC报警配置信息
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccAlertSetByTerminalid(ByVal sqlCon As IDbConnection, ByVal terminalid As String) As ClassAccAlert
        Try
            ' The inner join supplies TerminalID, so a setting whose vehicle has no Vehicle row is
            ' never found. This is the row shape GetAccAlertFromReader expects when isContainsTid
            ' is True.
            Dim sqlString As String = "SELECT AccAlertSet.*, Vehicle.TerminalID FROM  AccAlertSet INNER JOIN Vehicle ON AccAlertSet.vehiclesn = Vehicle.VehicleSN" _
                                   & " where Vehicle.TerminalID=@terminalid"

            Using cmd As IDbCommand = sqlCon.CreateCommand()
                cmd.CommandText = sqlString
                ' A Nothing terminalid is sent as an empty string instead of a null parameter
                ' value.
                AddParameter(cmd, "@terminalid", If(terminalid, ""))
                Using r As IDataReader = cmd.ExecuteReader()
                    ' The first row that reads successfully is returned, and unreadable rows are
                    ' skipped so the next can be tried. Nothing means no match or an exception.
                    While r.Read
                        Dim aa As ClassAccAlert = GetAccAlertFromReader(r, True)
                        If aa IsNot Nothing Then
                            Return aa
                        End If
                    End While
                End Using
            End Using
            Return Nothing
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAccAlertSetByTerminalid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获得ACC报警配置信息(根据中心序列号)
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="csn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccAlertSetByCentersn(ByVal dbStr As String, ByVal csn As Integer) As List(Of ClassAccAlert)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAccAlertSetByCentersn(sqlCon, csn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAccAlertSetByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获得ACC报警配置信息(根据中心序列号)
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccAlertSetByCentersn(ByVal sqlCon As IDbConnection, ByVal csn As Integer) As List(Of ClassAccAlert)
        Try
            ' csn is an Integer, so the text appended to the query is always a number.
            Dim sqlString As String = "SELECT AccAlertSet.*, Vehicle.TerminalID FROM  AccAlertSet INNER JOIN Vehicle ON AccAlertSet.vehiclesn = Vehicle.VehicleSN" _
                                   & " where AccAlertSet.centersn=" & csn
            Dim aas As List(Of ClassAccAlert) = New List(Of ClassAccAlert)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlString, "GetAccAlertSetByCentersn")
                While r.Read
                    Dim aa As ClassAccAlert = GetAccAlertFromReader(r, True)
                    If aa IsNot Nothing Then
                        aas.Add(aa)
                    End If
                End While
            End Using
            ' A center with no settings gives an empty list; Nothing is returned only after an
            ' exception.
            Return aas
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAccAlertSetByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获得全部ACC报警配置信息
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccAlertSet(ByVal dbStr As String) As List(Of ClassAccAlert)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAccAlertSet(sqlCon)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAccAlertSet")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    '''  获得全部ACC报警配置信息
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccAlertSet(ByVal sqlCon As IDbConnection) As List(Of ClassAccAlert)
        Try
            ' This is the same join as the per-terminal query, with no filter. ReadConfig loads
            ' its cache from it, so only settings with a Vehicle row, and therefore a TerminalID,
            ' ever reach BatchRec.
            Dim sqlString As String = "SELECT AccAlertSet.*, Vehicle.TerminalID FROM  AccAlertSet INNER JOIN Vehicle ON AccAlertSet.vehiclesn = Vehicle.VehicleSN"
            Dim aas As List(Of ClassAccAlert) = New List(Of ClassAccAlert)
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, sqlString, "GetAccAlertSet")
                While r.Read
                    Dim aa As ClassAccAlert = GetAccAlertFromReader(r, True)
                    If aa IsNot Nothing Then
                        aas.Add(aa)
                    End If
                End While
            End Using
            Return aas
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAccAlertSet")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 读取ACC报警配置信息
    ''' </summary>
    ''' <param name="r"></param>
    ''' <param name="isContainsTid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccAlertFromReader(ByVal r As IDataReader, ByVal isContainsTid As Boolean) As ClassAccAlert
        Try
            ' Each field comes from a column by name. A missing column, or a value that cannot be
            ' converted to the property's type, throws, and the method returns Nothing, which
            ' every caller shown treats as a row to skip.
            Dim aa As New ClassAccAlert
            With aa
                .accOffAlert = r("accOffAlert")
                .accOnAlert = r("accOnAlert")
                .centersn = r("centersn")
                .createDate = r("createDate")
                .DenyTime = r("DenyTime")
                Dim ed As DateTime = r("endDate")
                ' The end date becomes 23:59:59 of its own day, whatever time was stored. An end
                ' stored at 08:30 becomes 23:59:59 that day, so the whole last day counts.
                .endDate = New DateTime(ed.Year, ed.Month, ed.Day, 23, 59, 59)
                .isEnabled = r("isEnabled")
                .Sn = r("Sn")
                Dim sd As DateTime = r("StartDate")
                ' The start date becomes 00:00:01 of its day, so a start stored at 15:45 becomes
                ' 00:00:01 that day. Together with the end date, the setting spans whole days.
                .StartDate = New DateTime(sd.Year, sd.Month, sd.Day, 0, 0, 1)
                .Vehiclesn = r("Vehiclesn")
                ' Only the joined queries return a TerminalID column. Passing True for a reader
                ' without that column throws, and the method returns Nothing.
                If isContainsTid Then
                    .Terminalid = r("Terminalid")
                End If
            End With
            Return aa
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAccAlertFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Parameters are created through IDbCommand, so the same code works with any ADO.NET provider.
    ''' The database type is left for the provider to infer from the value.
    ''' </summary>
    Private Shared Sub AddParameter(ByVal cmd As IDbCommand, ByVal name As String, ByVal value As Object)
        Dim p As IDbDataParameter = cmd.CreateParameter()
        p.ParameterName = name
        p.Value = value
        cmd.Parameters.Add(p)
    End Sub

End Class
