' Reads and writes taxi trip records kept in one database table per month, by building SQL text
' and running it through the NetLibrary helpers. Each public operation comes in a pair: the
' overload taking a connection string opens a connection, calls the overload taking an
' IDbConnection, and disposes the connection when the call returns. Read methods split the date
' range into months with ModuleDate.GetMonthStr, query each month's table in order and convert
' rows with GetClassFromReader. Update and single-table reads pick one table from the begin date
' only, while Insert picks it from the current time. Failures are logged with WriteException and
' turned into a Nothing or numeric return instead of an exception.
Imports System.Collections.Generic
Imports NetLibrary
Imports System.Data.Common
Imports CommonDll

''' <summary>
''' 出租车运行信息管理
''' </summary>
''' <remarks></remarks>
Public Class ClassTaxiRunningInfoManager
    ''' <summary>
    ''' 转义SQL字符串中的单引号
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function EscapeSql(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' 获取记录，用于网约的
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="tid"></param>
    ''' <param name="beginDate"></param>
    ''' <param name="endDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListByDateForWangYue(ByVal dbStr As String, ByVal tid As String, _
                                   ByVal beginDate As Date, ByVal endDate As Date) As List(Of ClassTaxiRunningInfo)
        ' Exceptions from opening or querying are logged here and the caller gets Nothing rather
        ' than an exception.
        Try
            ' The Using block disposes the connection even when the Return below leaves it early.
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByDateForWangYue(sqlCon, tid, beginDate, endDate)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_GetListByDateForWangYue")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    '''  获取记录，用于网约的
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="tid"></param>
    ''' <param name="beginDate"></param>
    ''' <param name="endDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListByDateForWangYue(ByVal sqlCon As IDbConnection, ByVal tid As String, _
                        ByVal beginDate As Date, ByVal endDate As Date) As List(Of ClassTaxiRunningInfo)
        Try
            ' One entry per calendar month in the range, so a range from 20 March to 5 April
            ' yields two months and two table queries.
            Dim listMonths As New List(Of DateInMonth)
            ModuleDate.GetMonthStr(beginDate, endDate, listMonths, EnumTableStoreType.月表)
            Dim listInfos As New List(Of ClassTaxiRunningInfo)
            For Each month As DateInMonth In listMonths
                Dim tableName As String = GetTableName(month.StartDate, EnumTableName.Run, EnumTableStoreType.月表)
                ' The trip table is joined twice to taxiCallUserinfo: the alias taxiCallUserinfo_1
                ' matches vehicleNo to vno and supplies the driver name, the plain name matches
                ' zhiGeZheng to phone and supplies the passenger. Because both are inner joins, a
                ' trip with no matching row on either side is left out. The date filter uses the
                ' caller's full range rather than the month bounds.
                Dim cmdTxt As String = "SELECT distinct taxiCallUserinfo_1.userName AS driverName, taxiCallUserinfo.userName AS passengerName, taxiCallUserinfo.phone AS passengerPhone, " & tableName & ".*  FROM " & tableName & " INNER JOIN " & _
 " taxiCallUserinfo AS taxiCallUserinfo_1 ON " & tableName & ".vehicleNo = taxiCallUserinfo_1.vno INNER JOIN " & _
 " taxiCallUserinfo ON  " & tableName & ".zhiGeZheng = taxiCallUserinfo.phone " & _
  " WHERE     ( " & tableName & ".beginDate >= '" & beginDate & _
  "') AND ( " & tableName & ".beginDate <= '" & endDate & _
  "') AND ( " & tableName & ".terminalID = '" & EscapeSql(tid) & "')" & _
 " ORDER BY  " & tableName & ".vehicleNo,  " & tableName & ".beginDate"
                Using reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdTxt, "ClassTaxiRunningInfoManager_GetListByDateForWangYue")
                    Do While reader.Read
                        ' GetClassFromReader returns Nothing when a column is missing or cannot be
                        ' converted, and such rows are skipped rather than failing the whole list.
                        Dim t As ClassTaxiRunningInfo = GetClassFromReader(reader)

                        If t IsNot Nothing Then
                            ' The joined names and phone are copied after the general mapping. The
                            ' aliased columns come before the table's own columns in the select
                            ' list.
                            t.driverName = reader.Item("driverName")
                            t.passengerPhone = reader.Item("passengerPhone")
                            t.passengerName = reader.Item("passengerName")
                            listInfos.Add(t)
                        End If
                    Loop
                End Using
            Next
            ' Rows are gathered month by month, so the list is ordered within each month's block
            ' and the blocks follow month order. An exception in any month discards everything
            ' gathered and yields Nothing.
            Return listInfos
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_GetListByDateForWangYue")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection for the lookup by passenger phone and call ID, and returns Nothing
    ''' if anything fails.
    ''' </summary>
    Public Function GetListByDatePhoneCallID(ByVal dbStr As String, ByVal callPhone As String, _
                              ByVal beginDate As Date, ByVal endDate As Date, ByVal callID As Int32) As List(Of ClassTaxiRunningInfo)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByDatePhoneCallID(sqlCon, callPhone, beginDate, endDate, callID)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_ GetListByDatePhoneCallID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Collects trips for one passenger phone, optionally narrowed to one call ID. When the begin
    ''' and end dates are equal, only the newest trip is returned.
    ''' </summary>
    Public Function GetListByDatePhoneCallID(ByVal sqlCon As IDbConnection, ByVal callPhone As String, _
                      ByVal beginDate As Date, ByVal endDate As Date, ByVal callID As Int32) As List(Of ClassTaxiRunningInfo)
        Try

            Dim listMonths As New List(Of DateInMonth)
            ModuleDate.GetMonthStr(beginDate, endDate, listMonths, EnumTableStoreType.月表)
            Dim listInfos As New List(Of ClassTaxiRunningInfo)
            For Each month As DateInMonth In listMonths
                Dim tableName As String = GetTableName(month.StartDate, EnumTableName.Run, EnumTableStoreType.月表)
                Dim cmdtxt As String = "select * from " & tableName
                Dim listCmds As New List(Of String)
                ' The date filter is added only when the range has length; with equal dates every
                ' trip for the phone in that month's table is read, and the trimming further down
                ' keeps only the newest.
                If beginDate < endDate Then
                    ' Bounds come from the month being queried, not from the caller's dates, so
                    ' each table is searched over its own whole month.
                    listCmds.Add(String.Format(" ((beginDate >= '{0}') AND (beginDate <= '{1}')) ", month.StartDate, month.EndDate))
                End If
                ' -1 means no call ID filter.
                If callID <> -1 Then listCmds.Add(String.Format(" dianZhaoID={0} ", callID))
                listCmds.Add(String.Format(" zhiGeZheng='{0}' ", EscapeSql(callPhone)))
                ' With callID 5 and a range, the conditions join as the date condition, then
                ' dianZhaoID=5, then zhiGeZheng='phone', separated by "and". The phone condition
                ' is always present, so the WHERE clause is never empty.
                cmdtxt = String.Format("{0} where {1} ", cmdtxt, String.Join(" and ", listCmds))

                Using reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdtxt, "ClassTaxiRunningInfoManager_ GetListByDatePhoneCallID")
                    Do While reader.Read
                        Dim t As ClassTaxiRunningInfo = GetClassFromReader(reader)
                        If t Is Nothing = False Then listInfos.Add(t)
                    Loop
                End Using
            Next

            ' Trimming happens only for a zero-length range with more than one hit, so a single
            ' result or a real range is returned in the order it was read.
            If (beginDate = endDate) And (listInfos.Count > 1) Then
                listInfos.Sort(Function(a, b)
                                   Return b.beginDate.CompareTo(a.beginDate)
                               End Function)
                If (listInfos.Count > 0) Then
                    ' The sort puts the newest trip first, so index 0 is the newest. With trips
                    ' at 10:00, 11:00 and 12:00, only the 12:00 trip is returned.
                    listInfos = listInfos.GetRange(0, 1)
                End If
            End If
            Return listInfos
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_ GetListByDatePhoneCallID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取记录
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="tid"></param>
    ''' <param name="beginDate"></param>
    ''' <param name="endDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListByDate(ByVal dbStr As String, ByVal tid As String, _
                                   ByVal beginDate As Date, ByVal endDate As Date) As List(Of ClassTaxiRunningInfo)
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByDate(sqlCon, tid, beginDate, endDate)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_GetListByDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取列表
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="tid"></param>
    ''' <param name="beginDate"></param>
    ''' <param name="endDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListByDate(ByVal sqlCon As IDbConnection, ByVal tid As String, _
                        ByVal beginDate As Date, ByVal endDate As Date) As List(Of ClassTaxiRunningInfo)
        Try
            Dim listMonths As New List(Of DateInMonth)
            ModuleDate.GetMonthStr(beginDate, endDate, listMonths, EnumTableStoreType.月表)
            Dim listInfos As New List(Of ClassTaxiRunningInfo)
            For Each month As DateInMonth In listMonths
                Dim tableName As String = GetTableName(month.StartDate, EnumTableName.Run, EnumTableStoreType.月表)
                ' Both bounds are exclusive and come from the month being queried, so a trip
                ' starting exactly at a month's StartDate or EndDate value is not matched.
                Dim cmdTxt As String = "select * from " & tableName & " where (beginDate > '" & _
                      month.StartDate & "') AND (beginDate < '" & month.EndDate & _
                       "') AND (terminalID = '" & EscapeSql(tid) & "') order by vehicleno asc ,begindate asc"
                Using reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdTxt, "ClassTaxiRunningInfoManager_GetListByDate")
                    Do While reader.Read
                        Dim t As ClassTaxiRunningInfo = GetClassFromReader(reader)
                        If t IsNot Nothing Then listInfos.Add(t)
                    Loop
                End Using
            Next
            Return listInfos
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_GetListByDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection for the rating update; it returns 0 both when nothing matched and
    ''' when an exception occurred.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal dianZhaoID As UInt32, _
                              ByVal zhiGeZheng As String, ByVal beginDate As Date, _
                              ByVal endDate As Date, ByVal yingYunZheng As String, _
                              ByVal yingYunID As Integer, ByVal pingJia As EnumPingJiaQi) As Integer
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, dianZhaoID, zhiGeZheng, beginDate, endDate, yingYunZheng, yingYunID, pingJia)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_ Update")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Sets the rating of trips matching phone, call ID, operating certificate and operating ID
    ''' inside the date range, and returns the affected row count from SqlExecuteNonQuery.
    ''' </summary>
    Public Function Update(ByVal sqlCon As IDbConnection, ByVal dianZhaoID As UInt32, _
                          ByVal zhiGeZheng As String, ByVal beginDate As Date, _
                          ByVal endDate As Date, ByVal yingYunZheng As String, _
                           ByVal yingYunID As Integer, ByVal pingJia As EnumPingJiaQi) As Integer
        Try
            ' The table comes from beginDate alone, so a range reaching into the next month only
            ' updates rows in the begin month's table.
            Dim tableName As String = NetLibrary.ModulePublicFunction.GetTableName(beginDate, EnumTableName.Run, EnumTableStoreType.月表)
            ' Concatenating the enum writes its numeric value into the SQL, not its name.
            Dim cmdTxt As String = "update " & tableName & " set pingjia=" & pingJia & _
                " where (beginDate >= '" & beginDate & "') AND (beginDate <= '" & endDate & "') AND (zhiGeZheng = '" _
                & EscapeSql(zhiGeZheng) & "') and dianZhaoID=" & dianZhaoID & " and yingYunZheng='" & EscapeSql(yingYunZheng) & "' and yingYunID=" & yingYunID
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_ Update")

        End Try
        Return 0
    End Function


    ''' <summary>
    ''' Opens its own connection for the payment update. -1 means an exception was raised while
    ''' connecting; cmdTxt carries back the SQL text produced by the inner overload.
    ''' </summary>
    Public Function UpdatePayPayResult(ByVal dbStr As String, ByVal dianZhaoID As Int32, _
                              ByVal zhiGeZheng As String, ByVal beginDate As Date, _
                              ByVal endDate As Date, ByVal yingYunZheng As String, _
                              ByVal yingYunID As Integer, ByVal payResult As EnumTaxiPayResult, ByVal payDate As Date, _
                              ByVal payFee As Decimal, ByVal payMode As EnumTaxiPayMode, ByRef cmdTxt As String) As Integer
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return UpdatePayPayResult(sqlCon, dianZhaoID, zhiGeZheng, beginDate, endDate, yingYunZheng, yingYunID, _
                                          payResult, payDate, payFee, payMode, cmdTxt)
            End Using
        Catch ex As Exception
            WriteException(ex, , "UpdatePayPayResult" & ex.StackTrace)
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Writes the payment result, time, fee and mode to matching trips. The generated SQL is logged
    ''' and handed back through cmdTxt before it runs.
    ''' </summary>
    Public Function UpdatePayPayResult(ByVal sqlCon As IDbConnection, ByVal dianZhaoID As Int32, _
                          ByVal zhiGeZheng As String, ByVal beginDate As Date, _
                          ByVal endDate As Date, ByVal yingYunZheng As String, _
                           ByVal yingYunID As Integer, ByVal payResult As EnumTaxiPayResult, ByVal payDate As Date, _
                              ByVal payFee As Decimal, ByVal payMode As EnumTaxiPayMode, ByRef cmdTxt As String) As Integer
        Try
            Dim tableName As String = NetLibrary.ModulePublicFunction.GetTableName(beginDate, EnumTableName.Run, EnumTableStoreType.月表)
            ' The enums are converted to Int32 first because String.Format would otherwise write
            ' their names instead of their numbers.
            Dim intPayResult As Int32 = payResult
            Dim intPayMode As Int32 = payMode
            ' The placeholders are not in argument order: payFee is {9} and the pay mode is {10},
            ' matching their positions in the argument list below.
            cmdTxt = String.Format("update {0} set payResult={1},payDate='{2}',payFee={9},tradeType={10} where (beginDate>='{3}' and beginDate<='{4}') and " _
                                      & "zhiGeZheng='{5}' and dianZhaoID={6} and yingYunZheng='{7}' and yingYunID={8}", _
                                       tableName, intPayResult, payDate, beginDate, endDate, EscapeSql(zhiGeZheng), dianZhaoID, _
                                       EscapeSql(yingYunZheng), yingYunID, payFee, intPayMode)

            ' Logged before execution, so the text is recorded even when the command then fails.
            CommonDll.ClassMyLog.WriteEntry(cmdTxt)
            Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, cmdTxt)
        Catch ex As Exception
            WriteException(ex, , "UpdatePayPayResult" & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' 获取记录
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="dianZhaoID"></param>
    ''' <param name="yingYunID"></param>
    ''' <param name="zhiGeZheng"></param>
    ''' <param name="startDate"></param>
    ''' <param name="endDate"></param>
    ''' <returns></returns> 
    ''' <remarks></remarks>
    Public Function GetClass(ByVal dbStr As String, ByVal dianZhaoID As UInt32, _
                            ByVal yingYunID As UInt32, ByVal zhiGeZheng As String, _
                            ByVal startDate As Date, ByVal endDate As Date) As ClassTaxiRunningInfo
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClass(sqlCon, dianZhaoID, yingYunID, zhiGeZheng, startDate, endDate)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_ GetClass")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取记录
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="dianZhaoID"></param>
    ''' <param name="yingYunID"></param>
    ''' <param name="zhiGeZheng"></param>
    ''' <param name="startDate"></param>
    ''' <param name="endDate"></param>
    ''' <returns></returns> 
    ''' <remarks></remarks>
    Public Function GetClass(ByVal sqlCon As IDbConnection, ByVal dianZhaoID As UInt32, _
                            ByVal yingYunID As UInt32, ByVal zhiGeZheng As String, _
                            ByVal startDate As Date, ByVal endDate As Date) As ClassTaxiRunningInfo
        Dim t As ClassTaxiRunningInfo
        Try
            '分割月份
            Dim dateMonthLst As List(Of DateInMonth) = New List(Of DateInMonth)
            ModuleDate.GetMonthStr(startDate, endDate, dateMonthLst, EnumTableStoreType.月表)
            For Each dateMonth As DateInMonth In dateMonthLst

                Dim tableName As String = GetTableName(dateMonth.StartDate, EnumTableName.Run, ModuleEnum.EnumTableStoreType.月表)

                ' Each table is searched over its whole month, [StartDate, EndDate] inclusive,
                ' rather than over the caller's exact dates.
                Dim cmdTxt As String = "select * from " & tableName & " where (beginDate >= '" & dateMonth.StartDate & "') AND (beginDate <= '" & _
                         dateMonth.EndDate & "') AND (zhiGeZheng = '" & EscapeSql(zhiGeZheng) & "') and dianZhaoID=" & dianZhaoID & _
                          " and yingYunID=" & yingYunID
                Using reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdTxt, "ClassTaxiRunningInfoManager_ GetClass")
                    Do While reader.Read
                        ' Returning inside the loops still disposes the reader through the Using
                        ' block; there is no ORDER BY, so which matching row comes first is up to
                        ' the database.
                        t = GetClassFromReader(reader)
                        Return t
                    Loop
                End Using
            Next
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_ GetClass")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取记录
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="dianZhaoID"></param>
    ''' <param name="zhiGeZheng"></param>
    ''' <param name="beginDate"></param>
    ''' <param name="endDate"></param>
    ''' <param name="yingYunZheng"></param>
    ''' <param name="yingYunID"></param>
    ''' <returns></returns> 
    ''' <remarks></remarks>
    Public Function GetClass(ByVal dbStr As String, ByVal dianZhaoID As UInt32, _
                             ByVal zhiGeZheng As String, _
                            ByVal beginDate As Date, _
                            ByVal endDate As Date, _
                            ByVal yingYunZheng As String, _
                            ByVal yingYunID As Integer) As ClassTaxiRunningInfo
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetClass(sqlCon, dianZhaoID, zhiGeZheng, beginDate, endDate, yingYunZheng, yingYunID)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_ GetClass1")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 获取信息结构，同一个车组号码
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="dianZhaoID"></param>
    ''' <param name="zhiGeZheng"></param>
    ''' <param name="beginDate"></param>
    ''' <param name="endDate"></param>
    ''' <param name="yingYunZheng"></param>
    ''' <param name="yingYunID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClass(ByVal sqlCon As IDbConnection, ByVal dianZhaoID As UInt32, _
                             ByVal zhiGeZheng As String, _
                            ByVal beginDate As Date, _
                            ByVal endDate As Date, _
                            ByVal yingYunZheng As String, _
                            ByVal yingYunID As Integer) As ClassTaxiRunningInfo
        Try
            Dim t As ClassTaxiRunningInfo
            ' Only the begin date's month table is read, so the range is effectively limited to
            ' that month.
            Dim tableName As String = NetLibrary.ModulePublicFunction.GetTableName(beginDate, EnumTableName.Run, EnumTableStoreType.月表)
            Dim cmdTxt As String = "select * from " & tableName & " where (beginDate >= '" & beginDate & "') AND (beginDate <= '" & _
                     endDate & "') AND (zhiGeZheng = '" & EscapeSql(zhiGeZheng) & "') and dianZhaoID=" & dianZhaoID & _
                      " and yingYunZheng='" & EscapeSql(yingYunZheng) & "' and yingYunID=" & yingYunID
            Using reader As IDataReader = ModuleSql.SqlGetReader(sqlCon, cmdTxt, "ClassTaxiRunningInfoManager_ GetClass1")
                Do While reader.Read
                    ' The first matching row is returned and any further rows are ignored; Nothing
                    ' means no match or an error.
                    t = GetClassFromReader(reader)
                    Return t
                Loop
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_ GetClass1")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 从reader获取类
    ''' </summary>
    ''' <param name="r"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClassFromReader(ByVal r As IDataReader) As ClassTaxiRunningInfo
        Try
            Dim t As ClassTaxiRunningInfo
            t = New ClassTaxiRunningInfo
            t.beginDate = r.Item("beginDate")
            t.countDistance = r.Item("countDistance")
            t.createDate = r.Item("createDate")
            t.currentCarNumber = r.Item("currentCarNumber")
            t.dianZhaoID = r.Item("dianZhaoID")
            t.endDate = r.Item("endDate")
            t.endLat = r.Item("endLat")
            t.endLng = r.Item("endLng")
            t.extendFei = r.Item("extendFei")
            t.loadOffDistance = r.Item("loadOffDistance")
            t.pingJia = r.Item("pingJia")
            t.pingJiaID = r.Item("pingJiaID")
            t.sn = r.Item("sn")
            t.startLat = r.Item("startLat")
            t.startLng = r.Item("startLng")
            t.terminalID = r.Item("terminalID")
            t.tradeFei = r.Item("tradeFei")
            t.tradeType = r.Item("tradeType")
            t.vehicleNo = r.Item("vehicleNo")
            t.weiTimeSecond = r.Item("weiTimeSecond")
            t.yingYunID = r.Item("yingYunID")
            t.yingYunZheng = r.Item("yingYunZheng")
            t.zhiGeZheng = r.Item("zhiGeZheng")
            t.endAddr = r.Item("endAddr")
            t.payResult = r.Item("payResult")
            t.driverName = r.Item("driverName")
            t.passengerName = r.Item("passengerName")
            t.passengerPhone = r.Item("passengerPhone")
            t.startAddr = r.Item("startAddr")
            t.payDate = r.Item("payDate")
            t.payFee = r.Item("payFee")

            Return t
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection, inserts one trip and returns the count from the inner overload.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiRunningInfo) As Integer
        Try
            Using sqlCon As IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_Insert")
        End Try

    End Function

    ''' <summary>
    ''' 插入，超时时间过期的
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiRunningInfo) As Integer
        ' Inserts one trip into the table for the current month, chosen by Now rather than the
        ' trip's beginDate, so a trip recorded after a month change goes into the new month's
        ' table.
        Try
            With t
                Dim tableName As String = NetLibrary.ModulePublicFunction.GetTableName(Now, EnumTableName.Run, EnumTableStoreType.月表)
                ' Copying the enums into integers makes the concatenation below write their
                ' numeric values.
                Dim intPayResult As Int32 = .payResult
                Dim intTradeType = .tradeType
                ' sn is not in the column list, so it is not written from the object. Text fields
                ' are quoted and escaped, numeric fields are written unquoted, and dates are
                ' quoted in their default string form.
                Dim strCmdTxt As String = "INSERT INTO " & tableName & " (terminalID, startLng, startLat," & _
                   " endLng, endLat, yingYunID, pingJiaID, pingJia, dianZhaoID," & _
                 " vehicleNo, yingYunZheng, zhiGeZheng, beginDate, endDate, " & _
                 " countDistance, loadOffDistance, extendFei, weiTimeSecond, tradeFei, currentCarNumber, tradeType, createDate,endAddr ,payResult ,driverName ,passengerName , passengerPhone ,startAddr ,payDate , payFee) " & _
                  "VALUES ('" & EscapeSql(.terminalID) & "'," & .startLng & "," & .startLat & _
                  "," & .endLng & "," & .endLat & _
                  "," & .yingYunID & "," & .pingJiaID & "," & .pingJia & "," & .dianZhaoID & "," & _
                  "'" & EscapeSql(.vehicleNo) & "','" & EscapeSql(.yingYunZheng) & "','" & EscapeSql(.zhiGeZheng) & _
                  "','" & .beginDate & "','" & .endDate & "'," & _
                  .countDistance & "," & .loadOffDistance & _
                  "," & .extendFei & "," & .weiTimeSecond & "," & .tradeFei & _
                  "," & .currentCarNumber & "," & intTradeType & _
                  ",'" & .createDate & "','" & EscapeSql(.endAddr) & "'," & intPayResult & ",'" & EscapeSql(.driverName) & _
                  "','" & EscapeSql(.passengerName) & "','" & EscapeSql(.passengerPhone) & "','" & EscapeSql(.startAddr) & _
                  "','" & .payDate & "'," & .payFee & ")"
                ' Returns the row count reported by SqlExecuteNonQuery, normally 1 for a
                ' successful insert.
                Return NetLibrary.ModuleSql.SqlExecuteNonQuery(sqlCon, strCmdTxt)
            End With
        Catch ex As Exception
            WriteException(ex, , "ClassTaxiRunningInfoManager_Insert")
        End Try
    End Function

End Class
