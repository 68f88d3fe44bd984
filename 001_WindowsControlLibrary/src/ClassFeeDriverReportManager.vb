''' <summary>
''' Produces one fee summary per driver licence number over a date range. Each licence is resolved
''' to a driver, then eight fee queries run on the shared connection, and each list's totalFee
''' values are summed into one field of the report. The string overload opens a connection from the
''' connection string and delegates to the connection overload. Both overloads log any exception and
''' return Nothing.
''' </summary>
Public Class ClassFeeDriverReportManager
    ''' <summary>
    ''' Each fee category is read through its own manager, created once per report manager instance
    ''' and reused by every call.
    ''' </summary>
    Dim driverManager As New ClassDriverManager
    Dim feeViolationManager As New ClassFeeViolationManager
    Dim feeWeiXiuManager As New ClassFeeWeiXiuManager
    Dim feeDriverManager As New ClassFeeDriverManager
    Dim feeRoadBridgeManager As New ClassFeeRoadBridgeManager
    Dim feeFuelManager As New ClassFeeFuelAddManager
    Dim feeOtherManager As New ClassFeeOtherManager
    Dim feeDriverCardReviewManager As New ClassFeeDriverCardReviewManager
    ''' <summary>
    ''' 按司机执照查询
    ''' </summary>
    ''' <param name="sqlCon"></param>
    ''' <param name="centerSn"></param>
    ''' <param name="driverZhengShuList"></param>
    ''' <param name="startDate"></param>
    ''' <param name="endDate"></param>
    ''' <param name="orgCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BatchReport(ByVal sqlCon As System.Data.IDbConnection, ByVal centerSn As Integer, ByVal driverZhengShuList As List(Of String), ByVal startDate As DateTime, ByVal endDate As DateTime, ByVal orgCode As String) As List(Of ClassFeeDriverReport)
        Try
            Dim list As New List(Of ClassFeeDriverReport)
            For Each driverzhengshu As String In driverZhengShuList
                ' Licence numbers that resolve to no driver are skipped, so the result may hold
                ' fewer reports than the input list.
                Dim driver As ClassDriver = driverManager.GetDriverByDriverZhengShu(driverzhengshu, sqlCon)
                If Not driver Is Nothing Then
                    Dim report As New ClassFeeDriverReport
                    ' The report echoes the requested range along with the driver's stored name
                    ' and licence number.
                    report.startDate = startDate
                    report.endDate = endDate
                    report.driverName = driver.DriverName
                    report.driverZhengShu = driver.DriverZhengShu
                    With report
                        ' The queries identify the driver differently: violation, road-bridge and
                        ' fuel queries pass the driver name, driver-fee and card-review queries
                        ' pass name and licence, and repair queries pass only the licence number.
                        Dim feeViolationList As List(Of ClassFeeViolation) = feeViolationManager.GetListBy(sqlCon, centerSn, startDate, endDate, driver.DriverName, 0, "", "", "", "", "")
                        ' Each field is reset to 0 before its query, and the Nothing and Count
                        ' checks keep it at 0 when a query returns no list or no rows.
                        .feeViolation = 0
                        If Not feeViolationList Is Nothing AndAlso feeViolationList.Count > 0 Then
                            ' Sum adds the totalFee of every returned row, e.g. violations of 200
                            ' and 50 give 250.
                            .feeViolation = (From other In feeViolationList Select other.totalFee).Sum
                        End If
                        ' This second violation query differs from the first only in its act-type
                        ' argument, and its sum goes to feeShiGu.
                        Dim feeShiGuViolationList As List(Of ClassFeeViolation) = feeViolationManager.GetListBy(sqlCon, centerSn, startDate, endDate, driver.DriverName, EnumViolationActType.事故, "", "", "", "", "")
                        .feeShiGu = 0
                        If Not feeShiGuViolationList Is Nothing AndAlso feeShiGuViolationList.Count > 0 Then
                            .feeShiGu = (From other In feeShiGuViolationList Select other.totalFee).Sum
                        End If
                        Dim feeDriverList As List(Of ClassFeeDriver) = feeDriverManager.GetListBy(sqlCon, centerSn, startDate, endDate, driver.DriverName, driver.DriverZhengShu)
                        .feeDriver = 0
                        If Not feeDriverList Is Nothing AndAlso feeDriverList.Count > 0 Then
                            .feeDriver = (From other In feeDriverList Select other.totalFee).Sum
                        End If

                        ' orgCode is passed only to the road-bridge and fuel queries; the other
                        ' categories are not filtered by it.
                        Dim feeRoadBridgeList As List(Of ClassFeeRoadBridge) = feeRoadBridgeManager.GetListBy(sqlCon, centerSn, startDate, endDate, driver.DriverName, "", "", "", orgCode)

                        .feeRoadBridge = 0
                        If Not feeRoadBridgeList Is Nothing AndAlso feeRoadBridgeList.Count > 0 Then
                            .feeRoadBridge = (From other In feeRoadBridgeList Select other.totalFee).Sum
                        End If
                        Dim feeFuelAddList As List(Of ClassFeeFuelAdd) = feeFuelManager.GetListBy(sqlCon, centerSn, startDate, endDate, driver.DriverName, "", "", "", orgCode)

                        .feeFuel = 0
                        If Not feeFuelAddList Is Nothing AndAlso feeFuelAddList.Count > 0 Then
                            .feeFuel = (From other In feeFuelAddList Select other.totalFee).Sum
                        End If
                        ' The two repair queries differ only in the repair-type argument; the
                        ' first sum is stored in feeWeiXiuNormal and the second in feeWeiXiuShiGu.
                        Dim wexiulist As List(Of ClassFeeWeiXiu) = feeWeiXiuManager.GetListBy(sqlCon, centerSn, startDate, endDate, driverzhengshu, "", "", "", EnumWeiXiuType.事故维修)
                        .feeWeiXiuNormal = 0
                        If Not wexiulist Is Nothing AndAlso wexiulist.Count > 0 Then
                            .feeWeiXiuNormal = (From other In wexiulist Select other.totalFee).Sum
                        End If

                        Dim wexiuListShiGu As List(Of ClassFeeWeiXiu) = feeWeiXiuManager.GetListBy(sqlCon, centerSn, startDate, endDate, driverzhengshu, "", "", "", 0)
                        .feeWeiXiuShiGu = 0
                        If Not wexiuListShiGu Is Nothing AndAlso wexiuListShiGu.Count > 0 Then
                            .feeWeiXiuShiGu = (From other In wexiuListShiGu Select other.totalFee).Sum
                        End If

                        Dim feeDriverCardReviewList As List(Of ClassFeeDriverCardReview) = feeDriverCardReviewManager.GetListBy(sqlCon, centerSn, startDate, endDate, driver.DriverName, driverzhengshu)
                        .feeDriverCardReview = 0
                        If Not feeDriverCardReviewList Is Nothing AndAlso feeDriverCardReviewList.Count > 0 Then
                            .feeDriverCardReview = (From other In feeDriverCardReviewList Select other.totalFee).Sum
                        End If
                    End With
                    ' A report is added for every resolved driver, even when all its totals are 0.
                    list.Add(report)
                End If
            Next

            Return list
        Catch ex As Exception
            ' Any query failure abandons the whole batch: reports built so far are discarded and
            ' Nothing is returned.
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverReportManager_  BatchReport")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 按司机执照查询
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <param name="centerSn"></param>
    ''' <param name="driverZhengShuList"></param>
    ''' <param name="startDate"></param>
    ''' <param name="endDate"></param>
    ''' <param name="orgCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BatchReport(ByVal dbStr As String, ByVal centerSn As Integer, ByVal driverZhengShuList As List(Of String), ByVal startDate As DateTime, ByVal endDate As DateTime, ByVal orgCode As String) As List(Of ClassFeeDriverReport)
        Try
            ' The connection is opened here and disposed by Using after the delegated call, whose
            ' own errors are already logged inside it.
            Using sqlCon As System.Data.IDbConnection = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return BatchReport(sqlCon, centerSn, driverZhengShuList, startDate, endDate, orgCode)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeDriverReportManager_  BatchReport")
        End Try
        Return Nothing
    End Function
End Class
