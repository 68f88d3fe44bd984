''' <summary>
''' Moves zone alert records between callers, the zoneAlertLog table and an in-memory table holding
''' the latest record per terminal and zone. The query methods build SQL text, read each row through
''' GetZoneAlertLogFromDataReader and return a list; the write method builds an INSERT from one
''' record. Every database method has an overload that opens and disposes its own connection from a
''' connection string, then delegates to the IDbConnection overload. The latest-record table is
''' filled by Add or Update and is persisted with SaveMem. ReadAllLastZoneALertLog replaces or
''' empties the table from a memory file. Failures are logged and reported as Nothing or -1 rather
''' than thrown.
''' </summary>
Public Class ClassZoneAlertLogManager

    ''' <summary>
    ''' Keyed by a KeyValuePair of terminalid and ZoneSN, with the newest ClassZoneAlertLog for that
    ''' pair as the value.
    ''' </summary>
    Private lastZoneAlertLogHash As Hashtable

    Public Sub New()
        ' The synchronized wrapper serializes single calls; Add also locks SyncRoot so its lookup,
        ' remove and add happen as one step.
        lastZoneAlertLogHash = Hashtable.Synchronized(New Hashtable)
    End Sub

    Public Function GetlastZoneAlertLogList() As List(Of ClassZoneAlertLog)
        ' Returns a new list, so changing it does not change the table. The order follows the
        ' hashtable, not time.
        Return lastZoneAlertLogHash.Values.Cast(Of ClassZoneAlertLog)().ToList()
    End Function

    ''' <summary>
    ''' The Using block disposes the connection even when the inner overload returns early. Nothing
    ''' comes back only if opening the connection throws; a failing query already yields Nothing
    ''' from the inner overload.
    ''' </summary>
    Public Function GetAlertLogListByZoneName(ByVal dbStr As String, ByVal zoneName As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassZoneAlertLog)
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()

                Return GetAlertLogListByZoneName(sqlCon, zoneName, startTime, endTime)

            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertLogListByZoneName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据栅栏名称来获取 进出栅栏报警记录.
    ''' </summary>
    Public Function GetAlertLogListByZoneName(ByVal sqlCon As IDbConnection, ByVal zoneName As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassZoneAlertLog)
        Try
            ' Both time bounds are exclusive, and only zone states 0 and 1 are fetched. The zone
            ' name is not part of the SQL: every row in the window is read, and the name filter is
            ' applied in memory below.
            Dim slqStr = "SELECT * FROM zoneAlertLog WHERE (systemTime > '" & startTime & "') and (systemTime < '" & endTime & "') and (zoneState=0 or zoneState=1) order by systemTime asc"
            Using dataRead = NetLibrary.ModuleSql.SqlGetReader(sqlCon, slqStr, "GetAlertLogListByZoneName")

                Dim zalist As New List(Of ClassZoneAlertLog)
                While dataRead.Read
                    ' A row that cannot be converted yields Nothing and is skipped, so one bad row
                    ' shortens the list instead of aborting the read.
                    Dim za = GetZoneAlertLogFromDataReader(dataRead)
                    If za IsNot Nothing Then
                        zalist.Add(za)
                    End If
                End While

                zoneName = Trim(zoneName)
                ' A blank name, after trimming, skips filtering and returns all zone state 0/1
                ' records in the window.
                If zoneName.Length > 0 Then
                    ' This is a case-sensitive substring test on AlertMsg, not on the zoneName
                    ' column. For example, the name "Gate" matches both "Enter Gate1" and "Leave
                    ' Gate12".
                    zalist = (From za In zalist Select za Where za.AlertMsg.Contains(zoneName)).ToList
                End If

                Return zalist
            End Using

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertLogListByZoneName")
        End Try
        Return Nothing
    End Function

    Public Function GetAlertLogList(ByVal dbStr As String, ByVal terminalid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassZoneAlertLog)
        Try
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()

                Return GetAlertLogList(sqlCon, terminalid, startTime, endTime)

            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertLogList")
        End Try
        Return Nothing
    End Function

    Public Function GetAlertLogList(ByVal sqlCon As IDbConnection, ByVal terminalid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassZoneAlertLog)
        Try
            ' Single quotes in terminalid are doubled before it is embedded in the SQL. Unlike the
            ' name query, no zoneState filter is applied, so all states are returned.
            Dim slqStr = "SELECT * FROM zoneAlertLog WHERE (terminalid = '" & Replace(terminalid, "'", "''") & "') AND (systemTime > '" & startTime & "') and (systemTime < '" & endTime & "') order by systemTime asc"
            Using dataRead = NetLibrary.ModuleSql.SqlGetReader(sqlCon, slqStr, "GetAlertLogList")

                Dim zalist As New List(Of ClassZoneAlertLog)
                While dataRead.Read
                    Dim za = GetZoneAlertLogFromDataReader(dataRead)
                    If za IsNot Nothing Then
                        zalist.Add(za)
                    End If
                End While

                Return zalist
            End Using

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetAlertLogList")
        End Try
        Return Nothing
    End Function

    Public Sub ReadAllLastZoneALertLog(ByVal memFile As String)
        Try
            ' A successful read replaces the whole table with the loaded one. If the read returns
            ' Nothing, the current table is emptied instead, so a missing file leaves no stale
            ' entries.
            Dim t As Hashtable = CommonDll.ModuleMem.ReadMemFile2Hashtable(Of Hashtable)(memFile)
            If t IsNot Nothing Then
                lastZoneAlertLogHash = t
            Else
                lastZoneAlertLogHash.Clear()
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadAllLastZoneALertLog")
        End Try
    End Sub

    Public Sub SaveMem(ByVal memDir As String)
        ' FileMode.Create overwrites any existing file with the current table contents.
        CommonDll.ModuleMem.SaveMemFileFromHashtable(Of Hashtable)(memDir, lastZoneAlertLogHash, "ClassZoneAlertLogManager_SaveMem", IO.FileMode.Create)
    End Sub

    ''' <summary>
    ''' 将报警信息写入数据表.
    ''' 返回0 标识报警处理完成，并保存到数据库中，可以发送.
    ''' 返回-1,标识报警信息处理错误，不需要发送.
    ''' </summary>
    Public Function WriteZoneAlertLog(ByVal sqlCon As IDbConnection, ByVal zal As ClassZoneAlertLog) As Integer
        Try
            With zal
                ' The column list and the VALUES list must stay in the same order. Booleans go in
                ' as quoted True/False text, and lockState is quoted too. Numbers and the zone
                ' state are unquoted, and quotes are doubled in every free-text field.
                Dim slqStr = "INSERT INTO zoneAlertLog (vsn, speed, direction, loadOn, powerOn, systemTime," &
                                " location, zoneState, zoneTimeOutAlert, zoneStayTime, alertMsg, " &
                                " zoneSn, overspeed, lng, lat, gpsDate, " &
                                " oil, mile, temp, voltage, weight, lockState, zoneName, terminalid, vehicleNo, ExtendInfo) " &
                                " VALUES (" & .VSN & "," & .Speed & "," & .Direction & ",'" & .LoadOn & "','" & .PowerON &
                                "','" & .SystemTime & "','" & Replace(.Location, "'", "''") & "'," & .ZoneState & ",'" & .ZoneTimeOutAlert & "'," &
                                .ZoneStayTime & ",'" & Replace(.AlertMsg, "'", "''") & "'," & .ZoneSN & ",'" & .OverSpeed & "'," & .lng & "," & .lat &
                                ",'" & .gpsDate & "'," & .oil & "," & .mile & "," & .temp & "," & .voltage & "," & .weight &
                                ",'" & .lockState & "','" & Replace(.zoneName, "'", "''") & "','" & Replace(.terminalid, "'", "''") & "','" & Replace(.vehicleNo, "'", "''") & "','" & Replace(.ExtendInfo, "'", "''") & "') "

                ' Passes on whatever SqlExecuteNonQuery returns; -1 is returned only when building
                ' or running the statement throws here.
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, slqStr)

            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "WriteZoneAlertLog")
        End Try
        Return -1
    End Function

    Public Function WriteZoneAlertLog(ByVal dbStr As String, ByVal zal As ClassZoneAlertLog) As Integer
        Try
            ' The connection is opened and disposed around a single insert, so each call costs one
            ' connection.
            Using sqlCon = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return WriteZoneAlertLog(sqlCon, zal)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "WriteZoneAlertLog")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 从数据行中读取报警记录
    ''' </summary>
    Public Function GetZoneAlertLogFromDataReader(ByVal r As IDataReader) As ClassZoneAlertLog
        Try
            ' Each property is read by column name and converted implicitly. A missing column, or
            ' a DBNull in a non-string field, throws; the error is logged and Nothing is returned,
            ' and the query loops treat that as a skipped row.
            Return New ClassZoneAlertLog With {.AlertMsg = r.Item("AlertMsg"), .Direction = r.Item("Direction"), .LoadOn = r.Item("LoadOn"),
                                             .Location = r.Item("Location"), .LogSn = r.Item("LogSn"), .OverSpeed = r.Item("OverSpeed"),
                                             .PowerON = r.Item("PowerON"), .Speed = r.Item("Speed"), .SystemTime = r.Item("SystemTime"),
                                             .VSN = r.Item("VSN"), .ZoneState = r.Item("ZoneState"), .ZoneSN = r.Item("ZoneSN"),
                                             .ZoneStayTime = r.Item("ZoneStayTime"), .ZoneTimeOutAlert = r.Item("ZoneTimeOutAlert"),
                                             .ExtendInfo = r.Item("ExtendInfo"),
                                               .gpsDate = r.Item("gpsDate"), .lat = r.Item("lat"), .lng = r.Item("lng"), .lockState = r.Item("lockState"),
                                               .mile = r.Item("mile"), .oil = r.Item("oil"), .temp = r.Item("temp"), .terminalid = r.Item("terminalid"),
                                               .vehicleNo = r.Item("vehicleNo"), .voltage = r.Item("voltage"), .weight = r.Item("weight"), .zoneName = r.Item("zoneName")
            }
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadZoneAlertLogFromDataRead")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Behaves exactly like Add: the entry for the same terminal and zone is replaced, or a new one
    ''' is inserted.
    ''' </summary>
    Public Sub Update(ByVal czal As ClassZoneAlertLog)
        Add(czal)
    End Sub

    Public Sub Add(ByVal czal As ClassZoneAlertLog)
        ' KeyValuePair is a structure compared by value, so a later record with the same
        ' terminalid and ZoneSN finds the earlier entry.
        Dim k As New KeyValuePair(Of String, Integer)(czal.terminalid, czal.ZoneSN)
        SyncLock lastZoneAlertLogHash.SyncRoot
            ' The indexer returns Nothing for a missing key. The existing entry is removed first
            ' because Hashtable.Add throws on a duplicate key. For example, adding ("T1", 5) twice
            ' keeps only the second record.
            Dim zal As ClassZoneAlertLog = lastZoneAlertLogHash.Item(k)
            If zal IsNot Nothing Then
                lastZoneAlertLogHash.Remove(k)
            End If
            lastZoneAlertLogHash.Add(k, czal)
        End SyncLock
    End Sub

End Class
