' Reads and writes rows of the runningRoadOrder table as ClassRunningRoadOrder objects by building
' SQL text and handing it to shared helpers (GetListFromDataReader, GetClassFromDataReader,
' SqlExecuteNonQuery). Most operations come in pairs: one takes a string, opens a connection
' through GetIDbConntion, delegates and disposes it, and the other works on a caller's open
' IDbConnection, so callers can run several calls on one connection. Text values go through
' SqlQuote and column names through SqlQuoteName before being spliced into the statement.
' EnumRunningRoadCacheStatus is stored as its integer; 未结束 becomes "status<>3" and 所有 drops the
' status test. Caught exceptions are logged through ClassMyLog and turned into Nothing or -1.
Imports CommonDll
Imports NetLibrary

''' <summary>
''' Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder). Several interface members are bound
''' to methods with other names: GetListByRouteCode and GetListByFlag both implement GetListByFlag,
''' and GetClassBySn and GetClassByFlag both implement GetClassByFlag, told apart by parameter type.
''' </summary>
Public Class ClassRunningRoadOrderManager ' 短驳道路单
    Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder)

    ''' <summary>
    ''' Makes a value usable inside a single-quoted SQL literal by doubling each quote, e.g. O'Neil
    ''' becomes O''Neil. Nothing is returned unchanged, and String.Format then renders it as empty
    ''' text between the quotes.
    ''' </summary>
    Private Shared Function SqlQuote(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Makes a caller-supplied column name usable as a bracketed SQL identifier: it trims the name,
    ''' doubles every closing bracket and wraps it, so " goodsName " becomes [goodsName] and a]b
    ''' becomes [a]]b]. Nothing is passed back unchanged.
    ''' </summary>
    Private Shared Function SqlQuoteName(ByVal name As String) As String
        If name Is Nothing Then Return name
        Return "[" & Trim(name).Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Opens its own connection for the connection-taking overload and disposes it when the Using
    ''' block ends, even on the early Return. Any exception from opening or querying is logged and
    ''' the caller gets Nothing instead of a list.
    ''' </summary>
    Public Function GetColNameList(ByVal dbStr As String, ByVal status As EnumRunningRoadCacheStatus,
                          ByVal colName As String) As List(Of String)
        Try
            Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                sqlConn.Open()
                Return GetColNameList(sqlConn, status, colName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager " &
                                                             "GetColNameList")
        End Try
        ' Reached only when an exception was caught, because every successful path returns from
        ' inside the Using block.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the distinct values of one column as strings, filtered by status and sorted by that
    ''' column. Failures are logged and give Nothing, so callers must check for Nothing before using
    ''' the list.
    ''' </summary>
    Public Function GetColNameList(ByVal sqlCon As IDbConnection, ByVal status As EnumRunningRoadCacheStatus,
                          ByVal colName As String) As List(Of String)
        Try
            ' The name is bracketed before use because it is placed straight into the select list
            ' and the order by clause, where a quoted literal cannot go.
            colName = SqlQuoteName(colName)
            ' The enum is converted to its integer so the SQL text holds a number, e.g. a status
            ' whose value is 2 produces "status =2".
            Dim int_status As Integer = status
            Dim cmdTxt = String.Format("select distinct {0} from runningRoadorder where status ={1}  order by {2}",
                                       colName, int_status, colName)
            ' Picks the where clause from the status: 未结束 keeps every row whose status is not 3,
            ' 所有 applies no status test, and any other value matches that exact status number.
            Select Case status
                Case EnumRunningRoadCacheStatus.未结束
                    cmdTxt = String.Format("select distinct {0} as logisticsCode from runningRoadorder where status <>3  order by logisticsCode",
                                           colName, colName)
                Case EnumRunningRoadCacheStatus.所有
                    cmdTxt = String.Format("select distinct {0} as logisticsCode from runningRoadorder  order by logisticsCode",
                                           colName, colName)
                Case Else
                    cmdTxt = String.Format("select distinct {0} as logisticsCode from runningRoadorder where status ={1}  order by logisticsCode",
                                           colName, int_status, colName)
            End Select
            ' The tag string is passed to the helper with the query; the same tag is used in this
            ' method's own log entry.
            Dim tmplist = GetListFromDataReader(Of ClassRunningRoadOrder)(sqlCon, cmdTxt,
                            "ClassRunningRoadTaskManager GetColNameList")
            ' The requested column is selected under the name logisticsCode, so rows are read
            ' as ClassRunningRoadOrder and only logisticsCode is taken from each.
            Return tmplist.Select(Function(rro) rro.logisticsCode).ToList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager " &
                                                             "GetColNameList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the overload below; on failure it logs and returns Nothing.
    ''' </summary>
    Public Function GetListBySTATUS(ByVal dbStr As String, ByVal status As EnumRunningRoadCacheStatus,
                          ByVal colName As String) As List(Of ClassRunningRoadOrder)
        Try
            Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                sqlConn.Open()
                Return GetListBySTATUS(sqlConn, status, colName)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager " &
                                                             "GetListBySTATUS")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the distinct values of colName wrapped in ClassRunningRoadOrder objects. The select
    ''' list holds only that one column, so each row carries just that value, and rows are ordered
    ''' by it. The status handling matches GetColNameList.
    ''' </summary>
    Public Function GetListBySTATUS(ByVal sqlCon As IDbConnection, ByVal status As EnumRunningRoadCacheStatus,
                          ByVal colName As String) As List(Of ClassRunningRoadOrder)
        Try
            ' Bracketing the name lets callers pass any column name without breaking the SQL text;
            ' the same bracketed text is used both for the select list and for the sort.
            colName = SqlQuoteName(colName)
            Dim int_status As Integer = status
            Dim cmdTxt = String.Format("select distinct {0} from runningRoadorder where status ={1}  order by {2}",
                                       colName, int_status, colName)
            Select Case status
                Case EnumRunningRoadCacheStatus.未结束
                    cmdTxt = String.Format("select distinct {0} from runningRoadorder where status <>3  order by {1}",
                                           colName, colName)
                Case EnumRunningRoadCacheStatus.所有
                    cmdTxt = String.Format("select distinct {0} from runningRoadorder  order by {1}",
                                           colName, colName)
                Case Else
                    cmdTxt = String.Format("select distinct {0} from runningRoadorder where status ={1}  order by {2}",
                                           colName, int_status, colName)
            End Select
            ' Unlike GetColNameList, the column is not renamed, so which property receives the
            ' value depends on how GetListFromDataReader maps the column name.
            Return GetListFromDataReader(Of ClassRunningRoadOrder)(sqlCon, cmdTxt,
                            "ClassRunningRoadTaskManager GetLogisticsCodeNameList")

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadTaskManager " &
                                                             "GetListBySTATUS")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Interface member for reading a single order: runs cmdTxt on the given connection and returns
    ''' the object GetClassFromDataReader builds from the result.
    ''' </summary>
    Public Function GetClassFromReader(sqlConn As IDbConnection, cmdTxt As String,
                                       tag As String) As ClassRunningRoadOrder Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetClassFromReader

        Return GetClassFromDataReader(Of ClassRunningRoadOrder)(sqlConn, cmdTxt, tag)
    End Function

    ''' <summary>
    ''' Connection-string wrapper for Insert; returns the inner Insert's result, or -1 after logging
    ''' if opening the connection or the insert throws.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassRunningRoadOrder) As Integer
        Try
            Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadOrderManager Insert")
        End Try
        ' -1 marks a logged failure, so callers comparing the result with a row count see it as
        ' "nothing written".
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassRunningRoadOrder) As Integer
        Try
            Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadOrderManager Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Sets status on every row whose trimmed logisticsCode matches, so all orders sharing that
    ''' code change together. It returns SqlExecuteNonQuery's result, or -1 after a logged
    ''' exception.
    ''' </summary>
    Public Function UpdateStatus(ByVal sqlCon As IDbConnection, logisticsCode As String,
                                 status As EnumRunningRoadCacheStatus) As Integer
        Try
            Dim int_status As Integer = status
            ' The logisticsCode is trimmed before quoting, matching how Insert stores it, so
            ' padded input still finds the stored row.
            Dim cmdTxt = String.Format("UPDATE  runningRoadOrder
SET         status={1} where logisticsCode='{0}'",
                                       SqlQuote(Trim(logisticsCode)), int_status)
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadOrderManager UpdateStatus")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper for UpdateStatus; the connection lives only for this one update.
    ''' </summary>
    Public Function UpdateStatus(ByVal dbStr As String, logisticsCode As String,
                                 status As EnumRunningRoadCacheStatus) As Integer
        Try
            Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                sqlConn.Open()
                Return UpdateStatus(sqlConn, logisticsCode, status)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadOrderManager UpdateStatus")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Connection-string wrapper for Delete, which removes rows by logisticsCode rather than by sn.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassRunningRoadOrder) As Integer
        Try
            Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadOrderManager Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes by sn through DeleteByFlag. DeleteByFlag has no handler of its own, so its failures
    ''' are caught and logged here and turned into -1.
    ''' </summary>
    Public Function DeleteBySn(ByVal dbStr As String, ByVal sn As Integer) As Integer
        Try
            Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                sqlConn.Open()
                ' DeleteByFlag is the interface's delete-by-key member; here the key is the
                ' integer sn.
                Return DeleteByFlag(sqlConn, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadOrderManager DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the GetListBy overload without user roles, forwarding every
    ''' filter in the same order; empty optional filters add no condition.
    ''' </summary>
    Public Function GetListBy(ByVal dbStr As String, ByVal startTime As DateTime, ByVal endTime As DateTime,
                              ByVal status As EnumRunningRoadCacheStatus,
                   Optional logisticsCode As String = "", Optional goodsName As String = "",
                   Optional clientOrgName As String = "",
                   Optional wtConsignNo As String = "", Optional carrierOrgName As String = "",
                   Optional routeCode As String = "", Optional routeName As String = "",
                   Optional clientOrgCode As String = "") As List(Of ClassRunningRoadOrder)
        Try
            Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                sqlConn.Open()
                Return GetListBy(sqlConn, startTime, endTime, status, logisticsCode, goodsName,
                                 clientOrgName,
                                 wtConsignNo, carrierOrgName, routeCode, routeName, clientOrgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadOrderManager GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every order whose logisticsCode is in the list. There is no exception handler, so
    ''' database errors reach the caller.
    ''' </summary>
    Public Function GetListByLogisticsCodes(sqlConn As IDbConnection,
                                            logisticsCodeList As List(Of String)) _
                                            As List(Of ClassRunningRoadOrder)
        ' The list is joined by ModuleSql.GetSQLStatementsSplitWithComma into the text placed
        ' inside IN (...); this method adds no quoting of its own.
        Dim commandText = String.Format("select * from runningRoadOrder where logisticsCode in ({0})",
                                        ModuleSql.GetSQLStatementsSplitWithComma(logisticsCodeList))
        ' Goes through this class's GetListFromReader, the interface member, which forwards to
        ' GetListFromDataReader with the given tag.
        Return GetListFromReader(sqlConn, commandText, "ClassRunningRoadOrderManager_ GetListByLogisticsCodes")
    End Function

    ''' <summary>
    ''' Exact match on wtconsignno, quoted but not trimmed, so padded input matches only padded
    ''' stored values. Exceptions are not caught here.
    ''' </summary>
    Public Function GetListByWtConsignno(sqlConn As IDbConnection,
                              wtconsignno As String) _
                              As List(Of ClassRunningRoadOrder)
        Dim commandText = String.Format("select * from runningRoadOrder where wtconsignno='{0}'",
                                        SqlQuote(wtconsignno))
        Return GetListFromReader(sqlConn, commandText, "ClassRunningRoadOrderManager_ GetListByWtConsignno")
    End Function

    ''' <summary>
    ''' Builds one query per role in userInfo.userRole.roleTypeList, applies the same optional
    ''' filters to each, and merges the results, keeping the first row found for each logisticsCode.
    ''' Roles with no query (物资专责, 派车, 库房主管 and anything unlisted) are skipped, so a user holding
    ''' only those roles gets an empty list rather than Nothing.
    ''' </summary>
    Public Function GetListBy(ByVal sqlCon As IDbConnection, userInfo As ClassUserInfo, ByVal startTime As DateTime, ByVal endTime As DateTime,
                              ByVal status As EnumRunningRoadCacheStatus,
                Optional logisticsCode As String = "", Optional goodsName As String = "",
                Optional clientOrgName As String = "", Optional wtConsignNo As String = "",
                   Optional carrierOrgName As String = "", Optional routeCode As String = "",
                   Optional routeName As String = "", Optional clientOrgCode As String = "") _
                   As List(Of ClassRunningRoadOrder)
        Try
            Dim cmdTxt As String = ""
            Dim int_status As Integer = status
            ' The user's center number is placed unquoted into the carrier query's LIKE pattern,
            ' so it is matched as a run of digits.
            Dim centersn = userInfo.CenterSN
            ' Accumulates results across all roles; GetRunningRoadOrder checks it to drop
            ' duplicates.
            Dim tmpList As New List(Of ClassRunningRoadOrder)
            ' filterList is rebuilt for every role, but the filters are the same each time, so
            ' each role's query differs only in its base text.
            For Each role As EnumUserRoleType In userInfo.userRole.roleTypeList
                Dim filterList As New List(Of String)

                ' Each handled role sets cmdTxt completely before the filters are appended, so no
                ' text from an earlier role carries into the next query.
                Select Case role
                    Case EnumUserRoleType.业主角色
                        Select Case status
                            Case EnumRunningRoadCacheStatus.所有
                                cmdTxt = String.Format("SELECT * FROM runningRoadOrder where clientOrgCode='{0}'",
                                                       SqlQuote(userInfo.OrgCode))

                            Case EnumRunningRoadCacheStatus.未结束
                                cmdTxt =
                                    String.Format(
                                        "SELECT * FROM runningRoadOrder where clientOrgCode='{0}' and status<>3",
                                        SqlQuote(userInfo.OrgCode))

                            Case Else
                                cmdTxt =
                                    String.Format(
                                        "SELECT * FROM runningRoadOrder where clientOrgCode='{0}' and status={1}",
                                        SqlQuote(userInfo.OrgCode),
                                        int_status)
                        End Select

                    ' Carrier users see orders joined to runningRoadCache through logisticsCode,
                    ' and status is tested on runningRoadCache.status rather than on the order's
                    ' own status.
                    Case EnumUserRoleType.承运商角色
                        Select Case status
                            Case EnumRunningRoadCacheStatus.所有
                                ' dstCentersnStr is wrapped in '#' so the pattern can require a
                                ' non-digit on both sides of centersn. For "3,12" the text is
                                ' "#3,12#": centersn 12 matches through ",12#", while centersn 2
                                ' does not, because the character before it is the digit 1.
                                cmdTxt =
                                    String.Format(
                                        "SELECT   runningRoadOrder.* " & vbCrLf &
                                        "FROM      runningRoadOrder INNER JOIN" & vbCrLf &
                                        "                runningRoadCache ON runningRoadOrder.logisticsCode = runningRoadCache.logisticsCode" & vbCrLf &
                                        "where ('#' + runningRoadCache.dstCentersnStr + '#') like '%[^0-9]{0}[^0-9]%'", centersn
                                    )
                            ' Same join and center match as 所有, limited to caches whose status is
                            ' not 3.
                            Case EnumRunningRoadCacheStatus.未结束

                                cmdTxt =
                                    String.Format(
                                        "SELECT   runningRoadOrder.* " & vbCrLf &
                                        "FROM      runningRoadOrder INNER JOIN" & vbCrLf &
                                        "                runningRoadCache ON runningRoadOrder.logisticsCode = runningRoadCache.logisticsCode" & vbCrLf &
                                        "where ('#' + runningRoadCache.dstCentersnStr + '#') like '%[^0-9]{0}[^0-9]%' and runningRoadCache.status<>3",
                                        centersn
                                    )
                            ' Same join and center match, limited to caches whose status equals
                            ' the requested status number.
                            Case Else
                                cmdTxt =
                                    String.Format(
                                        "SELECT   runningRoadOrder.* " & vbCrLf &
                                        "FROM      runningRoadOrder INNER JOIN" & vbCrLf &
                                        "                runningRoadCache ON runningRoadOrder.logisticsCode = runningRoadCache.logisticsCode" & vbCrLf &
                                        "where ('#' + runningRoadCache.dstCentersnStr + '#') like '%[^0-9]{0}[^0-9]%' and runningRoadCache.status={1}",
                                        centersn, int_status
                                    )
                        End Select

                    ' System, review and manager roles read the whole table, limited only by
                    ' status and the optional filters; for 所有 the base text has no where clause.
                    Case EnumUserRoleType.系统角色, EnumUserRoleType.审核角色, EnumUserRoleType.管理人员角色
                        Select Case status
                            Case EnumRunningRoadCacheStatus.所有
                                cmdTxt =
                                    "SELECT * FROM runningRoadOrder "
                            Case EnumRunningRoadCacheStatus.未结束
                                cmdTxt = "SELECT * FROM runningRoadOrder where  status<>3"
                            Case Else
                                cmdTxt =
                                    String.Format(
                                        "SELECT * FROM runningRoadOrder where  status={0}",
                                        int_status
                                    )
                        End Select
                    ' These roles and any other value add no query; Continue For skips the filter
                    ' and query steps for them.
                    Case EnumUserRoleType.物资专责角色
                        Continue For
                    Case EnumUserRoleType.派车角色
                        Continue For
                    Case EnumUserRoleType.库房主管角色
                        Continue For
                    Case Else
                        Continue For
                End Select
                '过滤时间段
                If endTime > startTime Then
                    ' Applied only when endTime is after startTime, so equal or reversed times
                    ' remove the date limit. Both ends are inclusive, and the DateTime values are
                    ' written as their default string form inside quotes.
                    filterList.Add(
                        String.Format(
                            " runningRoadOrder.createDate>='{0}' and runningRoadOrder.createDate<='{1}' ",
                            startTime, endTime))
                End If
                ' VB's Trim returns an empty string for Nothing, so the Length checks below are
                ' safe for omitted or Nothing arguments. Re-trimming on later roles changes
                ' nothing.
                logisticsCode = Trim(logisticsCode)
                goodsName = Trim(goodsName)
                routeCode = Trim(routeCode)
                routeName = Trim(routeName)
                clientOrgCode = Trim(clientOrgCode)
                clientOrgName = Trim(clientOrgName)
                wtConsignNo = Trim(wtConsignNo)
                carrierOrgName = Trim(carrierOrgName)

                ' Each non-empty filter becomes a LIKE '%value%' substring match. Columns are
                ' qualified with runningRoadOrder because the carrier query also joins
                ' runningRoadCache.
                If logisticsCode.Length > 0 Then
                    filterList.Add(String.Format(" runningRoadOrder.logisticsCode like '%{0}%' ", SqlQuote(logisticsCode)))
                End If
                If goodsName.Length > 0 Then
                    filterList.Add(String.Format(" runningRoadOrder.goodsName like '%{0}%' ", SqlQuote(goodsName)))
                End If
                If wtConsignNo.Length > 0 Then
                    filterList.Add(String.Format(" runningRoadOrder.wtConsignNo like '%{0}%' ", SqlQuote(wtConsignNo)))
                End If
                If clientOrgCode.Length > 0 Then
                    filterList.Add(String.Format(" runningRoadOrder.clientOrgCode like '%{0}%' ", SqlQuote(clientOrgCode)))
                End If
                If clientOrgName.Length > 0 Then
                    filterList.Add(String.Format(" runningRoadOrder.clientOrgName like '%{0}%' ", SqlQuote(clientOrgName)))
                End If
                If carrierOrgName.Length > 0 Then
                    filterList.Add(
                        String.Format(" runningRoadOrder.carrierOrgName like '%{0}%' ", SqlQuote(carrierOrgName)))
                End If
                If routeCode.Length > 0 Then
                    filterList.Add(String.Format(" runningRoadOrder.routeCode like '%{0}%' ", SqlQuote(routeCode)))
                End If
                If routeName.Length > 0 Then
                    filterList.Add(String.Format(" runningRoadOrder.routeName like '%{0}%' ", SqlQuote(routeName)))
                End If
                ' Filters are joined with "and". The Contains check chooses between extending an
                ' existing where clause and starting one; every base text here writes "where" in
                ' lowercase, which this case-sensitive test relies on.
                If filterList.Count > 0 Then
                    If cmdTxt.Contains("where") Then
                        cmdTxt = String.Format(" {0} and {1} ", cmdTxt, String.Join(" and ", filterList))
                    Else
                        cmdTxt = String.Format(" {0} where {1} ", cmdTxt, String.Join(" and ", filterList))
                    End If

                End If
                ' Each role's query is sorted by routeName, but results are appended role by role,
                ' so the merged list is sorted only within each role's block.
                cmdTxt = String.Format(" {0} order by runningRoadOrder.routeName ", cmdTxt)
                ' The same tag is used for every role's query, so log entries from the helper do
                ' not show which role's query it was.
                Dim tmpCacheList = GetListFromDataReader(Of ClassRunningRoadOrder)(sqlCon, cmdTxt,
                            "ClassRunningRoadOrderManager GetListBy")
                ' A Nothing or empty result from one role is skipped and the loop continues with
                ' the next role.
                If Not (tmpCacheList Is Nothing) AndAlso tmpCacheList.Count > 0 Then
                    For Each rrc As ClassRunningRoadOrder In tmpCacheList
                        ' If an order came back from an earlier role it is kept in that earlier
                        ' form and this copy is dropped, so order within the list follows the
                        ' order of roleTypeList.
                        If GetRunningRoadOrder(tmpList, rrc.logisticsCode) Then
                            Continue For
                        End If
                        tmpList.Add(rrc)
                    Next
                End If

            Next
            ' Returns the merged list, which may be empty; Nothing is returned only after a logged
            ' exception.
            Return tmpList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadOrderManager GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Linear search for an order with the given logisticsCode, used to avoid duplicates in
    ''' GetListBy. The comparison uses VB's = on strings, so it follows the project's Option Compare
    ''' setting. Each call scans the whole list, so merging n rows costs on the order of n squared
    ''' comparisons.
    ''' </summary>
    Public Function GetRunningRoadOrder(tmpList As List(Of ClassRunningRoadOrder), logisticsCode As String) As _
        Boolean
        For Each rro As ClassRunningRoadOrder In tmpList
            If rro.logisticsCode = logisticsCode Then
                Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Filters the whole table without any role restriction. Every non-empty filter is a substring
    ''' LIKE match, the date range applies only when endTime is after startTime, and all conditions
    ''' are joined with "and".
    ''' </summary>
    Public Function GetListBy(ByVal sqlCon As IDbConnection, ByVal startTime As DateTime, ByVal endTime As DateTime,
                              ByVal status As EnumRunningRoadCacheStatus,
                Optional logisticsCode As String = "", Optional goodsName As String = "",
                Optional clientOrgName As String = "",
                Optional wtConsignNo As String = "", Optional carrierOrgName As String = "",
                Optional routeCode As String = "", Optional routeName As String = "",
                Optional clientOrgCode As String = "") As List(Of ClassRunningRoadOrder)
        Try
            ' Starts with no where clause; one is added below only if at least one condition
            ' exists.
            Dim cmdTxt As String = String.Format("select  * from runningRoadOrder ")
            '过滤时间段
            Dim filterList As New List(Of String)
            ' For example, startTime 1 March and endTime 31 March give createDate between those
            ' two values inclusive; passing the same value twice removes the date limit.
            If endTime > startTime Then
                filterList.Add(
                    String.Format(" createDate>='{0}' and createDate<='{1}' ", startTime, endTime))
            End If
            ' Trimming first means inputs made only of spaces count as empty and add no condition.
            logisticsCode = Trim(logisticsCode)
            goodsName = Trim(goodsName)
            clientOrgName = Trim(clientOrgName)
            carrierOrgName = Trim(carrierOrgName)
            wtConsignNo = Trim(wtConsignNo)
            routeCode = Trim(routeCode)
            routeName = Trim(routeName)
            clientOrgCode = Trim(clientOrgCode)
            If logisticsCode.Length > 0 Then
                filterList.Add(String.Format(" logisticsCode like '%{0}%' ", SqlQuote(logisticsCode)))
            End If
            If goodsName.Length > 0 Then
                filterList.Add(String.Format(" goodsName like '%{0}%' ", SqlQuote(goodsName)))
            End If
            If clientOrgCode.Length > 0 Then
                filterList.Add(String.Format(" clientOrgCode like '%{0}%' ", SqlQuote(clientOrgCode)))
            End If
            If clientOrgName.Length > 0 Then
                filterList.Add(String.Format(" clientOrgName like '%{0}%' ", SqlQuote(clientOrgName)))
            End If

            If routeCode.Length > 0 Then
                filterList.Add(String.Format(" routeCode like '%{0}%' ", SqlQuote(routeCode)))
            End If
            If routeName.Length > 0 Then
                filterList.Add(String.Format(" routeName like '%{0}%' ", SqlQuote(routeName)))
            End If
            If carrierOrgName.Length > 0 Then
                filterList.Add(String.Format(" carrierOrgName like '%{0}%' ", SqlQuote(carrierOrgName)))
            End If
            If wtConsignNo.Length > 0 Then
                filterList.Add(String.Format(" wtConsignNo like '%{0}%' ", SqlQuote(wtConsignNo)))
            End If
            ' Only 所有 removes the status test. As in the role-based overload, 未结束 is
            ' turned into "status<>3" here.
            If status = EnumRunningRoadCacheStatus.未结束 Then
                filterList.Add(" status<>3")
            ElseIf status <> EnumRunningRoadCacheStatus.所有 Then
                Dim statusNum As Integer = status
                filterList.Add(String.Format(" status={0}", statusNum))

            End If
            ' With status 所有 and no filters, the query returns the whole table.
            If filterList.Count > 0 Then
                cmdTxt = String.Format(" {0} where {1} ", cmdTxt, String.Join(" and ", filterList))
            End If
            ' Sorted by routeName; rows with the same routeName come in whatever order the
            ' database returns them.
            cmdTxt = String.Format(" {0} order by routeName ", cmdTxt)
            Return GetListFromDataReader(Of ClassRunningRoadOrder)(sqlCon, cmdTxt,
                            "ClassRunningRoadOrderManager GetListBy")

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadOrderManager GetListBy")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for GetListByRouteCode; on failure it logs and returns Nothing.
    ''' </summary>
    Public Function GetListByRouteCode(ByVal dbStr As String, ByVal routeCode As String) _
        As List(Of ClassRunningRoadOrder)
        Try
            Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                sqlConn.Open()
                Return GetListByRouteCode(sqlConn, routeCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical,
                                      "ClassRunningRoadOrderManager GetListByRouteCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up one order by logisticsCode through GetClassByFlag on a fresh connection. The result
    ''' is whatever GetClassFromDataReader returns for the query, or Nothing after a logged
    ''' exception.
    ''' </summary>
    Public Function GetClassByLogisticsCode(ByVal dbStr As String, ByVal logisticsCode As String) _
        As ClassRunningRoadOrder
        Try
            Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                sqlConn.Open()
                Return GetClassByFlag(sqlConn, logisticsCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical,
                                      "ClassRunningRoadOrderManager GetClassByLogisticsCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up one order by its sn key on a fresh connection, delegating to the connection-taking
    ''' GetClassBySn.
    ''' </summary>
    Public Function GetClassBySn(ByVal dbStr As String, ByVal sn As Integer) _
        As ClassRunningRoadOrder
        Try
            Using sqlConn As IDbConnection = GetIDbConntion(dbStr)
                sqlConn.Open()
                Return GetClassBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical,
                                      "ClassRunningRoadOrderManager GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Interface member that most list queries in this class go through; it forwards the text and
    ''' tag unchanged.
    ''' </summary>
    Public Function GetListFromReader(sqlConn As IDbConnection, cmdTxt As String,
                                      tag As String) _
                                      As List(Of ClassRunningRoadOrder) Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetListFromReader

        Return GetListFromDataReader(Of ClassRunningRoadOrder)(sqlConn, cmdTxt,
                                                               tag)
    End Function

    ''' <summary>
    ''' Removes the row whose sn equals the given value. There is no handler here, so exceptions
    ''' propagate unless the caller wraps it, as DeleteBySn does.
    ''' </summary>
    Public Function DeleteByFlag(ByVal sqlCon As IDbConnection, sn As Integer) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).DeleteByFlag
        Dim cmdTxt = String.Format("delete from runningRoadOrder where sn={0}", sn)
        Return SqlExecuteNonQuery(sqlCon, cmdTxt)
    End Function

    ''' <summary>
    ''' The interface's GetListByFlag(Integer): it filters by runningRoadSn. The String overload
    ''' is GetListByRouteCode.
    ''' </summary>
    Public Function GetListByFlag(ByVal sqlCon As IDbConnection, roadSn As Integer) _
        As List(Of ClassRunningRoadOrder) Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetListByFlag
        ' runningRoadSn links each order to a running road; every order with that number is
        ' returned.
        Dim cmdTxt As String = String.Format("select * from runningRoadOrder where runningRoadSn={0}", roadSn)
        Return GetListFromDataReader(Of ClassRunningRoadOrder)(sqlCon, cmdTxt,
                            "ClassRunningRoadOrderManager GetListByRoadSn")
    End Function

    ''' <summary>
    ''' Exact match on the trimmed routeCode, unlike the LIKE matching in GetListBy, so a partial
    ''' code returns nothing.
    ''' </summary>
    Function GetListByRouteCode(ByVal sqlCon As IDbConnection, routeCode As String) As List(Of ClassRunningRoadOrder) _
        Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetListByFlag
        ' Trimming here matches Insert and Update, which store routeCode trimmed.
        Dim cmdTxt = String.Format("select * from runningRoadOrder where routeCode='{0}' ", SqlQuote(Trim(routeCode)))
        Return GetListFromDataReader(Of ClassRunningRoadOrder)(sqlCon, cmdTxt,
            "ClassRunningRoadOrderManager GetListByRouteCode")
    End Function

    ''' <summary>
    ''' Adds colVal to the stored finishedGoodsWeight in one statement, so the database does the
    ''' addition. For example, 12.5 stored and colVal 3 give 15.5; a negative colVal such as -2
    ''' yields "+-2" and subtracts. A NULL stored weight stays NULL under SQL arithmetic.
    ''' </summary>
    Function UpdateByLoadedWeightAdd(ByVal sqlCon As IDbConnection, colVal As Decimal,
                                         sn As Integer) As Integer
        Try
            ' The decimal is written into the text through String.Format, so the number appears
            ' unquoted in the SET clause.
            Dim cmdTxt = String.Format(
                    "UPDATE  runningRoadOrder SET finishedGoodsWeight =finishedGoodsWeight+{0}  where sn={1}",
                    colVal, sn)
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverRoadTransCardManager UpdateByLoadedWeightAdd")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Overwrites finishedGoodsWeight with colVal for the row with that sn, replacing any total
    ''' built up by UpdateByLoadedWeightAdd.
    ''' </summary>
    Function UpdateByLoadedWeight(ByVal sqlCon As IDbConnection, colVal As Decimal,
                                         sn As Integer) As Integer
        Try
            Dim cmdTxt = String.Format(
                    "UPDATE  runningRoadOrder SET finishedGoodsWeight ={0}  where sn={1}",
                    colVal, sn)
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverRoadTransCardManager UpdateByLoadedWeight")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Sets any one column, named by colName, on the row with that sn. The value is always written
    ''' as a quoted, trimmed string literal, so the database must convert it to the column's type.
    ''' </summary>
    Function UpdateByColumn(ByVal sqlCon As IDbConnection, colName As String, colVal As String,
                            sn As Integer) As Integer
        Try
            ' SqlQuoteName brackets the column name and SqlQuote escapes the value; for colName
            ' "memo" and colVal " done " the SET clause becomes [memo] ='done'.
            Dim cmdTxt = String.Format(
                    "UPDATE  runningRoadOrder SET {0} ='{1}'  where sn={2}",
                    SqlQuoteName(colName), SqlQuote(Trim(colVal)), sn)
            Return SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassDriverRoadTransCardManager UpdateByColumn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The interface's GetClassByFlag(String): this looks up by logisticsCode, and the value is not
    ''' trimmed. The Integer overload, the lookup by sn, is GetClassBySn.
    ''' </summary>
    Function GetClassByFlag(ByVal sqlCon As IDbConnection, logisticsCode As String) _
        As ClassRunningRoadOrder Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetClassByFlag

        Dim cmdTxt = String.Format("select * from runningRoadOrder where logisticsCode='{0}'", SqlQuote(logisticsCode))

        Return GetClassFromDataReader(Of ClassRunningRoadOrder)(sqlCon, cmdTxt,
                                                                "ClassRunningRoadOrderManager GetClassByLogisticsCode")
    End Function

    Public Function GetClassBySn(ByVal sqlCon As IDbConnection, sn As Integer) _
        As ClassRunningRoadOrder Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetClassByFlag
        Dim cmdTxt = String.Format("select * from runningRoadOrder where sn={0}", sn)

        Return GetClassFromDataReader(Of ClassRunningRoadOrder)(sqlCon, cmdTxt,
                                                                "ClassRunningRoadOrderManager GetClassBySn")
    End Function

    ''' <summary>
    ''' Returns the order with the latest createDate in the whole table, reading it through this
    ''' class's connection-based GetClassFromReader. The centersn argument plays no part in the
    ''' query text.
    ''' </summary>
    Public Function GetLast(ByVal sqlCon As IDbConnection, centersn As Integer) _
        As ClassRunningRoadOrder Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetLast

        ' top 1 with order by createDate desc keeps just the newest row; when several share the
        ' newest createDate, the database chooses which one is returned.
        Dim cmdTxt = "select top 1 * from runningRoadOrder  order by createDate desc"

        Return GetClassFromReader(sqlConn:=sqlCon, cmdTxt:=cmdTxt,
                                  tag:="ClassCardIdManager GetLast")
    End Function

    ''' <summary>
    ''' Interface member that builds one order from a reader the caller has already positioned; this
    ''' class only forwards it to GetClassFromDataReader.
    ''' </summary>
    Function GetClassFromReader(ByVal r As IDataReader) As ClassRunningRoadOrder Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).GetClassFromReader
        Return GetClassFromDataReader(Of ClassRunningRoadOrder)(r, "ClassRunningRoadOrderManager GetClassFromReader")
    End Function

    ''' <summary>
    ''' Writes a new row from t. sn and finishedGoodsWeight are not in the column list, so the
    ''' database supplies their values.
    ''' </summary>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassRunningRoadOrder) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).Insert
        Try
            With t
                ' The status enum is stored as its integer, matching the numeric comparisons in
                ' the queries above.
                Dim int_status As Integer = .status
                ' Placeholders {2} goodsWeight, {26} status and {33} runningRoadSn are unquoted
                ' numbers; every other value is trimmed and placed inside quotes. The dates go
                ' through Trim, which renders them as text before they are quoted.
                Dim cmdTxt As String = String.Format("INSERT INTO runningRoadOrder
                (logisticsCode, goodsName, goodsWeight, goodsWeightUnit, platformClientOrgCode, clientOrgName, clientLinkman, 
                clientLinkmanPhone, platformCarrierOrgCode, serviceSupplyOrgCode, serviceSupplyOrgName, serviceSupplLinkman, 
                serviceSupplPhone, loadingProvinceCode, loadingCityCode, loadingCountyCode, loadingAddress, 
                unloadingProvinceCode, unloadingCityCode, unloadingCountyCode, unloadingAddress, routeCode, routeName, 
                ownerOrgCode, ownerOrgName, createDate, status, beginDate, endDate, memo,clientOrgCode,carrierOrgCode,carrierOrgName,
runningRoadSn,wtConsignNo,wtCompany,wtClient,wtShip,wtType,wtBillNumber,wtCargo,wtCreateTime)
VALUES   ('{0}', '{1}', {2}, '{3}', 
'{4}', '{5}', '{6}', '{7}', 
'{8}', '{9}', '{10}', '{11}',
'{12}', '{13}', '{14}', '{15}', 
'{16}', '{17}', '{18}', '{19}', 
'{20}', '{21}', '{22}', '{23}', '{24}', 
'{25}', {26}, '{27}', '{28}', '{29}','{30}',
'{31}','{32}',{33},'{34}','{35}',
'{36}','{37}','{38}','{39}','{40}','{41}')",
                                               SqlQuote(Trim(.logisticsCode)), SqlQuote(Trim(.goodsName)),
                                               Trim(.goodsWeight),
                                               SqlQuote(Trim(.goodsWeightUnit)), SqlQuote(Trim(.platformClientOrgCode)),
                                               SqlQuote(Trim(.clientOrgName)),
                                               SqlQuote(Trim(.clientLinkman)), SqlQuote(Trim(.clientLinkmanPhone)),
                                               SqlQuote(Trim(.platformCarrierOrgCode)),
                                               SqlQuote(Trim(.serviceSupplyOrgCode)), SqlQuote(Trim(.serviceSupplyOrgName)),
                                               SqlQuote(Trim(.serviceSupplLinkman)),
                                               SqlQuote(Trim(.serviceSupplPhone)),
                                               SqlQuote(Trim(.loadingProvinceCode)), SqlQuote(Trim(.loadingCityCode)),
                                               SqlQuote(Trim(.loadingCountyCode)), SqlQuote(Trim(.loadingAddress)),
                                               SqlQuote(Trim(.unloadingProvinceCode)),
                                               SqlQuote(Trim(.unloadingCityCode)), SqlQuote(Trim(.unloadingCountyCode)),
                                               SqlQuote(Trim(.unloadingAddress)),
                                               SqlQuote(Trim(.routeCode)), SqlQuote(Trim(.routeName)), SqlQuote(Trim(.ownerOrgCode)),
                                               SqlQuote(Trim(.ownerOrgName)),
                                               Trim(.createDate), int_status,
                                               Trim(.beginDate), Trim(.endDate), SqlQuote(Trim(.memo)),
                                               SqlQuote(Trim(.clientOrgCode)), SqlQuote(Trim(.carrierOrgCode)), SqlQuote(Trim(.carrierOrgName)),
                                               .runningRoadSn,
                                               SqlQuote(Trim(.wtConsignNo)), SqlQuote(Trim(.wtCompany)), SqlQuote(Trim(.wtClient)),
                                               SqlQuote(Trim(.wtShip)), SqlQuote(Trim(.wtType)),
                                               SqlQuote(Trim(.wtBillNumber)), SqlQuote(Trim(.wtCargo)), SqlQuote(Trim(.wtCreateTime)))


                ' Runs the insert on the caller's connection; the With block ends when this
                ' returns.
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadOrderManager Insert")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Overwrites every listed column of the row whose sn equals t.sn with the values in t.
    ''' logisticsCode and finishedGoodsWeight are not in the SET list, so Update leaves them
    ''' unchanged; the weight is changed only through UpdateByLoadedWeight, UpdateByLoadedWeightAdd
    ''' and UpdateByWtConsignNo.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassRunningRoadOrder) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).Update
        Try
            With t
                ' Status is written as the enum's integer; the WHERE clause uses t.sn, so an
                ' object whose sn matches no row updates nothing.
                Dim int_status As Integer = .status
                ' createDate is written back from t.createDate, so an update keeps the
                ' order's creation time and its place in the date ranges of GetListBy.
                Dim cmdTxt As String = String.Format("UPDATE runningRoadOrder
SET  goodsName ='{0}', goodsWeight ={1}, 
goodsWeightUnit ='{2}', platformClientOrgCode ='{3}', clientOrgName ='{4}', 
clientLinkman ='{5}', clientLinkmanPhone ='{6}', platformCarrierOrgCode ='{7}',
serviceSupplyOrgCode ='{8}', serviceSupplyOrgName ='{9}', 
serviceSupplLinkman ='{10}', serviceSupplPhone ='{11}', 
loadingProvinceCode ='{12}', loadingCityCode ='{13}', 
loadingCountyCode ='{14}', loadingAddress ='{15}', 
unloadingProvinceCode ='{16}', unloadingCityCode ='{17}', 
unloadingCountyCode ='{18}', unloadingAddress ='{19}', routeCode ='{20}', 
routeName ='{21}', ownerOrgCode ='{22}', ownerOrgName ='{23}', 
createDate ='{24}', status ={25}, beginDate ='{26}', 
endDate ='{27}', memo  ='{28}',clientOrgCode='{29}',carrierOrgCode='{30}',
carrierOrgName='{31}',runningRoadSn={32},wtConsignNo='{33}',wtCompany='{34}',
wtClient='{35}',wtShip='{36}',wtType='{37}',wtBillNumber='{38}',
wtCargo='{39}',wtCreateTime='{40}' where sn={41}",
                                               SqlQuote(Trim(.goodsName)), .goodsWeight,
                                               SqlQuote(Trim(.goodsWeightUnit)),
                                               SqlQuote(Trim(.platformClientOrgCode)), SqlQuote(Trim(.clientOrgName)),
                                               SqlQuote(Trim(
                                                   .clientLinkman)), SqlQuote(Trim(.clientLinkmanPhone)),
                                               SqlQuote(Trim(.platformCarrierOrgCode)),
                                               SqlQuote(Trim(.serviceSupplyOrgCode)), SqlQuote(Trim(.serviceSupplyOrgName)),
                                               SqlQuote(Trim(.serviceSupplLinkman)), SqlQuote(Trim(.serviceSupplPhone)),
                                               SqlQuote(Trim(.loadingProvinceCode)), SqlQuote(Trim(.loadingCityCode)),
                                               SqlQuote(Trim(.loadingCountyCode)), SqlQuote(Trim(.loadingAddress)),
                                               SqlQuote(Trim(.unloadingProvinceCode)),
                                               SqlQuote(Trim(.unloadingCityCode)), SqlQuote(Trim(.unloadingCountyCode)),
                                               SqlQuote(Trim(.unloadingAddress)),
                                               SqlQuote(Trim(.routeCode)), SqlQuote(Trim(.routeName)),
                                               SqlQuote(Trim(.ownerOrgCode)), SqlQuote(Trim(.ownerOrgName)),
                                               Trim(.createDate), int_status,
                                               Trim(.beginDate), Trim(.endDate), SqlQuote(Trim(.memo)),
                                               SqlQuote(Trim(.clientOrgCode)), SqlQuote(Trim(.carrierOrgCode)), SqlQuote(Trim(.carrierOrgName)),
                                               .runningRoadSn,
                                               SqlQuote(Trim(.wtConsignNo)), SqlQuote(Trim(.wtCompany)), SqlQuote(Trim(.wtClient)),
                                               SqlQuote(Trim(.wtShip)), SqlQuote(Trim(.wtType)),
                                               SqlQuote(Trim(.wtBillNumber)), SqlQuote(Trim(.wtCargo)), SqlQuote(Trim(.wtCreateTime)), .sn)
                ' Returns SqlExecuteNonQuery's result for the update, or -1 below after a logged
                ' exception.
                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadOrderManager Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns orders whose stored status is exactly 1. The empty tag means log entries from the
    ''' helper carry no label, and exceptions are not caught here.
    ''' </summary>
    Public Function GetRunningOrderList(ByVal sqlconn As IDbConnection) As List(Of ClassRunningRoadOrder)
        Dim cmdTxt As String = "select * from runningRoadOrder where status=1"

        Return GetListFromReader(sqlconn, cmdTxt, "")
    End Function

    ''' <summary>
    ''' Sets both goodsWeight and finishedGoodsWeight on every row whose trimmed wtConsignNo
    ''' matches, so all orders under one consignment number receive the same two values.
    ''' </summary>
    Public Function UpdateByWtConsignNo(ByVal sqlConn As IDbConnection, goodsWeight As Decimal,
                                        finishedGoodsWeight As Decimal,
                                        wtConsignNo As String) As Integer
        ' Both decimals are written unquoted and the consignment number is trimmed and quoted,
        ' matching how Insert stores it.
        Dim commandText As String = String.Format("update runningRoadOrder set goodsWeight={0},finishedGoodsWeight={1} where wtConsignNo='{2}'",
                                                  goodsWeight, finishedGoodsWeight, SqlQuote(Trim(wtConsignNo)))
        Return SqlExecuteNonQuery(sqlConn, commandText)
    End Function

    ''' <summary>
    ''' Deletes by logisticsCode, so every row sharing that code is removed, not only the row with
    ''' t.sn.
    ''' </summary>
    Public Function Delete(ByVal sqlCon As IDbConnection, ByVal t As ClassRunningRoadOrder) As Integer Implements InterfaceSqlCommonNew(Of ClassRunningRoadOrder).Delete
        Try
            With t
                ' logisticsCode is quoted but not trimmed here, while Insert stores it trimmed, so
                ' a padded value in t matches no stored row.
                Dim cmdTxt As String =
                        String.Format("delete from runningRoadOrder where logisticsCode='{0}'", SqlQuote(.logisticsCode))

                Return SqlExecuteNonQuery(sqlCon, cmdTxt)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadOrderManager Delete")
        End Try
        Return -1
    End Function


End Class
