Imports System.Data
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports CommonDll
Imports NetLibrary
Imports System.Collections.Generic
Imports System.Globalization

Namespace Toilet
    ''' <summary>
    ''' Reads daily sensor report rows from one table for a center, optionally filtered by terminal
    ''' ids and a date range. It can append a summed total row to a result list and inserts single
    ''' report rows. The interface's flag-based and delete members do no database work and return
    ''' fixed values.
    ''' </summary>
    Public Class ClassOcSensorDailyReportManager
        Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport)


        ''' <summary>
        ''' Table name concatenated directly into every SQL statement, so it must be a valid table
        ''' identifier as written. The constructor replaces this default with the caller's value.
        ''' </summary>
        Private _tableName As String = "OCSensorDailyReport"

        ''' <summary>
        ''' The table passed here is used by GetList's query, its joins and conditions, and by
        ''' Insert.
        ''' </summary>
        Sub New(tableName As String)
            _tableName = tableName
        End Sub

        ''' <summary>
        ''' Returns -1 without touching the database; Insert also uses -1 to mean failure.
        ''' </summary>
        Public Function Delete(ByVal dbStr As String, ByVal t As ClassOcSensorDailyReport) As Integer Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).Delete
            Return -1
        End Function


        ''' <summary>
        ''' Connection overload of Delete; it also returns -1 and does not use the connection.
        ''' </summary>
        Function DeleteNotUse(ByVal sqlCon As IDbConnection, ByVal t As ClassOcSensorDailyReport) As Integer Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).Delete
            Return -1
        End Function

        ''' <summary>
        ''' Returns -1 without deleting anything.
        ''' </summary>
        Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).DeleteByFlag
            Return -1
        End Function


        ''' <summary>
        ''' Connection overload of DeleteByFlag; it returns -1 and ignores the connection.
        ''' </summary>
        Function DeleteByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).DeleteByFlag
            Return -1
        End Function

        ''' <summary>
        ''' Returns Nothing for any flag, so callers must treat Nothing as no record.
        ''' </summary>
        Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassOcSensorDailyReport Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).GetClassByFlag
            Return Nothing
        End Function


        ''' <summary>
        ''' String-flag overload; it returns Nothing without querying.
        ''' </summary>
        Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassOcSensorDailyReport Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).GetClassByFlag
            Return Nothing
        End Function

        ''' <summary>
        ''' Connection overload; it returns Nothing and does not read from the connection.
        ''' </summary>
        Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As ClassOcSensorDailyReport Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).GetClassByFlag
            Return Nothing
        End Function

        ''' <summary>
        ''' Connection and string-flag overload; it returns Nothing.
        ''' </summary>
        Public Function GetClassByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As ClassOcSensorDailyReport Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).GetClassByFlag
            Return Nothing
        End Function


        ''' <summary>
        ''' Maps the reader's current row into a report by column name. Each listed column must be
        ''' present and not DBNull, because CDate, CInt and CStr throw on a missing or null value.
        ''' Any such exception is logged as Critical, and the method returns Nothing instead of
        ''' throwing, so one bad row does not end the caller's read loop. humanCountTotal, sitTotal
        ''' and ocName are not assigned here.
        ''' </summary>
        Public Function GetClassFromReader(ByVal r As IDataReader) As ClassOcSensorDailyReport Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).GetClassFromReader
            Try
                Dim c As New ClassOcSensorDailyReport With {
                    .createDate = CDate(r("createDate")),
                    .femaleSitCount = CInt(r("femaleSitCount")),
                    .floorHumAlertCount = CInt(r("floorHumAlertCount")),
                    .hsAlertCount = CInt(r("hsAlertCount")),
                    .humAlertCount = CInt(r("humAlertCount")),
                    .humanCount1 = CInt(r("humanCount1")),
                    .humanCount2 = CInt(r("humanCount2")),
                    .humanCount3 = CInt(r("humanCount3")),
                    .humanCount4 = CInt(r("humanCount4")),
                     .maleSitCount = CInt(r("maleSitCount")),
                    .paperAlertCount = CInt(r("paperAlertCount")),
                    .powerAlertCount = CInt(r("powerAlertCount")),
                    .reportDate = CDate(r("reportDate")),
                    .smokeAlertCount = CInt(r("smokeAlertCount")),
                    .sn = CInt(r("sn")),
                    .tempAlertCount = CInt(r("tempAlertCount")),
                    .thirdSitCount = CInt(r("thirdSitCount")),
                    .tid = CStr(r("tid")),
                    .vocAlertCount = CInt(r("vocAlertCount")),
                    .washAlertCount = CInt(r("washAlertCount")),
                    .waterAlertCount = CInt(r("waterAlertCount")),
                     .dailyDetails = CStr(r("dailyDetails"))
                }
                Return c
            Catch ex As Exception
                Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOcSensorDailyReportManager_ GetClassFromReader")
            End Try
            ' Reached only after an exception was logged.
            Return Nothing
        End Function

        ''' <summary>
        ''' Adds ocName on top of the base mapping. ocName is the alias that GetList's query gives
        ''' Vehicle.VehicleNO. A reader without that column throws here, outside any local Try;
        ''' inside GetList that lands in GetList's catch.
        ''' </summary>
        Function GetClassFromReaderWithVno(r As IDataReader) As ClassOcSensorDailyReport
            Dim res As New ClassOcSensorDailyReport
            res = GetClassFromReader(r)
            ' ocName is set only when the base mapping succeeded; a Nothing result is returned
            ' unchanged, and GetList skips it.
            If res IsNot Nothing Then res.ocName = CStr(r("ocName"))
            Return res
        End Function

        ''' <summary>
        ''' Returns Nothing for any flag.
        ''' </summary>
        Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassOcSensorDailyReport) Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).GetListByFlag
            Return Nothing
        End Function


        ''' <summary>
        ''' String-flag overload; it returns Nothing.
        ''' </summary>
        Function GetListByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As List(Of ClassOcSensorDailyReport) Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).GetListByFlag
            Return Nothing
        End Function

        ''' <summary>
        ''' Connection overload; it returns Nothing without a query.
        ''' </summary>
        Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As Integer) As List(Of ClassOcSensorDailyReport) Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).GetListByFlag
            Return Nothing
        End Function

        ''' <summary>
        ''' Connection and string-flag overload; it returns Nothing.
        ''' </summary>
        Public Function GetListByFlagNotUse(ByVal sqlCon As IDbConnection, ByVal flag As String) As List(Of ClassOcSensorDailyReport) Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).GetListByFlag
            Return Nothing
        End Function


        ''' <summary>
        ''' Opens a connection for the delegated query, and the Using block closes it even when the
        ''' inner Return fires. startDate and endDate are ByRef, so the caller sees the range the
        ''' inner overload settles on. Returns Nothing on a failure, but an empty list when no rows
        ''' match.
        ''' </summary>
        Public Function GetList(ByVal dbStr As String, ByVal tidList As String, ByRef startDate As Date, ByRef endDate As Date, centersn As Integer, dateType As ModuleEnum.EnumDateType) As List(Of ClassOcSensorDailyReport)

            Try
                Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                    sqlCon.Open()
                    Return GetList(sqlCon, tidList, startDate, endDate, centersn, dateType)
                End Using
            Catch ex As Exception
                Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOcSensorDailyReportManager_ GetList")
            End Try
            Return Nothing
        End Function

        Public Function GetList(ByVal sqlCon As IDbConnection, ByVal tidList As String, ByRef startDate As Date, ByRef endDate As Date, centersn As Integer, dateType As ModuleEnum.EnumDateType) As List(Of ClassOcSensorDailyReport)

            Try
                ' The inner joins drop report rows whose tid has no Vehicle, or whose Vehicle has
                ' no _Grouping row. A report row is returned once for each matching _Grouping row.
                Dim sqlstr As String = "SELECT     " &
                                       _tableName & ".*, Vehicle.VehicleNO AS ocName " &
                                        " FROM  " & _tableName & " INNER JOIN " &
                                        " Vehicle ON " & _tableName & ".tid = Vehicle.TerminalID INNER JOIN " &
                                        " _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN "
                ' Custom and CustomDay keep the caller's dates. Every other type replaces both
                ' dates with the range that GetDateByType derives from startDate, and the ByRef
                ' parameters pass that range back.
                Select Case dateType
                    Case ModuleEnum.EnumDateType.CustomDay, ModuleEnum.EnumDateType.Custom
                    Case Else
                        Dim dateRange = GetDateByType(startDate, dateType)
                        startDate = dateRange.StartDate
                        endDate = dateRange.EndDate
                End Select
                Dim conditionList As New List(Of String)
                ' The center condition is always added, so the WHERE clause is never empty.
                conditionList.Add($" _Grouping.CenterSN={centersn} ")
                ' An empty tidList skips the terminal filter. A Nothing tidList throws on .Length
                ' and ends in the catch, which returns Nothing.
                If tidList.Length > 0 Then
                    conditionList.Add(String.Format(" " & _tableName & ".tid in ({0}) ", GetSQLStatementsSplitWithComma(tidList)))
                End If

                ' A date filter is added only when the two dates differ; equal dates put no date
                ' limit on the query at all. Both bounds are inclusive. The ISO 8601 text with a T
                ' separator is read the same way by SQL Server whatever its language setting.
                If startDate <> endDate Then
                    conditionList.Add(String.Format(" " & _tableName & ".reportDate >='{0}' and " & _tableName & ".reportDate<='{1}' ", startDate.ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture), endDate.ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture)))
                End If
                Dim str As String = String.Join(" and ", conditionList)
                If str.Length > 0 Then sqlstr += $" where {str}"
                Dim resList As New List(Of ClassOcSensorDailyReport)
                Using r As IDataReader = SqlGetReader(sqlCon, sqlstr, "ClassOcSensorDailyReportManager_ GetList")
                    While r.Read
                        Dim car As ClassOcSensorDailyReport = GetClassFromReaderWithVno(r)
                        ' Rows whose mapping failed come back as Nothing and are left out, so the
                        ' list can be shorter than the number of rows read.
                        If car IsNot Nothing Then resList.Add(car)
                    End While
                End Using
                ' Empty list when no rows matched.
                Return resList
            Catch ex As Exception
                Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOcSensorDailyReportManager_ GetList")
            End Try
            Return Nothing
        End Function



        '添加空厕汇总行
        Public Sub AddTotalReport(drList As List(Of ClassOcSensorDailyReport), startDate As Date, endDate As Date)
            ' A Nothing or empty list is left unchanged, with no total row added.
            If drList Is Nothing OrElse drList.Count = 0 Then Return

            Dim carTotalReportInfo As New ClassOcSensorDailyReport
            If drList.Count > 0 Then
                With carTotalReportInfo
                    ' Each counter is summed across all rows. Integer Sum in LINQ throws
                    ' OverflowException if a total exceeds Integer range, and nothing here catches
                    ' it, so the exception reaches the caller.
                    .femaleSitCount = drList.Select(Function(dr) dr.femaleSitCount).Sum
                    .floorHumAlertCount = drList.Select(Function(dr) dr.floorHumAlertCount).Sum
                    .hsAlertCount = drList.Select(Function(dr) dr.hsAlertCount).Sum
                    .humAlertCount = drList.Select(Function(dr) dr.humAlertCount).Sum
                    .humanCount1 = drList.Select(Function(dr) dr.humanCount1).Sum
                    .humanCount2 = drList.Select(Function(dr) dr.humanCount2).Sum
                    .humanCount3 = drList.Select(Function(dr) dr.humanCount3).Sum
                    .humanCount4 = drList.Select(Function(dr) dr.humanCount4).Sum
                    ' humanCountTotal and sitTotal are taken from the items as they are;
                    ' GetClassFromReader does not assign them.
                    .humanCountTotal = drList.Select(Function(dr) dr.humanCountTotal).Sum
                    .maleSitCount = drList.Select(Function(dr) dr.maleSitCount).Sum
                    .paperAlertCount = drList.Select(Function(dr) dr.paperAlertCount).Sum
                    .powerAlertCount = drList.Select(Function(dr) dr.powerAlertCount).Sum
                    .sitTotal = drList.Select(Function(dr) dr.sitTotal).Sum
                    .smokeAlertCount = drList.Select(Function(dr) dr.smokeAlertCount).Sum
                    .tempAlertCount = drList.Select(Function(dr) dr.tempAlertCount).Sum
                    .thirdSitCount = drList.Select(Function(dr) dr.thirdSitCount).Sum
                    .vocAlertCount = drList.Select(Function(dr) dr.vocAlertCount).Sum
                    .washAlertCount = drList.Select(Function(dr) dr.washAlertCount).Sum
                    .waterAlertCount = drList.Select(Function(dr) dr.waterAlertCount).Sum
                    ' On the total row, reportDate and createDate carry the range start and end
                    ' instead of real report dates.
                    .reportDate = startDate
                    .createDate = endDate
                    ' sn carries the number of rows summed; three daily rows give sn = 3.
                    .sn = drList.Count
                    ' The name and tid are copied from the first row, and the suffix marks the row
                    ' as the total.
                    .ocName = drList(0).ocName & "汇总行"
                    .tid = drList(0).tid

                End With
                ' The total is appended at the end. Calling this twice on the same list adds a
                ' second total that also counts the first one.
                drList.Add(carTotalReportInfo)
            End If
        End Sub


        ''' <summary>
        ''' Opens a connection for the single insert and returns -1 if opening or inserting throws.
        ''' </summary>
        Public Function Insert(ByVal dbStr As String, ByVal t As ClassOcSensorDailyReport) As Integer Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).Insert
            Try
                Using sqlCon As IDbConnection = GetIDbConntion(dbStr)
                    sqlCon.Open()
                    Return Insert(sqlCon, t)
                End Using
            Catch ex As Exception
                Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOcSensorDailyReportManager_ Insert")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Builds literal SQL values. A Nothing tid or dailyDetails becomes an empty string, and
        ''' single quotes are doubled so the text stays inside its literal; a tid of A'1 becomes
        ''' 'A''1'. Dates use the same ISO format as GetList's filter. sn, ocName, humanCountTotal
        ''' and sitTotal are not written.
        ''' </summary>
        Public Function Insert(ByVal sqlCon As IDbConnection, ByVal t As ClassOcSensorDailyReport) As Integer Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).Insert
            Try
                With t

                    Dim sqlstr As String = String.Format("INSERT INTO " & _tableName & "  (tid, humAlertCount, waterAlertCount, powerAlertCount, floorHumAlertCount, washAlertCount, paperAlertCount, maleSitCount, femaleSitCount, thirdSitCount,  humanCount1, humanCount2, humanCount3, humanCount4, hsAlertCount, vocAlertCount, smokeAlertCount, tempAlertCount, createDate, reportDate, dailyDetails) " &
                                                                                    " VALUES ('{0}',{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11},{12},{13},{14},{15},{16},{17},'{18}','{19}','{20}')",
                                                          If(.tid, "").Replace("'", "''"),
                                                          .humAlertCount,
                                                          .waterAlertCount,
                                                          .powerAlertCount,
                                                          .floorHumAlertCount,
                                                          .washAlertCount,
                                                          .paperAlertCount,
                                                          .maleSitCount,
                                                          .femaleSitCount,
                                                          .thirdSitCount,
                                                          .humanCount1,
                                                          .humanCount2,
                                                          .humanCount3,
                                                          .humanCount4,
                                                          .hsAlertCount,
                                                          .vocAlertCount,
                                                          .smokeAlertCount,
                                                          .tempAlertCount,
                                                          .createDate.ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture),
                                                          .reportDate.ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture),
                                                          If(.dailyDetails, "").Replace("'", "''"))
                    ' Passes back SqlExecuteNonQuery's result; a thrown exception becomes -1
                    ' below.
                    Return SqlExecuteNonQuery(sqlCon, sqlstr)
                End With
            Catch ex As Exception
                Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassOcSensorDailyReportManager_ Insert")
            End Try
            Return -1
        End Function


        ''' <summary>
        ''' Has no body, so it writes nothing and returns 0, the default Integer value.
        ''' </summary>
        Public Function Update(ByVal dbStr As String, ByVal t As ClassOcSensorDailyReport) As Integer Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).Update

        End Function


        ''' <summary>
        ''' Connection overload; it also writes nothing and returns 0.
        ''' </summary>
        Public Function Update(ByVal sqlCon As IDbConnection, ByVal t As ClassOcSensorDailyReport) As Integer Implements InterfaceSqlCommon(Of ClassOcSensorDailyReport).Update

        End Function


    End Class

End Namespace
