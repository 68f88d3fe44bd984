' Builds fee summaries for transport tasks and for vehicles by fetching fuel, other, accident,
' violation, road/bridge, routine-repair and accident-repair fee records through manager objects,
' then summing each category into one report row per key. Each BatchReport has a connection-string
' overload that opens a connection and hands it to the IDbConnection overload. That overload loops
' over the keys, skips any key whose task or vehicle lookup returns Nothing, and appends one
' filled row for each remaining key. The report classes recompute totalFee on every read from
' their seven category fields. Any exception is logged and the method returns Nothing instead of a
' partial list.
Imports CommonDll
Imports NetLibrary
Public Class ClassFeeTaskReportManager

    Dim feeViolationManager As New ClassFeeViolationManager
    Dim feeRoadBridgeManager As New ClassFeeRoadBridgeManager
    Dim feeFuelManager As New ClassFeeFuelAddManager
    Dim feeWeiXiuManager As New ClassFeeWeiXiuManager
    Dim feeOtherManager As New ClassFeeOtherManager
    ''' <summary>
    ''' These managers are created once per report-manager instance, and every BatchReport call made
    ''' on that instance reuses them.
    ''' </summary>
    Dim taskManager As New ClassTransTaskManager
#Region "实例化"

    ''' <summary>
    ''' The caller gives no date range here, so a single instant is taken once at the start and
    ''' passed as both start and end to every fee query; the same pair is stored on each row.
    ''' </summary>
    Public Function BatchReport(sqlCon As IDbConnection, centerSn As Integer, taskNoList As List(Of String), orgCode As String) As List(Of ClassFeeTaskReport)
        Try
            Dim startDate As DateTime = Now
            Dim endDate As DateTime = startDate
            Dim list As New List(Of ClassFeeTaskReport)()
            For Each taskNo In taskNoList
                Dim item As New ClassFeeTaskReport With {.endDate = endDate, .startDate = startDate, .taskNo = taskNo}
                Dim task = taskManager.GetClassByTaskNo(sqlCon, taskNo)
                ' A task number whose lookup returns Nothing gets no row, so the result can be
                ' shorter than taskNoList and its positions need not match the input.
                If task IsNot Nothing Then
                    Dim feeFuelList = feeFuelManager.GetListBy(sqlCon, centerSn, startDate, endDate, "", "", "", taskNo, orgCode)
                    Dim feeFuel As Decimal = 0
                    ' The null check matters because a LINQ Sum over a Nothing list would throw;
                    ' an empty list leaves the total at 0 without a query over it.
                    If feeFuelList IsNot Nothing AndAlso feeFuelList.Count > 0 Then
                        ' Fuel cost is worked out per record as price times actual fuel, then
                        ' summed; for example, records of 7.5 × 40 and 8 × 10 give 300 + 80 = 380.
                        feeFuel = (From fuel In feeFuelList Select fuel.price * fuel.actFuel).Sum
                    End If
                    item.feeFuel = feeFuel

                    Dim feeOtherList = feeOtherManager.GetListBy(sqlCon, centerSn, startDate, endDate, "", "", "", taskNo)
                    Dim feeOther As Decimal = 0
                    If feeOtherList IsNot Nothing AndAlso feeOtherList.Count > 0 Then
                        feeOther = (From other In feeOtherList Select other.fee).Sum
                    End If
                    item.feeOther = feeOther

                    '事故类 ActLeixing = 1
                    Dim feeViolationList = feeViolationManager.GetListBy(sqlCon, centerSn, startDate, endDate, "", EnumViolationActType.事故, "", "", "", taskNo, "")
                    Dim feeShiGu As Decimal = 0
                    ' Fine records come from one manager queried twice with different act types:
                    ' accident fines go into feeShiGu and ordinary violation fines go into
                    ' feeViolation. Each list is summed on its own fineFee.
                    If feeViolationList IsNot Nothing AndAlso feeViolationList.Count > 0 Then
                        feeShiGu = (From other In feeViolationList Select other.fineFee).Sum
                    End If
                    item.feeShiGu = feeShiGu

                    '违章类 ActLeixing=0
                    Dim feeviolation = feeViolationManager.GetListBy(sqlCon, centerSn, startDate, endDate, "", EnumViolationActType.违章, "", "", "", taskNo, "")
                    Dim feeViolationValue As Decimal = 0
                    If feeviolation IsNot Nothing AndAlso feeviolation.Count > 0 Then
                        feeViolationValue = (From other In feeviolation Select other.fineFee).Sum
                    End If
                    item.feeViolation = feeViolationValue

                    ' In this per-task report, orgCode is passed only to the fuel and road/bridge
                    ' queries; the other-fee, fine and repair queries are not filtered by it.
                    Dim feeRoadBridgeList = feeRoadBridgeManager.GetListBy(sqlCon, centerSn, startDate, endDate, "", "", "", taskNo, orgCode)
                    Dim feeRoadBridgeValue As Decimal = 0
                    If feeRoadBridgeList IsNot Nothing AndAlso feeRoadBridgeList.Count > 0 Then
                        feeRoadBridgeValue = (From other In feeRoadBridgeList Select other.fee).Sum
                    End If
                    item.feeRoadBridge = feeRoadBridgeValue

                    ' Repair fees are split by repair type: routine repairs first, then accident
                    ' repairs. The second query reuses this list variable, so the routine total
                    ' must be taken before it is overwritten.
                    Dim feeWeiXiuNormlType As List(Of ClassFeeWeiXiu) = feeWeiXiuManager.GetListBy(sqlCon, centerSn, startDate, endDate, "", "", "", taskNo, EnumWeiXiuType.常规)
                    Dim feeWeiXiuNormal As Decimal = 0
                    If feeWeiXiuNormlType IsNot Nothing AndAlso feeWeiXiuNormlType.Count > 0 Then
                        feeWeiXiuNormal = (From other In feeWeiXiuNormlType Select other.wxFee).Sum
                    End If
                    item.feeWeiXiuNormal = feeWeiXiuNormal

                    feeWeiXiuNormlType = feeWeiXiuManager.GetListBy(sqlCon, centerSn, startDate, endDate, "", "", "", taskNo, EnumWeiXiuType.事故)
                    Dim feeWeiXiuShiGu As Decimal = 0
                    If feeWeiXiuNormlType IsNot Nothing AndAlso feeWeiXiuNormlType.Count > 0 Then
                        feeWeiXiuShiGu = (From other In feeWeiXiuNormlType Select other.wxFee).Sum
                    End If
                    item.feeWeiXiuShiGu = feeWeiXiuShiGu
                    ' A row is added only after all seven category sums are set, so a failure
                    ' partway through a task drops the whole batch rather than leaving a
                    ' half-filled row.
                    list.Add(item)
                End If
            Next
            Return list
        Catch ex As Exception
            ' Any failure in a lookup or query ends the whole batch. Callers get Nothing here,
            ' while an empty list means no task was found or taskNoList was empty.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeTaskReportManager_  BatchReport")
        End Try
        Return Nothing
    End Function
    Public Function BatchReport(dbStr As String, centerSn As Integer, taskNoList As List(Of String), orgCode As String) As List(Of ClassFeeTaskReport)
        Try
            ' The Using block disposes the connection after the inner call returns. This catch
            ' only sees failures in creating, opening or disposing the connection, because the
            ' inner overload catches its own errors and returns Nothing.
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return BatchReport(sqlCon, centerSn, taskNoList, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeTaskReportManager_  BatchReport")
        End Try
        Return Nothing
    End Function
#End Region
End Class
''' <summary>
''' One row of the per-task report. Each fee category defaults to 0, so a category with no records
''' adds nothing to the total.
''' </summary>
Public Class ClassFeeTaskReport
    Private totalFeeValue As Decimal
    Public Property feeOther As Decimal = 0
    Public Property feeWeiXiuShiGu As Decimal = 0
    Public Property feeWeiXiuNormal As Decimal = 0
    Public Property feeFuel As Decimal = 0
    Public Property feeRoadBridge As Decimal = 0
    Public Property feeShiGu As Decimal = 0
    Public Property feeViolation As Decimal = 0
    Public Property endDate As DateTime = Now
    Public Property startDate As DateTime = Now
    Public Property taskNo As String = ""
    ''' <summary>
    ''' The getter always recomputes from the seven category properties. For example, fuel 380,
    ''' other 50, road/bridge 120 and routine repair 200, with the other categories at 0, read as
    ''' 750.
    ''' </summary>
    Public Property totalFee As Decimal
        Get
            Return feeFuel + feeOther + feeRoadBridge + feeShiGu + feeViolation + feeWeiXiuNormal + feeWeiXiuShiGu
        End Get
        Set(ByVal value As Decimal)
            totalFeeValue = value
        End Set
    End Property
End Class
''' <summary>
''' Per-vehicle counterpart of the task report. It uses a date range supplied by the caller and
''' filters fees by vehicle instead of by task.
''' </summary>
Public Class ClassFeeYingYunMonthReportManager
    Dim feeViolationManager As New ClassFeeViolationManager
    Dim feeRoadBridgeManager As New ClassFeeRoadBridgeManager
    Dim feeFuelManager As New ClassFeeFuelAddManager
    Dim feeWeiXiuManager As New ClassFeeWeiXiuManager
    Dim feeOtherManager As New ClassFeeOtherManager
    Dim viManager As New ClassVehicleInfoManager
#Region "实例化"
    Public Function BatchReport(sqlCon As IDbConnection, centerSn As Integer, vehicleNoList As List(Of String), startDate As DateTime, endDate As DateTime, orgCode As String) As List(Of ClassFeeYingYunMonthReport)
        Try
            Dim list As New List(Of ClassFeeYingYunMonthReport)()
            For Each vehicleNo In vehicleNoList
                ' A vehicle that cannot be resolved from its number is skipped, so the output can
                ' be shorter than vehicleNoList.
                Dim vi = viManager.GetVehicleInfoByVno(vehicleNo, sqlCon, True, False, -1)
                If vi IsNot Nothing Then
                    Dim item As New ClassFeeYingYunMonthReport With {.endDate = endDate, .startDate = startDate, .vehicleNo = vehicleNo}

                    ' Fuel and other fees are fetched by the vehicle serial from the lookup, while
                    ' fines, road/bridge and repair fees are fetched by the vehicle number string
                    ' through GetListBy.
                    Dim feeFuelList = feeFuelManager.GetListByVehicleSn(sqlCon, vi.vehiclesn, startDate, endDate)
                    Dim feeFuel As Decimal = 0
                    If feeFuelList IsNot Nothing AndAlso feeFuelList.Count > 0 Then
                        feeFuel = (From fuel In feeFuelList Select fuel.price * fuel.actFuel).Sum
                    End If
                    item.feeFuel = feeFuel

                    Dim feeOtherList = feeOtherManager.GetListByVehicleSn(sqlCon, vi.vehiclesn, startDate, endDate)
                    Dim feeOther As Decimal = 0
                    If feeOtherList IsNot Nothing AndAlso feeOtherList.Count > 0 Then
                        feeOther = (From other In feeOtherList Select other.fee).Sum
                    End If
                    item.feeOther = feeOther

                    '事故类 ActLeixing = 1
                    Dim feeViolationList = feeViolationManager.GetListBy(sqlCon, centerSn, startDate, endDate, "", EnumViolationActType.事故, vehicleNo, "", "", "", "")
                    Dim feeShiGu As Decimal = 0
                    If feeViolationList IsNot Nothing AndAlso feeViolationList.Count > 0 Then
                        feeShiGu = (From other In feeViolationList Select other.fineFee).Sum
                    End If
                    item.feeShiGu = feeShiGu

                    '违章类 ActLeixing=0
                    Dim feeviolation = feeViolationManager.GetListBy(sqlCon, centerSn, startDate, endDate, "", EnumViolationActType.违章, vehicleNo, "", "", "", "")
                    Dim feeViolationValue As Decimal = 0
                    If feeviolation IsNot Nothing AndAlso feeviolation.Count > 0 Then
                        feeViolationValue = (From other In feeviolation Select other.fineFee).Sum
                    End If
                    item.feeViolation = feeViolationValue

                    ' In this per-vehicle report, the road/bridge query is the only one filtered
                    ' by orgCode.
                    Dim feeRoadBridgeList = feeRoadBridgeManager.GetListBy(sqlCon, centerSn, startDate, endDate, "", vehicleNo, "", "", orgCode)
                    Dim feeRoadBridgeValue As Decimal = 0
                    If feeRoadBridgeList IsNot Nothing AndAlso feeRoadBridgeList.Count > 0 Then
                        feeRoadBridgeValue = (From other In feeRoadBridgeList Select other.fee).Sum
                    End If
                    item.feeRoadBridge = feeRoadBridgeValue

                    Dim feeWeiXiuNormlType As List(Of ClassFeeWeiXiu) = feeWeiXiuManager.GetListBy(sqlCon, centerSn, startDate, endDate, vehicleNo, "", "", "", EnumWeiXiuType.常规)
                    Dim feeWeiXiuNormal As Decimal = 0
                    If feeWeiXiuNormlType IsNot Nothing AndAlso feeWeiXiuNormlType.Count > 0 Then
                        feeWeiXiuNormal = (From other In feeWeiXiuNormlType Select other.wxFee).Sum
                    End If
                    item.feeWeiXiuNormal = feeWeiXiuNormal

                    ' This again reuses the routine-repair list variable for accident repairs, so
                    ' the routine total was already captured above.
                    feeWeiXiuNormlType = feeWeiXiuManager.GetListBy(sqlCon, centerSn, startDate, endDate, vehicleNo, "", "", "", EnumWeiXiuType.事故)
                    Dim feeWeiXiuShiGu As Decimal = 0
                    If feeWeiXiuNormlType IsNot Nothing AndAlso feeWeiXiuNormlType.Count > 0 Then
                        feeWeiXiuShiGu = (From other In feeWeiXiuNormlType Select other.wxFee).Sum
                    End If
                    item.feeWeiXiuShiGu = feeWeiXiuShiGu
                    list.Add(item)
                End If
            Next
            ' Rows come out in the order of vehicleNoList, with unknown vehicles left out.
            Return list
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunMonthReportManager_  BatchReport")
        End Try
        ' Reached only after a logged exception, so callers must check for Nothing before
        ' iterating.
        Return Nothing
    End Function
    Public Function BatchReport(dbStr As String, centerSn As Integer, vehicleNoList As List(Of String), startDate As DateTime, endDate As DateTime, orgCode As String) As List(Of ClassFeeYingYunMonthReport)
        Try
            ' This has the same wrapping as the task overload: it opens a connection, delegates
            ' the work, and relies on the inner method's own error handling.
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Return BatchReport(sqlCon, centerSn, vehicleNoList, startDate, endDate, orgCode)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassFeeYingYunMonthReportManager_  BatchReport")
        End Try
        Return Nothing
    End Function
#End Region
End Class
''' <summary>
''' One row of the per-vehicle report. It has the same seven categories as the task row but is keyed
''' by vehicle number and carries the caller's date range.
''' </summary>
Public Class ClassFeeYingYunMonthReport
    Private totalFeeValue As Decimal
    Public Property feeOther As Decimal = 0
    Public Property feeWeiXiuNormal As Decimal = 0
    Public Property feeWeiXiuShiGu As Decimal = 0
    Public Property feeFuel As Decimal = 0
    Public Property feeRoadBridge As Decimal = 0
    Public Property feeShiGu As Decimal = 0
    Public Property feeViolation As Decimal = 0
    Public Property endDate As DateTime = Now
    Public Property startDate As DateTime = Now
    Public Property vehicleNo As String = ""
    ''' <summary>
    ''' This total is likewise rebuilt from the seven category properties on every read.
    ''' </summary>
    Public Property totalFee As Decimal
        Get
            Return feeFuel + feeOther + feeRoadBridge + feeShiGu + feeViolation + feeWeiXiuNormal + feeWeiXiuShiGu
        End Get
        Set(ByVal value As Decimal)
            totalFeeValue = value
        End Set
    End Property
End Class
