' Reads, counts and writes taxi driver acknowledgement records kept in TaxiDriverAckInfo, in its
' TaxiDriverAckInfoTmp staging table, and in the call and fee tables joined to them. Nearly every
' public operation comes as a pair. The overload taking a connection string opens a connection,
' passes it to the overload taking an IDbConnection, and disposes it when that call returns, so a
' caller that already holds an open connection can run several operations on it. Query overloads
' build SQL text and turn each row into a ClassTaxiDriverAckInfo through GetFromReader; some then
' fill extra fee and address fields, or group the list in memory into per-period or per-vehicle
' reports. Failures are logged through ClassMyLog and returned as Nothing for queries or -1 for
' writes, instead of being thrown.
Imports NetLibrary
Imports System.Data.SqlClient
Imports CommonDll
Imports WindowsControlLibrary.Voice

''' <summary>
''' The class has no fields, so an instance keeps no state between calls and any instance can serve
''' any caller. Every string value passes through SqlText before it is placed inside a quoted SQL
''' literal.
''' </summary>
Public Class ClassTaxiDriverAckInfoManager
    ''' <summary>
    ''' 获得呼叫车机的司机应答信息
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="callPhone"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAckInfoLastestByCallPhone(ByVal dbStr As String, ByVal callPhone As String) As ClassTaxiDriverAckInfo
        Try
            ' Each inner overload catches its own errors, so this Catch mainly sees failures to
            ' create or open the connection. The Using block closes the connection even on the
            ' early Return.
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                ' The inner result is passed straight through, including Nothing when no row
                ' matches.
                Return GetAckInfoLastestByCallPhone(sqlCon, callPhone)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetAckInfoLastestByCallPhone")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获得呼叫车机的司机应答信息
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="callPhone"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAckInfoLastestByCallPhone(ByVal sqlCon As IDbConnection, ByVal callPhone As String) As ClassTaxiDriverAckInfo
        Try
            ' TOP 1 with ORDER BY createDate DESC picks the newest acknowledgement for this phone.
            ' If two rows share the newest createDate, the server decides which one comes back.
            Dim strGet As String = "SELECT     top 1 * FROM         TaxiDriverAckInfo where callPhoneNum='" + SqlText(callPhone) + "' order by createDate desc"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strGet, "GetAckInfoLastestByCallPhone")
                ' The loop body runs at most once: the first row returns at once. With no rows the
                ' loop is skipped and execution falls through to Return Nothing, which is the same
                ' value the Catch path gives.
                While r.Read
                    Return GetFromReader(r, False)
                End While
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetAckInfoLastestByCallPhone")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获得呼叫车机号的司机应答信息
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="callPhone"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAckInfoByCallIDCallPhone(ByVal dbStr As String, ByVal callID As Integer, ByVal callPhone As String) As List(Of ClassTaxiDriverAckInfo)
        Try
            ' The connection opened here serves only this one call and is closed when the Using
            ' block is left.
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAckInfoByCallIDCallPhone(sqlCon, callID, callPhone)
            End Using
            

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetAckInfoByCallIDCallPhone")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获得呼叫车机号的司机应答信息
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="callPhone"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAckInfoByCallIDCallPhone(ByVal sqlCon As IDbConnection, ByVal callID As Integer, ByVal callPhone As String) As List(Of ClassTaxiDriverAckInfo)
        Try
            ' callID is matched numerically and the phone exactly. There is no ORDER BY, so the
            ' list comes back in whatever order the server returns.
            Dim strGet As String = "SELECT *  FROM TaxiDriverAckInfo where callID=" & callID & " and callPhoneNum='" + SqlText(callPhone) + "'"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strGet, "GetAckInfoByCallIDCallPhone")
                ' An empty list means no rows matched; Nothing is returned only after an
                ' exception.
                Dim l As New List(Of ClassTaxiDriverAckInfo)
                While r.Read

                    Dim t As ClassTaxiDriverAckInfo = GetFromReader(r, False)
                    ' GetFromReader returns Nothing when a row cannot be mapped, for example when
                    ' a column is missing or a value will not convert. Such rows are left out
                    ' instead of failing the whole read.
                    If Not t Is Nothing Then
                        l.Add(t)
                    End If
                End While
                Return l
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetAckInfoByCallIDCallPhone")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 调度员查看司机的应答信息
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="startTime"></param>
    ''' <param name="endTime"></param>
    ''' <param name="csn"></param>
    ''' <param name="callSrc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAckInfoByCsnDateCallType(ByVal dbStr As String, ByVal startTime As Date, ByVal endTime As Date, ByVal csn As Integer, ByVal callSrc As EnumAccessDeviceType) As List(Of ClassTaxiDriverAckInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAckInfoByCsnDateCallType(sqlCon, startTime, endTime, csn, callSrc)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetAckInfoByCsnDateCallType")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 调度员查看司机的应答信息
    ''' </summary>
    ''' <param name="startTime"></param>
    ''' <param name="endTime"></param>
    ''' <param name="csn"></param>
    ''' <param name="callSrc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAckInfoByCsnDateCallType(ByVal sqlCon As IDbConnection, ByVal startTime As Date, ByVal endTime As Date, ByVal csn As Integer, ByVal callSrc As EnumAccessDeviceType) As List(Of ClassTaxiDriverAckInfo)
        Try
            ' Narrowing to Byte puts the member's numeric value into the SQL; for example, a
            ' member with value 2 produces callsrc=2.
            Dim intCallSrc As Byte = callSrc
            ' The join compares Vehicle.TerminalID with the last twelve characters of ackTid. For
            ' a 15-character ackTid, LEN-11 gives start position 4, and SUBSTRING takes positions
            ' 4 through 15. Only replies from vehicles grouped under center csn are returned. Both
            ' date bounds are inclusive, and the dates become text through VB's default
            ' Date-to-String conversion, so the literal follows the current culture.
            Dim strGet As String = "SELECT     TaxiDriverAckInfo.*  FROM         _Grouping INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  TaxiDriverAckInfo ON Vehicle.TerminalID = SUBSTRING( TaxiDriverAckInfo.ackTid,LEN(TaxiDriverAckInfo.ackTid)-11,12)  where _Grouping.CenterSN=" & csn & " and TaxiDriverAckInfo.createDate>='" & startTime & "' and TaxiDriverAckInfo.createDate<='" & endTime & "' and callsrc=" & intCallSrc & " order by TaxiDriverAckInfo.ackVno,TaxiDriverAckInfo.createDate "
            ' 所有 means no filter on call source, so the query is rebuilt without the callsrc
            ' condition. Any other value keeps the filtered query built above.
            If callSrc = EnumAccessDeviceType.所有 Then
                strGet = "SELECT     TaxiDriverAckInfo.*  FROM         _Grouping INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  TaxiDriverAckInfo ON Vehicle.TerminalID = SUBSTRING( TaxiDriverAckInfo.ackTid,LEN(TaxiDriverAckInfo.ackTid)-11,12)  where _Grouping.CenterSN=" & csn & " and TaxiDriverAckInfo.createDate>='" & startTime & "' and TaxiDriverAckInfo.createDate<='" & endTime & "'  order by TaxiDriverAckInfo.ackVno,TaxiDriverAckInfo.createDate "
            End If
            ' Rows are ordered by vehicle number and then by time, so each vehicle's replies sit
            ' together in time order.
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strGet, "GetAckInfoByCsnDateCallType")
                Dim l As New List(Of ClassTaxiDriverAckInfo)
                While r.Read

                    Dim t As ClassTaxiDriverAckInfo = GetFromReader(r, False)
                    If Not t Is Nothing Then
                        l.Add(t)
                    End If
                End While
                Return l
            End Using


        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetAckInfoByCsnDateCallType")
        End Try
        Return Nothing
    End Function
    Public Function GetAckInfoCountByCsnDateCallTypeHour(ByVal dbStr As String, ByVal startTime As Date, ByVal endTime As Date, ByVal csn As Integer, tag As Object) As List(Of ClassTaxiCallCountReportTotal)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAckInfoCountByCsnDateCallTypeHour(sqlCon, startTime, endTime, csn, tag)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetAckInfoCountByCsnDateCallTypeHour")
        End Try
        Return Nothing
    End Function
    Public Function GetAckInfoCountByCsnDateCallTypeHour(ByVal sqlCon As IDbConnection, ByVal startTime As Date, ByVal endTime As Date, ByVal csn As Integer, tag As Object) As List(Of ClassTaxiCallCountReportTotal)
        Try
            ' This query does not filter on call source: every source is loaded, and the rows are
            ' split by source in memory further down. The IN list of centers is appended below.
            Dim strGet As String = "SELECT distinct     TaxiDriverAckInfo.*  FROM         _Grouping INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  TaxiDriverAckInfo ON Vehicle.TerminalID = SUBSTRING( TaxiDriverAckInfo.ackTid,LEN(TaxiDriverAckInfo.ackTid)-11,12)  where  TaxiDriverAckInfo.createDate>='" & startTime & "' and TaxiDriverAckInfo.createDate<='" & endTime & "'  and _Grouping.CenterSN in "
            Dim dm As New ClassUserInfoManager
            ' The centers come from ClassUserInfoManager over the same connection. The report
            ' therefore covers every center that this lookup returns for csn, not only csn itself.
            Dim l_userInfo As List(Of ClassUserInfo) = dm.GetAllUserinfoListInCentersn(sqlCon, csn, False)
            Dim centerSNList As String = ""
            For Each uInfo As ClassUserInfo In l_userInfo
                ' Builds the list with a trailing comma: centers 3 and 7 give "3,7,", which Left
                ' then trims to "3,7".
                centerSNList += uInfo.CenterSN & ","

            Next
            If centerSNList.Length > 0 Then
                centerSNList = Microsoft.VisualBasic.Left(centerSNList, centerSNList.Length - 1)
            Else
                ' With no centers the clause becomes IN (NULL), which matches no row in SQL. The
                ' statement still parses, returns nothing, and every bucket below gets zero
                ' counts.
                centerSNList = "NULL"
            End If
            strGet = strGet & "(" & centerSNList & ")"
            Dim l_d As New List(Of DateInMonth)
            ' SplitDateByHour fills l_d with the time buckets, each with a StartDate and an
            ' EndDate. Every branch of the loop below adds exactly one entry, so the result has
            ' one entry per bucket, in the order of l_d.
            SplitDateByHour(startTime, endTime, l_d)
            '以上是要查询的范围，主要用于查询下面代码
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strGet, "GetAckInfoCountByCsnDateCallTypeHour")
                ' All matching rows are read into memory once. Each bucket is then counted from
                ' this list, not by a separate database query.
                Dim l As New List(Of ClassTaxiDriverAckInfo)
                While r.Read

                    Dim t As ClassTaxiDriverAckInfo = GetFromReader(r, False)
                    If Not t Is Nothing Then
                        l.Add(t)
                    End If
                End While
                '以上包括全部数据
                Dim l_totalReport As New List(Of ClassTaxiCallCountReportTotal)

                ' Storing the values of Enum.GetValues in a Byte array depends on
                ' EnumAccessDeviceType having Byte as its underlying type. If it does not, the
                ' conversion throws and the Catch returns Nothing.
                Dim callSrcTypes As Byte() = System.Enum.GetValues(GetType(EnumAccessDeviceType))
                For Each d As DateInMonth In l_d
                    Dim t As New ClassTaxiCallCountReportTotal
                    ' Any record read sends every bucket through the counting branch, including
                    ' buckets that turn out to hold no records.
                    If l.Count > 0 Then
                        ' Both bucket bounds are inclusive. If one bucket's EndDate equals the
                        ' next bucket's StartDate, a record stamped at exactly that instant is
                        ' counted in both.
                        Dim l_daytotal As List(Of ClassTaxiDriverAckInfo) = l.Select(Function(tai As ClassTaxiDriverAckInfo) tai).Where(Function(tai As ClassTaxiDriverAckInfo) tai.createDate >= d.StartDate And tai.createDate <= d.EndDate).ToList
                        If Not l_daytotal Is Nothing Then
                            Dim l_report As New List(Of ClassTaxiCallCountReport)
                            ' One detail entry is made for every enum value, 所有 included. The 所有
                            ' entry counts only records whose stored callSrc equals that value;
                            ' the count of all sources goes in totalReport.
                            For Each callSrc As EnumAccessDeviceType In callSrcTypes
                                Dim l_data As List(Of ClassTaxiDriverAckInfo) = l_daytotal.Select(Function(tai As ClassTaxiDriverAckInfo) tai).Where(Function(tai As ClassTaxiDriverAckInfo) tai.callSrc = callSrc).ToList
                                Dim cr As New ClassTaxiCallCountReport
                                cr.callCount = l_data.Count
                                cr.callSrc = callSrc
                                l_report.Add(cr)
                            Next
                            t.callDate = d.StartDate
                            t.details = l_report
                            ' totalReport counts every record in the bucket whatever its source.
                            ' For example, 3 records of one source and 2 of another give 5 here,
                            ' beside 3 and 2 in details.
                            t.totalReport = New ClassTaxiCallCountReport With {.callCount = l_daytotal.Count,
                                .callSrc = EnumAccessDeviceType.所有
                        }

                            t.tag = tag
                            l_totalReport.Add(t)
                        Else
                            ' Builds the same shape as the populated case with every count set to
                            ' zero, so consumers still find one details entry per source.
                            With t
                                .callDate = d.StartDate
                                Dim report As New List(Of ClassTaxiCallCountReport)
                                For Each callsrc As EnumAccessDeviceType In callSrcTypes
                                    Dim r_c As New ClassTaxiCallCountReport
                                    r_c.callCount = 0
                                    r_c.callSrc = callsrc
                                    report.Add(r_c)
                                Next
                                .details = report
                                .totalReport = New ClassTaxiCallCountReport With {.callCount = 0,
                                    .callSrc = EnumAccessDeviceType.所有
                        }

                                .tag = tag
                            End With
                            l_totalReport.Add(t)
                        End If
                    Else
                        ' When nothing at all was read, each bucket still gets a zero-filled
                        ' entry. The length of the output depends only on the buckets, not on the
                        ' data.
                        With t
                            .callDate = d.StartDate
                            Dim report As New List(Of ClassTaxiCallCountReport)
                            For Each callsrc As EnumAccessDeviceType In callSrcTypes
                                Dim r_c As New ClassTaxiCallCountReport
                                r_c.callCount = 0
                                r_c.callSrc = callsrc
                                report.Add(r_c)
                            Next
                            .details = report
                            .tag = tag
                            .totalReport = New ClassTaxiCallCountReport With {.callCount = 0,
                                .callSrc = EnumAccessDeviceType.所有
                        }

                        End With
                        l_totalReport.Add(t)
                    End If
                Next
                ' The caller's tag object is attached unchanged to every bucket entry.
                Return l_totalReport
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetAckInfoCountByCsnDateCallTypeHour")
        End Try
        Return Nothing
    End Function
    Public Function GetAckInfoCountByCsnDateCallType(ByVal dbStr As String, ByVal startTime As Date, ByVal endTime As Date, ByVal csn As Integer, tag As Object) As List(Of ClassTaxiCallCountReportTotal)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetAckInfoCountByCsnDateCallType(sqlCon, startTime, endTime, csn, tag)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetAckInfoCountByCsnDateCallType")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Follows the same steps as GetAckInfoCountByCsnDateCallTypeHour; only the way the range is
    ''' split into buckets differs.
    ''' </summary>
    Public Function GetAckInfoCountByCsnDateCallType(ByVal sqlCon As IDbConnection, ByVal startTime As Date, ByVal endTime As Date, ByVal csn As Integer, tag As Object) As List(Of ClassTaxiCallCountReportTotal)
        Try
            ' DISTINCT drops rows that differ in nothing. Without it, a reply joined through
            ' several _Grouping rows would be read once per row and counted more than once. The
            ' hourly query uses DISTINCT too.
            Dim strGet As String = "SELECT distinct     TaxiDriverAckInfo.*  FROM         _Grouping INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  TaxiDriverAckInfo ON Vehicle.TerminalID = SUBSTRING( TaxiDriverAckInfo.ackTid,LEN(TaxiDriverAckInfo.ackTid)-11,12)  where  TaxiDriverAckInfo.createDate>='" & startTime & "' and TaxiDriverAckInfo.createDate<='" & endTime & "'  and _Grouping.CenterSN in "
            ' The center list is built as in the hourly report: for example, no centers gives IN
            ' (NULL) and so zero counts everywhere.
            Dim dm As New ClassUserInfoManager
            Dim l_userInfo As List(Of ClassUserInfo) = dm.GetAllUserinfoListInCentersn(sqlCon, csn, False)
            Dim centerSNList As String = ""
            For Each uInfo As ClassUserInfo In l_userInfo
                centerSNList += uInfo.CenterSN & ","

            Next
            If centerSNList.Length > 0 Then
                centerSNList = Microsoft.VisualBasic.Left(centerSNList, centerSNList.Length - 1)
            Else
                centerSNList = "NULL"
            End If
            strGet = strGet & "(" & centerSNList & ")"
            Dim l_d As New List(Of DateInMonth)
            ' SplitDateByDay provides the buckets here. Each entry's callDate is the StartDate of
            ' its bucket.
            SplitDateByDay(startTime, endTime, l_d)
            '以上是要查询的范围，主要用于查询下面代码
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, strGet, "GetAckInfoCountByCsnDateCallType")
                Dim l As New List(Of ClassTaxiDriverAckInfo)
                While r.Read

                    Dim t As ClassTaxiDriverAckInfo = GetFromReader(r, False)
                    If Not t Is Nothing Then
                        l.Add(t)
                    End If
                End While
                '以上包括全部数据
                Dim l_totalReport As New List(Of ClassTaxiCallCountReportTotal)

                ' As in the hourly report, the cast to Byte() depends on the enum's underlying
                ' type being Byte.
                Dim callSrcTypes As Byte() = System.Enum.GetValues(GetType(EnumAccessDeviceType))
                For Each d As DateInMonth In l_d
                    Dim t As New ClassTaxiCallCountReportTotal
                    If l.Count > 0 Then
                        ' Bounds are inclusive at both ends, as in the hourly version.
                        Dim l_daytotal As List(Of ClassTaxiDriverAckInfo) = l.Select(Function(tai As ClassTaxiDriverAckInfo) tai).Where(Function(tai As ClassTaxiDriverAckInfo) tai.createDate >= d.StartDate And tai.createDate <= d.EndDate).ToList
                        If Not l_daytotal Is Nothing Then
                            Dim l_report As New List(Of ClassTaxiCallCountReport)
                            For Each callSrc As EnumAccessDeviceType In callSrcTypes
                                Dim l_data As List(Of ClassTaxiDriverAckInfo) = l_daytotal.Select(Function(tai As ClassTaxiDriverAckInfo) tai).Where(Function(tai As ClassTaxiDriverAckInfo) tai.callSrc = callSrc).ToList
                                Dim cr As New ClassTaxiCallCountReport
                                cr.callCount = l_data.Count
                                cr.callSrc = callSrc
                                l_report.Add(cr)
                            Next
                            t.callDate = d.StartDate
                            t.details = l_report
                            ' For example, 4 records of one source and none of the others give
                            ' details of 4 and several zeros, and a total of 4.
                            t.totalReport = New ClassTaxiCallCountReport With {.callCount = l_daytotal.Count,
                                .callSrc = EnumAccessDeviceType.所有
                        }

                            t.tag = tag
                            l_totalReport.Add(t)
                        Else
                            With t
                                .callDate = d.StartDate
                                Dim report As New List(Of ClassTaxiCallCountReport)
                                For Each callsrc As EnumAccessDeviceType In callSrcTypes
                                    Dim r_c As New ClassTaxiCallCountReport
                                    r_c.callCount = 0
                                    r_c.callSrc = callsrc
                                    report.Add(r_c)
                                Next
                                .details = report
                                .totalReport = New ClassTaxiCallCountReport With {.callCount = 0,
                                    .callSrc = EnumAccessDeviceType.所有
                        }

                                .tag = tag
                            End With
                            l_totalReport.Add(t)
                        End If
                    Else
                        ' This is the zero-filled entry for a range in which the query returned no
                        ' rows at all.
                        With t
                            .callDate = d.StartDate
                            Dim report As New List(Of ClassTaxiCallCountReport)
                            For Each callsrc As EnumAccessDeviceType In callSrcTypes
                                Dim r_c As New ClassTaxiCallCountReport
                                r_c.callCount = 0
                                r_c.callSrc = callsrc
                                report.Add(r_c)
                            Next
                            .details = report
                            .tag = tag
                            .totalReport = New ClassTaxiCallCountReport With {.callCount = 0,
                                .callSrc = EnumAccessDeviceType.所有
                        }

                        End With
                        l_totalReport.Add(t)
                    End If
                Next
                ' One entry per day bucket, each carrying the caller's tag.
                Return l_totalReport
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetAckInfoCountByCsnDateCallType")
        End Try
        Return Nothing
    End Function


    Public Function DeleteFromTableTmpByCallID(ByVal dbStr As String, ByVal callID As Integer, ByVal _callPhone As String) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return DeleteFromTableTmpByCallID(sqlCon, callID, _callPhone)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_DeleteFromTableTmpByCallID")
        End Try
        Return -1
    End Function
    Public Function DeleteFromTableTmpByCallID(ByVal sqlCon As IDbConnection, ByVal callID As Integer, ByVal _callPhone As String) As Integer
        Try
            ' The phone is trimmed before it is quoted, so " 123 " deletes rows stored with
            ' callPhoneNum "123". No other query in this class trims its input.
            Dim _strDel = "delete from TaxiDriverAckInfoTmp where callid=" & callID & " and callPhoneNum='" & SqlText(Trim(_callPhone)) & "'"
            ' Passes on the result of ModuleSql.SqlExecuteNonQuery; the Catch path returns -1
            ' instead.
            Return ModuleSql.SqlExecuteNonQuery(sqlCon, _strDel)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_DeleteFromTableTmpByCallID")
        End Try
        Return -1
    End Function
    Public Function GetListFromTmp(ByVal dbStr As String) As List(Of ClassTaxiDriverAckInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListFromTmp(sqlCon)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_GetListFromTmp")
        End Try
        Return Nothing
    End Function
    Public Function GetListFromTmp(ByVal sqlCon As IDbConnection) As List(Of ClassTaxiDriverAckInfo)
        Try
            ' Reads the whole staging table, with no filter and no ordering.
            Dim _strDel = "select * from TaxiDriverAckInfoTmp"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, _strDel, "ClassTaxiDriverAckInfoManager_GetListFromTmp")
                Dim l As New List(Of ClassTaxiDriverAckInfo)
                While r.Read

                    ' Passing True makes GetFromReader also read oprState; the main-table callers
                    ' pass False, so their result sets need no oprState column.
                    Dim t As ClassTaxiDriverAckInfo = GetFromReader(r, True)
                    If Not t Is Nothing Then
                        l.Add(t)
                    End If
                End While
                Return l
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_GetListFromTmp")
        End Try
        Return Nothing
    End Function
    Public Function GetListByAckVnoForVoice(ByVal dbStr As String, ByVal ackVno As String) As List(Of ClassTaxiDriverAckInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByAckVnoForVoice(sqlCon, ackVno)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetListByAckVnoForVoice")
        End Try
        Return Nothing
    End Function

    Public Function GetListByAckVnoForVoice(ByVal sqlCon As IDbConnection, ByVal ackVno As String) As List(Of ClassTaxiDriverAckInfo)
        Try
            ' Each acknowledgement is joined to its voice call by company, phone and callID. It is
            ' joined to its fee record by the same keys plus an exact match of createDate to
            ' oprDate, so an acknowledgement whose fee row has a different timestamp drops out of
            ' the result.
            Dim _strDel = "SELECT     TaxiDriverAckInfo.*,TaxiFeiRecord.fei,   TaxiFeiRecord.passengerPayStatus, TaxiFeiRecord.driverPayStatus, TaxiFeiRecord.ID AS feiDbSn  FROM         TaxiDriverAckInfo INNER JOIN  TaxiVoiceCallMsg ON TaxiDriverAckInfo.companyID = TaxiVoiceCallMsg.companyID AND TaxiDriverAckInfo.callPhoneNum = TaxiVoiceCallMsg.callPhone AND   TaxiDriverAckInfo.callId = TaxiVoiceCallMsg.callID INNER JOIN  TaxiFeiRecord ON TaxiVoiceCallMsg.companyID = TaxiFeiRecord.companyId AND TaxiVoiceCallMsg.callID = TaxiFeiRecord.callID AND   TaxiVoiceCallMsg.callPhone = TaxiFeiRecord.callPhone  and  TaxiDriverAckInfo.createDate = TaxiFeiRecord.oprDate  WHERE     (TaxiDriverAckInfo.ackVno = '" & SqlText(ackVno) & "')"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, _strDel, "ClassTaxiDriverAckInfoManager_ GetListByAckVnoForVoice")
                Dim l As New List(Of ClassTaxiDriverAckInfo)
                While r.Read

                    Dim t As ClassTaxiDriverAckInfo = GetFromReader(r, False)
                    If Not t Is Nothing Then
                        ' This query selects no address columns, so both addresses are set to
                        ' empty strings.
                        t.destAddr = ""
                        t.depAddr = ""
                        ' The fee fields are read from the joined columns. An exception in any row
                        ' ends the method with Nothing, not a partial list.
                        t.driverPayStatus = r("driverPayStatus")
                        t.passengerPayStatus = r("passengerPayStatus")
                        t.fei = r("fei")
                        t.feiDbSn = r("feiDbSn")
                        l.Add(t)
                    End If
                End While
                Return l
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_ GetListByAckVnoForVoice")
        End Try
        Return Nothing
    End Function
    Public Function GetListByAckVnoForApp(ByVal dbStr As String, ByVal ackVno As String) As List(Of ClassTaxiDriverAckInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByAckVnoForApp(sqlCon, ackVno)
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetListByAckVnoForApp")
        End Try
        Return Nothing
    End Function

    Public Function GetListByAckVnoForApp(ByVal sqlCon As IDbConnection, ByVal ackVno As String) As List(Of ClassTaxiDriverAckInfo)
        Try
            ' Addresses come from taxiCallMsg, and the fee row is matched on terminal (TID against
            ' ackTid) rather than on phone. The two DATEDIFF tests count minute boundaries. The
            ' first requires that the call message's minute not come after the acknowledgement's
            ' minute. The second requires that oprDate, which equals createDate through the join,
            ' not come after the call message's minute. Together they keep only pairs in the same
            ' clock minute: ack 10:05:30 with call 10:05:02 passes, while call 10:04:59 fails the
            ' second test.
            Dim _strDel = " SELECT     TaxiDriverAckInfo.*, taxiCallMsg.depAddr,   taxiCallMsg.destAddr, TaxiFeiRecord.fei, TaxiFeiRecord.passengerPayStatus, TaxiFeiRecord.driverPayStatus, TaxiFeiRecord.id as feiDbSn  FROM         TaxiDriverAckInfo INNER JOIN                      taxiCallMsg ON TaxiDriverAckInfo.callId = taxiCallMsg.callID AND TaxiDriverAckInfo.companyID = taxiCallMsg.companyId AND                        TaxiDriverAckInfo.callPhoneNum = taxiCallMsg.callPhone INNER JOIN                       TaxiFeiRecord ON taxiCallMsg.callID = TaxiFeiRecord.callId AND taxiCallMsg.companyId = TaxiFeiRecord.companyId AND                        TaxiDriverAckInfo.ackTid = TaxiFeiRecord.TID  and  TaxiDriverAckInfo.createDate = TaxiFeiRecord.oprDate  WHERE     (TaxiDriverAckInfo.ackVno = '" & SqlText(ackVno) & "') and (DATEDIFF(minute, TaxiDriverAckInfo.createDate,taxiCallMsg.createDate ) <1)   AND (DATEDIFF(minute, taxiCallMsg.createDate,TaxiFeiRecord.oprDate ) <1)"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, _strDel, "ClassTaxiDriverAckInfoManager_ GetListByAckVnoForApp")
                Dim l As New List(Of ClassTaxiDriverAckInfo)
                While r.Read

                    Dim t As ClassTaxiDriverAckInfo = GetFromReader(r, False)
                    If Not t Is Nothing Then
                        ' Unlike the voice query, real departure and destination addresses are
                        ' filled in here from taxiCallMsg.
                        t.destAddr = r("destAddr")
                        t.depAddr = r("depAddr")
                        t.driverPayStatus = r("driverPayStatus")
                        t.passengerPayStatus = r("passengerPayStatus")
                        t.fei = r("fei")
                        t.feiDbSn = r("feiDbSn")
                        l.Add(t)
                    End If
                End While
                Return l
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_ GetListByAckVnoForApp")
        End Try
        Return Nothing
    End Function
    Public Function GetListByAckVnos(ByVal dbStr As String, ByVal vnoList As String, ByVal startTime As Date, ByVal endTime As Date, ByVal payStatus As EnumPayStatus) As List(Of ClassTaxiDriverAckInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByAckVnos(sqlCon, vnoList, startTime, endTime, payStatus)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_GetListByAckVnos")
        End Try
        Return Nothing
    End Function
    Public Function GetListByAckVnos(ByVal sqlCon As IDbConnection, ByVal vnoList As String, ByVal startTime As Date, ByVal endTime As Date, ByVal payStatus As EnumPayStatus) As List(Of ClassTaxiDriverAckInfo)
        Try
            ' ModuleSql.GetSQLStatementsSplitWithComma turns vnoList into the IN list. The fee row
            ' is matched on terminal, company, call, phone and exact time. The same pair of
            ' same-minute DATEDIFF tests as in GetListByAckVnoForApp applies, and both date bounds
            ' are inclusive.
            Dim _strDel = " SELECT     TaxiDriverAckInfo.*, taxiCallMsg.depAddr,                        taxiCallMsg.destAddr, TaxiFeiRecord.fei, TaxiFeiRecord.passengerPayStatus, TaxiFeiRecord.driverPayStatus, TaxiFeiRecord.id as feiDbSn  FROM         TaxiDriverAckInfo INNER JOIN                      taxiCallMsg ON TaxiDriverAckInfo.callId = taxiCallMsg.callID AND TaxiDriverAckInfo.companyID = taxiCallMsg.companyId AND                        TaxiDriverAckInfo.callPhoneNum = taxiCallMsg.callPhone INNER JOIN  TaxiFeiRecord ON TaxiDriverAckInfo.ackTid = TaxiFeiRecord.TID AND TaxiDriverAckInfo.companyID = TaxiFeiRecord.companyId AND   TaxiDriverAckInfo.callId = TaxiFeiRecord.callId And TaxiDriverAckInfo.callPhoneNum = TaxiFeiRecord.callPhone And  TaxiDriverAckInfo.createDate = TaxiFeiRecord.oprDate  WHERE     TaxiDriverAckInfo.ackVno in (" & ModuleSql.GetSQLStatementsSplitWithComma(vnoList) & ") and TaxiDriverAckInfo.createDate>='" & startTime & "' and TaxiDriverAckInfo.createDate<='" & endTime & "' AND (DATEDIFF(minute, TaxiDriverAckInfo.createDate,taxiCallMsg.createDate ) <1)   AND (DATEDIFF(minute, taxiCallMsg.createDate,TaxiFeiRecord.oprDate ) <1)"
            ' 所有状态 leaves pay status unfiltered. Any other status appends its numeric value as a
            ' condition on the driver's pay status, not the passenger's.
            If payStatus <> EnumPayStatus.所有状态 Then
                _strDel += " and TaxiFeiRecord.driverPayStatus=" & payStatus
            End If
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, _strDel, "ClassTaxiDriverAckInfoManager_GetListByAckVnos")
                Dim l As New List(Of ClassTaxiDriverAckInfo)
                While r.Read

                    Dim t As ClassTaxiDriverAckInfo = GetFromReader(r, False)
                    If Not t Is Nothing Then
                        t.destAddr = r("destAddr")
                        t.depAddr = r("depAddr")
                        t.driverPayStatus = r("driverPayStatus")
                        t.passengerPayStatus = r("passengerPayStatus")
                        t.fei = r("fei")
                        t.feiDbSn = r("feiDbSn")
                        l.Add(t)
                    End If
                End While
                Return l
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_GetListByAckVnos")
        End Try
        Return Nothing
    End Function
    Public Function GetReportByVnosPayStatus(ByVal dbStr As String, ByVal vnoListStr As String, ByVal startTime As Date, ByVal endTime As Date, ByVal payStatus As EnumPayStatus) As List(Of ClassTaxiDriverAckInfoReport)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetReportByVnosPayStatus(sqlCon, vnoListStr, startTime, endTime, payStatus)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetReportByVnosPayStatus")
        End Try
        Return Nothing
    End Function
    Public Function GetReportByVnosPayStatus(ByVal sqlCon As IDbConnection, ByVal vnoListStr As String, ByVal startTime As Date, ByVal endTime As Date, ByVal payStatus As EnumPayStatus) As List(Of ClassTaxiDriverAckInfoReport)
        Try
            ' The list is already narrowed by payStatus in SQL. When a single status is requested,
            ' the sub-reports for the other statuses come out empty: asking for 已结款 leaves notPay
            ' with no items and a totalFei of 0.
            Dim l_allInfo As List(Of ClassTaxiDriverAckInfo) = GetListByAckVnos(sqlCon, vnoListStr, startTime, endTime, payStatus)
            Dim report As New List(Of ClassTaxiDriverAckInfoReport)
            ' Entries are split on commas and empty ones are dropped, but they are not trimmed.
            ' "A,,B" yields A and B, while "A, B" yields " B", which matches only an ackVno that
            ' has the leading space.
            Dim l_vno As List(Of String) = vnoListStr.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries).ToList
            ' Every requested vehicle gets a report entry first, so vehicles without records still
            ' appear with only vno set.
            For Each vno As String In l_vno
                Dim rp As New ClassTaxiDriverAckInfoReport
                rp.vno = vno
                report.Add(rp)
            Next
            ' If the load failed, the entries that hold only vno are returned as they are. A
            ' caller cannot tell them apart from vehicles that have no data.
            If l_allInfo Is Nothing Then
                Return report
            End If
            For Each vno As String In l_vno
                ' (0) takes the first entry with this vno. If vnoListStr names a vehicle twice,
                ' the first entry is filled on both passes and the later duplicate keeps only its
                ' vno.
                Dim rpt As ClassTaxiDriverAckInfoReport = report.Select(Function(r As ClassTaxiDriverAckInfoReport) r).Where(Function(r As ClassTaxiDriverAckInfoReport) r.vno = vno).ToList()(0)
                ' A vehicle with no rows gets an empty list here, so its sub-reports below hold
                ' empty lists and zero totals.
                Dim l_ackInfo As List(Of ClassTaxiDriverAckInfo) = l_allInfo.Select(Function(ackInfo As ClassTaxiDriverAckInfo) ackInfo).Where(Function(ackInfo As ClassTaxiDriverAckInfo) ackInfo.ackVno = vno).ToList
                If l_ackInfo Is Nothing Then
                    Continue For
                End If
                ' Each sub-report filters the same per-vehicle list on its own; allStatus is built
                ' from the whole list.
                rpt.notPay = GetAckinfoReportSub(l_ackInfo, EnumPayStatus.未结款)
                rpt.payed = GetAckinfoReportSub(l_ackInfo, EnumPayStatus.已结款)
                rpt.tradeReviewed = GetAckinfoReportSub(l_ackInfo, EnumPayStatus.已审核)
                rpt.tradeReviewing = GetAckinfoReportSub(l_ackInfo, EnumPayStatus.审核中)
                rpt.allStatus = GetAckinfoReportSub(l_ackInfo, EnumPayStatus.所有状态)
            Next
            Return report
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetReportByVnosPayStatus")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Selects one vehicle's records by driverPayStatus and sums their fee. An empty selection
    ''' gives a totalFei of 0, because Sum over no elements returns zero.
    ''' </summary>
    Private Function GetAckinfoReportSub(ByVal ackInfoListByVno As List(Of ClassTaxiDriverAckInfo), ByVal payStatus As EnumPayStatus) As ClassTaxiDriverAckInfoReportSub

        Dim r As New ClassTaxiDriverAckInfoReportSub
        If payStatus = EnumPayStatus.所有状态 Then
            ' For 所有状态 the caller's list object itself is stored, so allStatus holds the same list
            ' as the caller.
            r.ackInfoList = ackInfoListByVno
            r.totalFei = r.ackInfoList.Sum(Function(dackinfo As ClassTaxiDriverAckInfo) dackinfo.fei)
        Else
            ' For example, records with fees 10, 15 and 20, of which only the first two have this
            ' status, give two items and a totalFei of 25.
            r.ackInfoList = ackInfoListByVno.Select(Function(dackinfo As ClassTaxiDriverAckInfo) dackinfo).Where(Function(dackinfo As ClassTaxiDriverAckInfo) dackinfo.driverPayStatus = payStatus).ToList
            r.totalFei = r.ackInfoList.Sum(Function(dackinfo As ClassTaxiDriverAckInfo) dackinfo.fei)
        End If
        Return r
    End Function
    Public Function GetListByTidDate(ByVal dbStr As String, ByVal tid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassTaxiDriverAckInfo)
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return GetListByTidDate(sqlCon, tid, startTime, endTime)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_GetListByTidDate")
        End Try
        Return Nothing
    End Function
    Public Function GetListByTidDate(ByVal sqlCon As IDbConnection, ByVal tid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassTaxiDriverAckInfo)
        Try
            ' Both bounds are exclusive here, unlike the inclusive ranges of the other date
            ' queries. ackTid must match in full, not by its last twelve characters as in the
            ' center queries.
            Dim _strDel = "select * from TaxiDriverAckInfo where ackTid='" & SqlText(tid) & "' and createDate>'" & startTime & "' and createDate<'" & endTime & "'"
            Using r As IDataReader = ModuleSql.SqlGetReader(sqlCon, _strDel, "ClassTaxiDriverAckInfoManager_GetListByTidDate")
                Dim l As New List(Of ClassTaxiDriverAckInfo)
                While r.Read

                    Dim t As ClassTaxiDriverAckInfo = GetFromReader(r, False)
                    If Not t Is Nothing Then
                        l.Add(t)
                    End If
                End While
                Return l
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_GetListByTidDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Each named column must be present in the result set and convert to the field's type. Any
    ''' failure is logged and yields Nothing, which the list readers skip row by row.
    ''' </summary>
    Public Function GetFromReader(ByVal r As IDataReader, ByVal isTmp As Boolean) As ClassTaxiDriverAckInfo
        Try
            Dim t As New ClassTaxiDriverAckInfo
            With t
                .ackDriverPhone = r("ackDriverPhone")
                .ackTid = r("ackTid")
                .ackVno = r("ackVno")
                .callId = r("callId")
                .companyID = r("companyID")
                .createDate = r("createDate")
                .sn = r("sn")
                .callPhoneNum = r("callPhoneNum")
                .callSrc = r("callSrc")
                .ackLng = r("ackLng")
                .ackLat = r("ackLat")
                ' oprState is read only for staging-table rows, when isTmp is True.
                If isTmp Then
                    .oprState = r("oprState")
                End If
            End With
            Return t
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_GetFromReader")
        End Try
        Return Nothing
    End Function

    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiDriverAckInfo) As Integer
        Try
            Using sqlCon As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassTaxiDriverAckInfo) As Integer
        Try
            With t
                ' createDate comes from the local clock at insert time, in the invariant
                ' yyyy-MM-dd HH:mm:ss form. t.createDate is therefore not used, and the stored
                ' time has whole-second precision; sn is not written. The exact
                ' createDate-to-oprDate joins in the fee queries compare against this stored
                ' value.
                Dim strInsert As String = "INSERT INTO TaxiDriverAckInfo (ackTid, ackVno, ackDriverPhone, callId, companyID, createDate, callPhoneNum, callSrc, ackLng, ackLat)" & _
                                  "VALUES ('" & SqlText(.ackTid) & "','" & SqlText(.ackVno) & "','" & SqlText(.ackDriverPhone) & "'," & .callId & ",'" & SqlText(.companyID) & "','" & Now().ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "', '" & SqlText(.callPhoneNum) & "'," & .callSrc & "," & .ackLng & "," & .ackLat & ")"
                ' Returns the result of ModuleSql.SqlExecuteNonQuery; the Catch path returns -1
                ' instead.
                Return ModuleSql.SqlExecuteNonQuery(sqlCon, strInsert)
            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassTaxiDriverAckInfoManager_Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Doubles each apostrophe so the value stays inside a single-quoted SQL literal: O'Brien
    ''' becomes O''Brien, and the apostrophe remains part of the text instead of closing the literal
    ''' early.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

End Class
