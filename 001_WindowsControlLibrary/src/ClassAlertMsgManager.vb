' Reads alert records and operation-log records from a database into ClassAlertMsg objects, and
' marks a single alert as handled. Most operations come in pairs. One overload takes a connection
' string, opens an IDbConnection from GetIDbConntion inside a Using block, and hands it to the
' overload that takes an open connection, so a caller that already holds a connection can run
' several calls on it. Alert queries over a time range ask GetMonthStr to split the range into
' month pieces, query that month's alert table named by GetTableName, and append the rows in month
' order. Rows are mapped by GetAlertClassFromDataReader or GetAlertClassFromDataReaderWithVnoVsn,
' and every method logs exceptions and returns Nothing or -1 instead of throwing.
Imports NetLibrary
''' <summary>
''' The class keeps no fields and its constructor does nothing, so one instance can serve any number
''' of calls and connections.
''' </summary>
Public Class ClassAlertMsgManager
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Nothing means the connect, query or read failed and was logged, while an empty list means no
    ''' rows matched.
    ''' </summary>
    Public Function GetOprLogList(ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal dbStr As String, csn As Integer) As List(Of ClassAlertMsg)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                ' Returning inside the Using block is sound because the inner overload has read
                ' every row into a list before the connection is disposed.
                Return GetOprLogList(startTime, endTime, sqlCon, csn)
            End Using

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOprLogList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Both time bounds are exclusive and rows are limited to one centersn, in ascending oprDate
    ''' order. The DateTime values are inserted as text in their default string form for the current
    ''' culture, and the server then compares that text with oprDate.
    ''' </summary>
    Public Function GetOprLogList(ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal sqlCon As IDbConnection, csn As Integer) As List(Of ClassAlertMsg)
        Try
            Dim res As New List(Of ClassAlertMsg)
            ' The operation log is a single fixed table, unlike the alerts, which are split into
            ' one table per month.
            Dim tn As String = "oprlog"
            Dim sqlTxt = "SELECT * FROM " & tn & " WHERE ( (oprDate > '" & startTime & "') and  (oprDate < '" & endTime & "') ) and  centersn=" & csn & "  order by oprDate asc"

            Using reader = SqlGetReader(sqlCon, sqlTxt, "GetOprLogList")
                While reader.Read()
                    Dim ama = GetOprLogFromDataReader(reader)
                    ' The mapper returns Nothing for a row it could not convert, so one bad row is
                    ' skipped and does not abort the whole list.
                    If Not ama Is Nothing Then res.Add(ama)
                End While
            End Using
            Return res
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOprLogList")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps one oprlog row onto the alert message type. The time comes from oprDate through
    ''' isDateDbNull and the text comes from the trimmed oprlog column. BatchCsn is set only when
    ''' centersn is not null, so otherwise it keeps the default of ClassAlertMsg. Any exception is
    ''' logged and gives Nothing, which callers skip.
    ''' </summary>
    Public Function GetOprLogFromDataReader(ByVal r As IDataReader) As ClassAlertMsg
        Try
            Dim alertMsg As New ClassAlertMsg

            With alertMsg
                .AlertTime = isDateDbNull(r, "oprDate")
                If Not IsDBNull(r("centersn")) Then .BatchCsn = CInt(r("centersn"))
                .MsgContent = Trim(r("oprlog"))
            End With
            Return alertMsg

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOprLogFromDataReader")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads the plain Alert table rather than a monthly table, and keeps only rows for one vehicle
    ''' within a window measured back from the server clock.
    ''' </summary>
    Public Function GetLastestAlertMsgListByVehiclesn(ByVal vehiclesn As Integer, ByVal dbStr As String, interval As Integer) As List(Of ClassAlertMsg)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastestAlertMsgListByVehiclesn(vehiclesn, sqlCon, interval)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastestAlertMsgListByVehiclesn")

        End Try
        Return Nothing
    End Function
    Public Function GetLastestAlertMsgListByVehiclesn(ByVal vehiclesn As Integer, ByVal sqlCon As IDbConnection, interval As Integer) As List(Of ClassAlertMsg)
        Try
            ' interval is added in minutes to the server's GETDATE(). For example, -30 keeps
            ' alerts newer than thirty minutes ago, while a positive value sets the cut-off in the
            ' future and normally matches nothing.
            Dim sqlTxt = "SELECT Alert.*, Vehicle.VehicleSN, Vehicle.VehicleNO  FROM  Vehicle INNER JOIN Alert ON Vehicle.TerminalID = Alert.TerminalID  WHERE (Alert.date > DATEADD(minute, " & interval & ", GETDATE())) AND (Vehicle.VehicleSN = " & vehiclesn & ")"
            Using reader = SqlGetReader(sqlCon, sqlTxt, "GetLastestAlertMsgListByVehiclesn")
                Dim res As New List(Of ClassAlertMsg)
                While reader.Read()
                    ' The VehicleNO and VehicleSN columns added by the join are passed in as the
                    ' vehicle number and serial, because the Alert columns alone do not carry
                    ' them.
                    Dim ama = GetAlertClassFromDataReader(reader, reader("vehicleno"), reader("vehiclesn"))
                    If Not ama Is Nothing Then res.Add(ama)
                End While
                Return res
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastestAlertMsgListByVehiclesn")

        End Try
        Return Nothing
    End Function
    Public Function GetLastestAlertMsgList(ByVal centersn As Integer, ByVal dbStr As String, interval As Integer) As List(Of ClassAlertMsg)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetLastestAlertMsgList(centersn, sqlCon, interval)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastestAlertMsgList")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same window rule as the per-vehicle query, with rows reached from a center through _Grouping
    ''' to Vehicle to Alert. An alert appears once for each _Grouping row that links its vehicle to
    ''' the center.
    ''' </summary>
    Public Function GetLastestAlertMsgList(ByVal centersn As Integer, ByVal sqlCon As IDbConnection, interval As Integer) As List(Of ClassAlertMsg)
        Try
            Dim sqlTxt = "SELECT _Grouping.CenterSN, Alert.*, Vehicle.VehicleSN, Vehicle.VehicleNO  FROM  _Grouping INNER JOIN Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  Alert ON Vehicle.TerminalID = Alert.TerminalID WHERE (_Grouping.CenterSN = " & centersn & ") AND (Alert.date > DATEADD(minute, " & interval & ", GETDATE()))"
            Using reader = SqlGetReader(sqlCon, sqlTxt, "GetLastestAlertMsgList")
                Dim res As New List(Of ClassAlertMsg)
                While reader.Read()
                    Dim ama = GetAlertClassFromDataReader(reader, reader("vehicleno"), reader("vehiclesn"))
                    If Not ama Is Nothing Then res.Add(ama)
                End While
                Return res
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLastestAlertMsgList")

        End Try
        Return Nothing
    End Function

    Public Function GetAllVehiclesLastestAlertListByType(ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal dbStr As String, alertType As EnumGBAlarm, zoneName As String) As List(Of ClassAlertMsg)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAllVehiclesLastestAlertListByType(startTime, endTime, sqlCon, alertType, zoneName)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllVehiclesLastestAlertListByType")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns, for each month piece, the latest alert per terminal whose message contains both the
    ''' alert type's name and the zone name, joined with the vehicle number and serial.
    ''' </summary>
    Public Function GetAllVehiclesLastestAlertListByType(ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal sqlCon As IDbConnection, alertType As EnumGBAlarm, zoneName As String) As List(Of ClassAlertMsg)
        Try
            Dim mins As List(Of DateInMonth) = New List(Of DateInMonth)
            ' GetMonthStr fills mins with the month pieces of the range; each piece's StartDate
            ' picks the monthly table and also bounds the query.
            Call GetMonthStr(startTime, endTime, mins)
            Dim res As New List(Of ClassAlertMsg)
            For Each m In mins
                Dim tableName = NetLibrary.GetTableName(m.StartDate, EnumTableName.Alert)
                ' The filter matches the enum member's name as text inside message. If alertType
                ' has no defined name, GetName gives Nothing and the pattern collapses to '%%',
                ' which matches any non-null message.
                Dim alertTypeStr = [Enum].GetName(GetType(EnumGBAlarm), alertType)
                ' Doubling the single quotes keeps the zone name inside its SQL literal. Any % or
                ' _ in the name still acts as a LIKE wildcard.
                Dim safeZoneName = Replace(zoneName, "'", "''")
                ' Each month's piece of the range limits the rows here, with both bounds
                ' exclusive. Each month yields at most the latest
                ' matching alert per terminal, so a range across two months can give two rows for
                ' one vehicle.
                Dim sqlTxt = "with tmp as  (select terminalid,max(date) as alertTime from " & tableName & " as b where ( b.date > @startdate and  b.date < @enddate ) and message like '%" + alertTypeStr + "%' and message like '%" & safeZoneName & "%'  group by terminalid) select * ,c.vehicleno,c.vehiclesn from " & tableName & " as a,tmp as b, vehicle as c  where a.terminalid=b.terminalid and b.terminalid=c.terminalid  and a.date=b.alerttime and message like '%" + alertTypeStr + "%' and message like '%" & safeZoneName & "%'  order by a.terminalid asc"
                Using cmd As IDbCommand = sqlCon.CreateCommand()
                    cmd.CommandText = FormatCmdStr(sqlTxt)
                    ' Unlike the other range queries in this class, the month bounds here travel
                    ' as command parameters rather than as date text.
                    AddIdbSQLParameter("@startdate", m.StartDate, cmd)
                    AddIdbSQLParameter("@enddate", m.EndDate, cmd)
                    Using reader = cmd.ExecuteReader()
                        While reader.Read()
                            ' The query adds vehicleno and vehiclesn columns, so this mapper takes
                            ' the vehicle identity from the row itself.
                            Dim ama = GetAlertClassFromDataReaderWithVnoVsn(reader)
                            If Not ama Is Nothing Then res.Add(ama)
                        End While
                    End Using
                End Using
            Next
            Return res

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAllVehiclesLastestAlertListByType")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' sqlTxt is passed ByVal here, so the query text built by the inner overload does not reach
    ''' this method's caller. Whatever value comes in is ignored.
    ''' </summary>
    Public Function GetAlertListMutiTypeByZoneName(ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal sqlTxt As String,
                                                   ByVal dbStr As String, ByVal zoneName As String, hasRight As Boolean, Optional alertStr As String = "", Optional tid As String = "") As List(Of ClassAlertMsg)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAlertListMutiTypeByZoneName(startTime, endTime, sqlTxt, sqlCon, zoneName, hasRight, alertStr, tid)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertListMutiTypeByZoneName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' On return, sqlTxt holds the query for the last month piece, because each loop pass
    ''' overwrites it. An empty tid means all terminals.
    ''' </summary>
    Public Function GetAlertListMutiTypeByZoneName(ByVal startTime As DateTime, ByVal endTime As DateTime, ByRef sqlTxt As String, ByVal sqlCon As IDbConnection, ByVal zoneName As String, hasRight As Boolean, Optional alertStr As String = "", Optional tid As String = "") As List(Of ClassAlertMsg)
        Try
            Dim mins As List(Of DateInMonth) = New List(Of DateInMonth)
            Call GetMonthStr(startTime, endTime, mins)
            Dim res As New List(Of ClassAlertMsg)
            For Each m In mins
                Dim tableName = NetLibrary.GetTableName(m.StartDate, EnumTableName.Alert)
                sqlTxt = "SELECT a.*,b.vehicleno,b.vehiclesn FROM " & tableName & " as a,vehicle as b WHERE a.terminalid=b.terminalid and  ( a.date > '" & m.StartDate & "' and  a.date < '" & m.EndDate & "' ) "
                If tid.Length > 0 Then
                    ' The terminal id has its quotes doubled so it stays one literal.
                    sqlTxt += " and a.terminalid='" & tid.Replace("'", "''") & "'"
                End If
                Dim sSort = "  order by a.terminalid,a.date asc"
                sqlTxt += sSort
                Using reader = SqlGetReader(sqlCon, sqlTxt, "GetAlertListMutiTypeByZoneName")
                    While reader.Read()
                        Dim ama = GetAlertClassFromDataReaderWithVnoVsn(reader)
                        If Not ama Is Nothing Then res.Add(ama)
                    End While

                End Using
            Next
            ' The zone name is always the first search term, so the filter below runs on every
            ' call. Terms are applied separately and their matches are concatenated. For example,
            ' a zone of "A" plus one alert type gives the messages containing "A" followed by
            ' those containing the type name, and a message containing both appears twice. An
            ' empty zone name matches every row.
            Dim alertList = New List(Of String)
            alertList.Add(zoneName)
            If alertStr.Length > 0 Then
                ' alertStr is a comma list that may mix numbers and enum names. Numbers are
                ' truncated by Int (for example, "2.7" becomes 2), names go through Enum.TryParse,
                ' and entries that parse as neither are dropped.
                Dim s = alertStr.Split(",")
                Dim al As New List(Of Integer)
                For Each ss In s
                    If IsNumeric(ss) Then
                        al.Add(Int(ss))
                    Else
                        Dim i As Integer
                        If [Enum].TryParse(Of EnumGBAlarm)(ss, i) Then
                            al.Add(i)
                        End If
                    End If
                Next
                ' The loop variable is Short, so a number outside Short's range throws when
                ' converted. The exception is logged and the method returns Nothing.
                For Each a As Short In al
                    Dim alertTypeName = [Enum].GetName(GetType(EnumGBAlarm), a)
                    ' Values with no defined enum name are dropped here. Unlike
                    ' GetAlertListMutiType, repeated types are not de-duplicated, so "3,3" adds
                    ' that type's matches twice.
                    If Not alertTypeName Is Nothing Then alertList.Add(alertTypeName)
                Next
            End If
            If alertList.Count > 0 Then
                Dim res2 As New List(Of ClassAlertMsg)
                For Each sa In alertList
                    ' Contains is an ordinal, case-sensitive substring test on the trimmed message
                    ' text.
                    Dim alis = res.Select(Function(amg) amg).Where(Function(el) (el.MsgContent.Contains(sa))).ToList()
                    If Not alis Is Nothing Then res2.AddRange(alis)
                Next
                res = res2
            End If
            Return res
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertListMutiTypeByZoneName")
        End Try
        Return Nothing
    End Function

    Public Function GetAlertListMutiType(ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal dbStr As String, ByVal vi As ClassVehicleInfo, hasRight As Boolean, ByRef rCmdTxt As String, Optional alertStr As String = "") As List(Of ClassAlertMsg)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAlertListMutiType(startTime, endTime, sqlCon, vi, hasRight, rCmdTxt, alertStr)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertListMutiType")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' rCmdTxt receives each month's query text in turn and ends up holding the last one. hasRight
    ''' is accepted but not read here.
    ''' </summary>
    Public Function GetAlertListMutiType(ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal sqlCon As IDbConnection, ByVal vi As ClassVehicleInfo, hasRight As Boolean, ByRef rCmdTxt As String, Optional alertStr As String = "") As List(Of ClassAlertMsg)
        Try
            Dim mins As List(Of DateInMonth) = New List(Of DateInMonth)
            Call GetMonthStr(startTime, endTime, mins)
            Dim res As New List(Of ClassAlertMsg)
            For Each m In mins
                Dim tableName = NetLibrary.GetTableName(m.StartDate, EnumTableName.Alert)
                ' The terminal id comes from vi with its quotes doubled. Both bounds are
                ' exclusive, and rows within a month are in ascending date order.
                Dim sqlTxt = "SELECT * FROM " & tableName & " WHERE (TerminalID = '" & Replace(vi.TerminalID, "'", "''") & "') AND ( date > '" & m.StartDate & "' and  date < '" & m.EndDate & "' )  order by date asc"
                rCmdTxt = sqlTxt
                Using reader = SqlGetReader(sqlCon, sqlTxt, "GetAlertListMutiType")
                    While reader.Read()
                        ' This table has no vehicle columns, so the vehicle number and serial come
                        ' from vi.
                        Dim ama = GetAlertClassFromDataReader(reader, vi.VehicleNO, vi.vehiclesn)
                        If Not ama Is Nothing Then res.Add(ama)
                    End While
                End Using
            Next
            Dim alertList = New List(Of String)
            ' An empty alertStr, or a list in which nothing parses to a named type, leaves
            ' alertList empty, and then every row in the range is returned unfiltered.
            If alertStr.Length > 0 Then
                Dim s = alertStr.Split(",")
                Dim al As New List(Of Integer)
                For Each ss In s
                    If IsNumeric(ss) Then
                        al.Add(Int(ss))
                    Else
                        Dim i As Integer
                        If [Enum].TryParse(Of EnumGBAlarm)(ss, i) Then
                            al.Add(i)
                        End If
                    End If
                Next
                For Each a As Short In al
                    Dim alertTypeName = [Enum].GetName(GetType(EnumGBAlarm), a)
                    If Not alertTypeName Is Nothing Then
                        ' Type names are de-duplicated, but a message that contains two of the
                        ' listed names is still added once for each name.
                        If Not alertList.Contains(alertTypeName) Then alertList.Add(alertTypeName)
                    End If

                Next
            End If
            If alertList.Count > 0 Then
                Dim res2 As New List(Of ClassAlertMsg)
                For Each sa In alertList
                    ' The result is grouped by type name in the order of alertStr, not by date.
                    Dim alis = res.Select(Function(amg) amg).Where(Function(el) (el.MsgContent.Contains(sa))).ToList()
                    If Not alis Is Nothing Then res2.AddRange(alis)
                Next
                res = res2
            End If
            Return res
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertListMutiType")
        End Try
        Return Nothing
    End Function
    Public Function GetAlertList(ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal dbStr As String, ByVal vi As ClassVehicleInfo, src As String, alertStr As String) As List(Of ClassAlertMsg)
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAlertList(startTime, endTime, sqlCon, vi, src, alertStr)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns one vehicle's alerts across the month pieces, optionally narrowed to messages that
    ''' contain alertTypeStr. src only tags the log entries so the caller can be identified.
    ''' </summary>
    Public Function GetAlertList(ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal sqlCon As IDbConnection, ByVal vi As ClassVehicleInfo, src As String, alertTypeStr As String) As List(Of ClassAlertMsg)
        Try
            ' A missing vehicle gives Nothing right away, the same value that failures give.
            If vi Is Nothing Then
                Return Nothing
            End If
            Dim mins As List(Of DateInMonth) = New List(Of DateInMonth)
            Call GetMonthStr(startTime, endTime, mins)
            Dim res As New List(Of ClassAlertMsg)
            For Each m In mins
                Dim tableName = NetLibrary.GetTableName(m.StartDate, EnumTableName.Alert)
                Dim sqlTxt = "SELECT * FROM " & tableName & " WHERE (TerminalID = '" & Replace(vi.TerminalID, "'", "''") & "') AND ( date > '" & m.StartDate & "' and  date < '" & m.EndDate & "' )   order by date asc"
                Using reader = SqlGetReader(sqlCon, sqlTxt, "GetAlertList " & src)
                    ' A Nothing reader is logged with src and that month is skipped, so the other
                    ' months still contribute rows.
                    If Not reader Is Nothing Then
                        While reader.Read()
                            Dim ama = GetAlertClassFromDataReader(reader, vi.VehicleNO, vi.vehiclesn)
                            If Not ama Is Nothing Then res.Add(ama)
                        End While
                    Else
                        CommonDll.ClassMyLog.WriteEntry("GetAlertList reader is nothing" + src)
                    End If
                End Using
            Next
            ' alertTypeStr is one literal substring, not a comma list. An empty string keeps every
            ' row.
            If alertTypeStr.Length > 0 Then
                res = res.Select(Function(amg) amg).Where(Function(el) (el.MsgContent.Contains(alertTypeStr))).ToList()
            End If
            Return res
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps an alert row joined with vehicle columns. Null optional columns fall back to defaults:
    ''' coordinates 0, not batched, csn -1, and empty text for who, details and reason. The column
    ''' name "longititude" must match the table's spelling. A missing column or a failed conversion
    ''' is logged and gives Nothing.
    ''' </summary>
    Public Function GetAlertClassFromDataReaderWithVnoVsn(ByVal r As IDataReader) As ClassAlertMsg
        Try

            With r
                Dim alertMsg As New ClassAlertMsg
                ' Unlike GetAlertClassFromDataReader, message is trimmed directly instead of going
                ' through isStrDbNull.
                Dim alertCnt = Trim(r("message"))
                Dim longtitude As Single = 0
                If Not IsDBNull(r("longititude")) Then
                    longtitude = Convert.ToSingle(r("longititude"))
                End If
                Dim latitude As Single = 0
                If Not IsDBNull(r("latitude")) Then
                    latitude = Convert.ToSingle(r("latitude"))
                End If

                Dim batched As Boolean = False
                If Not IsDBNull(r("isBatched")) Then
                    batched = CBool(r("isBatched"))
                End If
                Dim whoBatch As String = String.Empty
                If Not IsDBNull(r("whoBatch")) Then
                    whoBatch = r("whoBatch")
                End If
                ' -1 stands for no handling center when csn is null.
                Dim batchCsn As Integer = -1
                If Not IsDBNull(r("csn")) Then
                    batchCsn = CInt(r("csn"))
                End If

                Dim batchDetails As String = String.Empty
                If Not IsDBNull(r("batchDetails")) Then
                    batchDetails = Trim(r("batchDetails"))
                End If

                Dim whyAlert As String = String.Empty
                If Not IsDBNull(r("whyAlert")) Then
                    whyAlert = Trim(r("whyAlert"))
                End If
                alertMsg.AlertTime = isDateDbNull(r, "date")
                alertMsg.BatchCsn = batchCsn
                alertMsg.BatchDate = isDateDbNull(r, "batchDate")
                alertMsg.BatchDetails = batchDetails
                alertMsg.IsBatched = batched
                alertMsg.Latitude = latitude
                alertMsg.Longtitude = longtitude
                alertMsg.MsgContent = alertCnt
                ' The vehicle number and serial are read from the joined vehicleNo and vehicleSn
                ' columns, so the query must select them.
                alertMsg.Vno = r("vehicleNo")
                alertMsg.Vsn = r("vehicleSn")
                alertMsg.WhoBatch = whoBatch
                alertMsg.WhyAlert = whyAlert
                alertMsg.speed = r("speed")
                alertMsg.Tid = r("TerminalID")
                alertMsg.AlertType = r("AlertType")
                alertMsg.addr = r("address")

                Return alertMsg
            End With

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertClassFromDataReaderWithVnoVsn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same mapping as the joined variant, but the vehicle number and serial are supplied by the
    ''' caller, so it also works for queries on the monthly table alone. message and TerminalID are
    ''' read through isStrDbNull, while speed, AlertType and address are assigned straight from the
    ''' row.
    ''' </summary>
    Public Function GetAlertClassFromDataReader(ByVal r As IDataReader, vno As String, vsn As Integer) As ClassAlertMsg
        Try

            With r
                Dim alertMsg As New ClassAlertMsg
                Dim alertCnt = isStrDbNull(r, "message")
                Dim longtitude As Single = 0
                If Not IsDBNull(r("longititude")) Then
                    longtitude = Convert.ToSingle(r("longititude"))
                End If
                Dim latitude As Single = 0
                If Not IsDBNull(r("latitude")) Then
                    latitude = Convert.ToSingle(r("latitude"))
                End If

                Dim batched As Boolean = False
                If Not IsDBNull(r("isBatched")) Then
                    batched = CBool(r("isBatched"))
                End If
                Dim whoBatch As String = String.Empty
                If Not IsDBNull(r("whoBatch")) Then
                    whoBatch = r("whoBatch")
                End If
                ' -1 stands for no handling center when csn is null.
                Dim batchCsn As Integer = -1
                If Not IsDBNull(r("csn")) Then
                    batchCsn = CInt(r("csn"))
                End If

                Dim batchDetails As String = String.Empty
                If Not IsDBNull(r("batchDetails")) Then
                    batchDetails = Trim(r("batchDetails"))
                End If

                Dim whyAlert As String = String.Empty
                If Not IsDBNull(r("whyAlert")) Then
                    whyAlert = Trim(r("whyAlert"))
                End If
                alertMsg.AlertTime = isDateDbNull(r, "date")
                alertMsg.BatchCsn = batchCsn
                alertMsg.BatchDate = isDateDbNull(r, "batchDate")
                alertMsg.BatchDetails = batchDetails
                alertMsg.IsBatched = batched
                alertMsg.Latitude = latitude
                alertMsg.Longtitude = longtitude
                alertMsg.MsgContent = alertCnt
                alertMsg.Vno = vno
                alertMsg.Vsn = vsn
                alertMsg.WhoBatch = whoBatch
                alertMsg.WhyAlert = whyAlert
                alertMsg.speed = r("speed")
                alertMsg.Tid = isStrDbNull(r, "TerminalID")
                alertMsg.AlertType = r("AlertType")
                alertMsg.addr = r("address")
                Return alertMsg
            End With

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertClassFromDataReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns -1 when opening the connection or running the update throws.
    ''' </summary>
    Public Function UpdateAlertMsgByTidDate(ByVal dbStr As String, ByVal tid As String, ByVal alertTime As DateTime, ByVal csn As Integer, ByVal whoBatch As String, ByVal batchDetails As String, ByVal whyAlert As String) As Integer
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdateAlertMsgByTidDate(sqlCon, tid, alertTime, csn, whoBatch, batchDetails, whyAlert)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateAlertMsgByTidDate")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Marks one alert as handled. It records who handled it, the center, the current local time as
    ''' batchDate in the invariant yyyy-MM-dd HH:mm:ss form, the details and the reason. The monthly
    ''' table is chosen from alertTime. The row is matched by the trimmed terminal id and by
    ''' equality with alertTime's default string form.
    ''' </summary>
    Public Function UpdateAlertMsgByTidDate(ByVal sqlCon As IDbConnection, ByVal tid As String, ByVal alertTime As DateTime, ByVal csn As Integer, ByVal whoBatch As String, ByVal batchDetails As String, ByVal whyAlert As String) As Integer
        Try
            Dim tableName = NetLibrary.GetTableName(alertTime, EnumTableName.Alert)
            ' The Boolean True is concatenated as its text, so the column receives the literal
            ' 'True'. Every free-text value is trimmed and has its quotes doubled.
            Dim sqlTxt As String = "UPDATE  " & tableName & " SET isBatched ='" & True & "', whoBatch ='" & Replace(Trim(whoBatch), "'", "''") & "', csn =" & csn & ", batchDate ='" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "', batchDetails ='" & Replace(Trim(batchDetails), "'", "''") & "', whyAlert ='" & Replace(Trim(whyAlert), "'", "''") & "' where TerminalID ='" & Replace(Trim(tid), "'", "''") & "' and  date ='" & alertTime & "'"
            ' The value from SqlExecuteNonQuery is passed straight through, and -1 is returned
            ' only when an exception was caught.
            Return SqlExecuteNonQuery(sqlCon, sqlTxt)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateAlertMsgByTidDate")
        End Try
        Return -1
    End Function
    Public Function GetAlertMsgByTidDate(ByVal dbStr As String, ByVal tid As String, ByVal alertTime As DateTime, ByVal vi As ClassVehicleInfo) As ClassAlertMsg
        Try
            Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAlertMsgByTidDate(sqlCon, tid, alertTime, vi)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertMsgByTidDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up a single alert by terminal and exact time in the month table for alertTime, and
    ''' returns the first matching row or Nothing when there is none.
    ''' </summary>
    Public Function GetAlertMsgByTidDate(ByVal sqlCon As IDbConnection, ByVal tid As String, ByVal alertTime As DateTime, ByVal vi As ClassVehicleInfo) As ClassAlertMsg
        Try
            Dim tableName = NetLibrary.GetTableName(alertTime, EnumTableName.Alert)
            Dim sqlTxt As String = "select * from " & tableName & " where TerminalID ='" & Replace(Trim(tid), "'", "''") & "' and date ='" & alertTime & "'"
            Using reader = SqlGetReader(sqlCon, sqlTxt, "GetAlertMsgByTidDate")
                While reader.Read()
                    ' The Return inside the loop stops after the first row. A Nothing vi throws
                    ' here, and that exception is logged and gives Nothing.
                    Return GetAlertClassFromDataReader(reader, vi.VehicleNO, vi.vehiclesn)
                End While
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertMsgByTidDate")
        End Try
        Return Nothing
    End Function
End Class
