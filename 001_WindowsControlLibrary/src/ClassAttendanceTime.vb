''' <summary>
''' Loads each organisation's shift windows from the attendanceTime table into a hashtable keyed by
''' orgCode, then classifies a punch time against that organisation's shifts. Init fetches rows
''' through GetListByOrgCode, which sorts them by the time of day of workBegin, and stores one
''' ordered list per orgCode. GetAttendanceStatus reads that list; it first asks each
''' ClassAttendanceTime whether the punch falls inside its own window, then places the punch before,
''' after or between shifts. Init must run first, or every lookup finds no list and reports 正常 with
''' 未知. The remaining methods build SQL for the same table; each connection-string overload opens
''' its own connection and delegates to the IDbConnection overload, and failures are logged and
''' become -1 or Nothing.
''' </summary>
Public Class ClassAttendanceTimeManager
    Implements InterfaceSqlCommon(Of ClassAttendanceTime)

    ''' <summary>
    ''' Keys are orgCode strings and values are List(Of ClassAttendanceTime) in workBegin
    ''' time-of-day order. GetAttendanceStatus depends on that order.
    ''' </summary>
    Private attendanceTimeHash As Hashtable = Hashtable.Synchronized(New Hashtable)

    ''' <summary>
    ''' An empty orgCodeStr loads every row, so the table can end up holding lists for many
    ''' organisations. A failed load returns Nothing; it is replaced with an empty list, which
    ''' leaves the table empty.
    ''' </summary>
    Public Sub Init(orgCodeStr As String, dbStr As String)
        Dim dbdata = GetListByOrgCode(dbStr, orgCodeStr)

        If dbdata Is Nothing Then
            dbdata = New List(Of ClassAttendanceTime)
        End If

        ' Clearing first lets Init be called again to reload. Without it, Add would throw on a key
        ' that is already present.
        attendanceTimeHash.Clear()

        ' Distinct ensures each key is added only once. Where keeps the source order, so each
        ' per-org list stays sorted.
        For Each itemOrg In dbdata.Select(Function(at) at.orgCode).Distinct.ToList
            Dim dbdataTemp = dbdata.Select(Function(at) at).Where(Function(at) at.orgCode = itemOrg).ToList
            attendanceTimeHash.Add(itemOrg, dbdataTemp)
        Next
    End Sub

    ''' <summary>
    ''' Returns the status and fills memo and attendanceWorkType by reference. memo is the matched
    ''' shift's workName followed by the work-type name. Hashtable.Item yields Nothing for an
    ''' unknown orgCode.
    ''' </summary>
    Public Function GetAttendanceStatus(orgCode As String, oprDate As DateTime, ByRef memo As String, ByRef attendanceWorkType As EnumAttendaceWorkType) As EnumAttendanceStatus
        Dim data As List(Of ClassAttendanceTime) = attendanceTimeHash.Item(orgCode)


        ' If the organisation has no entry, the result is 正常 with 未知, and memo holds only the enum
        ' name.
        If data Is Nothing Then
            attendanceWorkType = EnumAttendaceWorkType.未知
            memo = "" & System.Enum.GetName(GetType(EnumAttendaceWorkType), attendanceWorkType)
            Return EnumAttendanceStatus.正常
        End If

        If data.Count > 0 Then
            ' Because the list is sorted, data(0) is the earliest shift and the last item is the
            ' latest. Only beginFirstTime and endLastTime take part in the Select below.
            Dim itemFirst = data(0)
            Dim itemLast = data(data.Count - 1)
            Dim beginFirstTime = itemFirst.GetCurrentDayBeginTime(oprDate)
            Dim endFirstTime = itemFirst.GetCurrentDayEndTime(oprDate)
            Dim beginLastTime = itemLast.GetCurrentDayBeginTime(oprDate)
            Dim endLastTime = itemLast.GetCurrentDayEndTime(oprDate)


            ' A punch inside a shift window wins first. Example: for shift 08:00–12:00 the
            ' midpoint is 10:00, so a 09:00 punch gives 迟到 with 上班, and 11:00 gives 早退 with 下班.
            ' The first matching shift in list order is used.
            For Each item In data
                Dim returnState = item.GetCurrentAttendanceState(oprDate)
                If returnState <> EnumAttendanceStatus.未知 Then
                    Select Case returnState
                        Case EnumAttendanceStatus.迟到
                            attendanceWorkType = EnumAttendaceWorkType.上班
                        Case EnumAttendanceStatus.早退
                            attendanceWorkType = EnumAttendaceWorkType.下班
                        Case Else
                            attendanceWorkType = EnumAttendaceWorkType.未知
                    End Select

                    memo = item.workName & System.Enum.GetName(GetType(EnumAttendaceWorkType), attendanceWorkType)
                    Return returnState
                End If
            Next


            ' This point is reached only when no shift reported a state: the punch lies outside
            ' every window or exactly on a boundary. A punch at or before the first begin time
            ' counts as clocking in to the first shift. A punch at or after the last end time
            ' counts as clocking out of the last shift.
            Select Case oprDate
                Case Is <= beginFirstTime
                    attendanceWorkType = EnumAttendaceWorkType.上班
                    memo = itemFirst.workName & System.Enum.GetName(GetType(EnumAttendaceWorkType), attendanceWorkType)
                    Return EnumAttendanceStatus.正常
                Case Is >= endLastTime
                    attendanceWorkType = EnumAttendaceWorkType.下班
                    memo = itemLast.workName & System.Enum.GetName(GetType(EnumAttendaceWorkType), attendanceWorkType)
                    Return EnumAttendanceStatus.正常
                Case Else
                    ' Each gap between consecutive shifts is split at its midpoint. Example: for
                    ' shifts 08:00–12:00 and 14:00–18:00, the gap is 120 minutes and halfTime is
                    ' 13:00. A 12:30 punch is 下班 for the morning shift, and a 13:30 punch is 上班
                    ' for the afternoon shift. A punch exactly at 13:00 takes the first branch.
                    ' With a single shift this loop does not run.
                    For i = 1 To data.Count - 1
                        Dim itemBegin = data(i - 1)
                        Dim itemEnd = data(i)
                        Dim itemBeginEndTime = itemBegin.GetCurrentDayEndTime(oprDate)
                        Dim itemEndBeginTime = itemEnd.GetCurrentDayBeginTime(oprDate)
                        ' DateDiff counts whole minutes between the earlier shift's end and the
                        ' later shift's start. Half of that count is added to the earlier end
                        ' time.
                        Dim halfTime = DateAdd(DateInterval.Minute, DateDiff(DateInterval.Minute, itemBeginEndTime, itemEndBeginTime) / 2, itemBeginEndTime)

                        If oprDate >= itemBeginEndTime And oprDate <= halfTime Then
                            attendanceWorkType = EnumAttendaceWorkType.下班
                            memo = itemBegin.workName & System.Enum.GetName(GetType(EnumAttendaceWorkType), attendanceWorkType)
                            Return EnumAttendanceStatus.正常
                        ElseIf oprDate >= halfTime And oprDate <= itemEndBeginTime Then
                            attendanceWorkType = EnumAttendaceWorkType.上班
                            memo = itemEnd.workName & System.Enum.GetName(GetType(EnumAttendaceWorkType), attendanceWorkType)
                            Return EnumAttendanceStatus.正常
                        End If
                    Next
                    ' Reached when the punch lies in no gap, for example when shift windows
                    ' overlap. The result is still 正常, but the work type is 未知.
                    attendanceWorkType = EnumAttendaceWorkType.未知
                    memo = System.Enum.GetName(GetType(EnumAttendaceWorkType), attendanceWorkType)
                    Return EnumAttendanceStatus.正常
            End Select
        Else
            ' An organisation present with an empty list is treated the same way as an unknown
            ' one.
            attendanceWorkType = EnumAttendaceWorkType.未知
            memo = System.Enum.GetName(GetType(EnumAttendaceWorkType), attendanceWorkType)
            Return EnumAttendanceStatus.正常
        End If
    End Function


    ''' <summary>
    ''' Returns the number of rows affected, or -1 when opening the connection or running the
    ''' statement throws. -1 stays distinct from 0, which means no row matched.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassAttendanceTime) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceTime).Delete
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAttendanceTimeManager_ Delete")
        End Try

        Return -1
    End Function

    Public Function Delete(sqlCon As IDbConnection, t As ClassAttendanceTime) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceTime).Delete
        Try
            ' Only t.sn is used to choose the row; the other fields of t are ignored.
            Dim sqlStr = String.Format("delete from attendanceTime where sn={0}", t.sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAttendanceTimeManager_ Delete")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' The flag is treated as the row's sn. The statement is the same as Delete, but it takes a
    ''' bare number instead of an object.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceTime).DeleteByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteBySn(sqlCon, sn)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAttendanceTimeManager_ DeleteBySn")
        End Try

        Return -1
    End Function

    Public Function DeleteBySn(sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceTime).DeleteByFlag
        Try
            Dim sqlStr = String.Format("delete from attendanceTime where sn={0}", sn)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAttendanceTimeManager_ DeleteBySn")
        End Try

        Return -1
    End Function

    Public Function GetClassByFlag(dbStr As String, flag As Integer) As ClassAttendanceTime Implements InterfaceSqlCommon(Of ClassAttendanceTime).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As Integer) As ClassAttendanceTime Implements InterfaceSqlCommon(Of ClassAttendanceTime).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(dbStr As String, flag As String) As ClassAttendanceTime Implements InterfaceSqlCommon(Of ClassAttendanceTime).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(sqlCon As IDbConnection, flag As String) As ClassAttendanceTime Implements InterfaceSqlCommon(Of ClassAttendanceTime).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one reader row by column name. Values are converted implicitly to the property types.
    ''' If any column is missing or does not convert, the error is logged and Nothing is returned,
    ''' so the calling loops skip that row.
    ''' </summary>
    Public Function GetClassFromReader(r As IDataReader) As ClassAttendanceTime Implements InterfaceSqlCommon(Of ClassAttendanceTime).GetClassFromReader
        Try
            Return New ClassAttendanceTime With {
                .centersn = r.Item("centersn"),
                .createDate = r.Item("createDate"),
                .orgCode = r.Item("orgCode"),
                .sn = r.Item("sn"),
                .workBegin = r.Item("workBegin"),
                .workEnd = r.Item("workEnd"),
                .workName = r.Item("workName")
            }
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAttendanceTimeManager_ GetClassFromReader")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Here the interface's flag argument means centersn.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, centersn As Integer) As List(Of ClassAttendanceTime) Implements InterfaceSqlCommon(Of ClassAttendanceTime).GetListByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByCentersn(sqlCon, centersn)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAttendanceTimeManager_ GetListByCentersn")
        End Try

        Return Nothing
    End Function

    Public Function GetListByCentersn(sqlCon As IDbConnection, centersn As Integer) As List(Of ClassAttendanceTime) Implements InterfaceSqlCommon(Of ClassAttendanceTime).GetListByFlag
        Try
            ' centersn is written as an unquoted integer literal.
            Dim sqlStr = String.Format("select * from attendanceTime where centersn={0}", centersn)
            Dim returnValue = New List(Of ClassAttendanceTime)

            Using r As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassAttendanceTimeManager_ GetListByCentersn")
                ' Unlike GetListByOrgCode, this list is returned in reader order and is not
                ' sorted.
                While r.Read
                    Dim item As ClassAttendanceTime = GetClassFromReader(r)
                    If item IsNot Nothing Then
                        returnValue.Add(item)
                    End If
                End While
            End Using

            Return returnValue
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAttendanceTimeManager_ GetListByCentersn")
        End Try

        Return Nothing
    End Function

    Public Function GetListByOrgCode(dbStr As String, orgCode As String) As List(Of ClassAttendanceTime) Implements InterfaceSqlCommon(Of ClassAttendanceTime).GetListByFlag
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByOrgCode(sqlCon, orgCode)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAttendanceTimeManager_ GetListByOrgCode")
        End Try

        Return Nothing
    End Function

    Public Function GetListByOrgCode(sqlCon As IDbConnection, orgCode As String) As List(Of ClassAttendanceTime) Implements InterfaceSqlCommon(Of ClassAttendanceTime).GetListByFlag
        Try
            ' Single quotes in orgCode are doubled so they stay inside the quoted literal.
            Dim sqlStr = String.Format("select * from attendanceTime where orgCode='{0}'", Replace(orgCode, "'", "''"))
            ' An empty orgCode drops the filter and returns every row, which Init relies on to
            ' load all organisations at once. A Nothing orgCode ends in the catch and returns
            ' Nothing.
            If orgCode.Length = 0 Then
                sqlStr = String.Format("select * from attendanceTime ")
            End If

            Dim returnValue = New List(Of ClassAttendanceTime)

            Using r As IDataReader = NetLibrary.ModuleSql.SqlGetReader(sqlCon, sqlStr, "ClassAttendanceTimeManager_ GetListByOrgCode")
                While r.Read
                    Dim item As ClassAttendanceTime = GetClassFromReader(r)
                    If item IsNot Nothing Then
                        returnValue.Add(item)
                    End If
                End While
            End Using

            ' GetAttendanceStatus needs this order for its first, last and neighbouring shifts.
            ' The comparison uses only the time of day of workBegin.
            returnValue.Sort(Function(a As ClassAttendanceTime, b As ClassAttendanceTime) a.workBegin.TimeOfDay.CompareTo(b.workBegin.TimeOfDay))
            Return returnValue
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAttendanceTimeManager_ GetListByOrgCode")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the rows affected by the INSERT, or -1 on any exception.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassAttendanceTime) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceTime).Insert
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAttendanceTimeManager_ Insert")
        End Try

        Return -1
    End Function

    Public Function Insert(sqlCon As IDbConnection, t As ClassAttendanceTime) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceTime).Insert
        Try
            With t
                ' sn is not in the column list. createDate is written as Now() rather than
                ' t.createDate. Dates are formatted with String.Format's default text, and
                ' workName and orgCode are trimmed with their quotes doubled.
                Dim sqlStr = String.Format("INSERT INTO attendanceTime  ( workBegin, workEnd, workName, orgCode, createDate, centersn) " &
                " VALUES ('{0}','{1}','{2}','{3}','{4}',{5})", .workBegin, .workEnd, Replace(Trim(.workName), "'", "''"), Replace(Trim(.orgCode), "'", "''"), Now(), .centersn)
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAttendanceTimeManager_ Insert")
        End Try

        Return -1
    End Function

    Public Function Update(dbStr As String, t As ClassAttendanceTime) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceTime).Update
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAttendanceTimeManager_ Update")
        End Try

        Return -1
    End Function

    Public Function Update(sqlCon As IDbConnection, t As ClassAttendanceTime) As Integer Implements InterfaceSqlCommon(Of ClassAttendanceTime).Update
        Try
            With t
                ' Every column is overwritten for the row whose sn matches, and createDate is
                ' reset to Now() on each update.
                Dim sqlStr = String.Format("UPDATE attendanceTime  SET" &
                                           " workBegin ='{0}'," &
                                           " workEnd ='{1}'," &
                                           " workName ='{2}'," &
                                           " orgCode ='{3}'," &
                                           " createDate ='{4}'," &
                                           " centersn ={5} where sn={6}",
                                           .workBegin, .workEnd, Replace(Trim(.workName), "'", "''"), Replace(Trim(.orgCode), "'", "''"), Now(), .centersn, .sn)
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, sqlStr)
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAttendanceTimeManager_ Update")
        End Try

        Return -1
    End Function

End Class

Public Class ClassAttendanceTime
    ''' <summary>
    ''' Puts workBegin's hour, minute and second on oprDate's calendar day. The date part and the
    ''' milliseconds of workBegin are dropped.
    ''' </summary>
    Public Function GetCurrentDayBeginTime(oprDate As DateTime) As DateTime
        Return New DateTime(oprDate.Year, oprDate.Month, oprDate.Day, workBegin.Hour, workBegin.Minute, workBegin.Second)
    End Function
    ''' <summary>
    ''' Does the same as GetCurrentDayBeginTime, using workEnd.
    ''' </summary>
    Public Function GetCurrentDayEndTime(oprDate As DateTime) As DateTime
        Return New DateTime(oprDate.Year, oprDate.Month, oprDate.Day, workEnd.Hour, workEnd.Minute, workEnd.Second)
    End Function
    ''' <summary>
    ''' 根据操作时间获取考勤状态,目前有 迟到,早退 2种状态,
    ''' 未知表示正常状态
    ''' </summary>
    ''' <param name="oprDate"></param>
    ''' <returns></returns>
    Public Function GetCurrentAttendanceState(oprDate As DateTime) As EnumAttendanceStatus
        ' All three comparisons use times on the same day as oprDate, so a shift whose workEnd
        ' clock time is earlier than workBegin never matches and always yields 未知.
        Dim dayBeginTime = GetCurrentDayBeginTime(oprDate)
        Dim dayEndTime = GetCurrentDayEndTime(oprDate)
        ' Whole minutes from begin to end; for 08:00–12:00 this is 240, so the midpoint is 10:00.
        Dim diffMiniture As Integer = DateDiff(DateInterval.Minute, dayBeginTime, dayEndTime)
        Dim mideTime = DateAdd(DateInterval.Minute, diffMiniture / 2, dayBeginTime)

        ' A punch exactly at the begin time is not 迟到, because the test is strict. A punch exactly
        ' at the midpoint takes this first branch. A punch exactly at the end time is not 早退.
        If oprDate > dayBeginTime And oprDate <= mideTime Then
            Return EnumAttendanceStatus.迟到
        ElseIf oprDate >= mideTime And oprDate < dayEndTime Then
            Return EnumAttendanceStatus.早退
        End If

        Return EnumAttendanceStatus.未知
    End Function
    ''' <summary>
    ''' The -1 defaults for centersn and sn are the values an object holds until it is filled from a
    ''' row.
    ''' </summary>
    Public Property centersn As Integer = -1                '中心编号
    Public Property createDate As DateTime = Now()          '创建时间
    Public Property orgCode As String = ""                  '组织编号
    Public Property workName As String = ""                  '上班名字
    Public Property workEnd As DateTime = Now()             '下班时间
    ''' <summary>
    ''' Only the clock part of workBegin and workEnd affects classification. Insert and Update still
    ''' write the full DateTime values.
    ''' </summary>
    Public Property workBegin As DateTime = Now()           '上班时间
    Public Property sn As Integer = -1                      '编号

End Class
