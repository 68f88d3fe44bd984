' Builds a per-vehicle report that splits sensor readings over a date range into working and
' not-working periods, with distance, duration, fuel use and fuel added for each. The
' connection-string GetReport opens a connection and hands it to the connection-based GetReport.
' That overload looks up each vehicle, loads its messages, and lets BatchStateChange cut them into
' runs of equal state via GetWorkState. GetReportDetail measures each run. The runs get addresses
' and are summed into a working total and a not-working total.
Imports NetLibrary
Imports CommonDll

Public Class ClassSensorWorkStateReportManager

    ''' <summary>
    ''' Opens the connection, disposes it when the delegated call returns, and returns Nothing after
    ''' logging any exception.
    ''' </summary>
    Public Shared Function GetReport(dbStr As String, vnoList As List(Of String), startDate As Date, endDate As Date, sensorType As EnumWorkStateSensorType, addrManager As ClassAddrManager, addrDbAddr As String, vehicleinfoManager As ClassVehicleInfoManager,
                                     planetManager As ClassPlanetDataManager) As List(Of ClassSensorWorkStateReportTotal)
        Try
            Using sqlConn = NetLibrary.ModuleSql.GetIDbConntion(dbStr)
                sqlConn.Open()
                Return GetReport(sqlConn, vnoList, startDate, endDate, sensorType, addrManager, addrDbAddr, vehicleinfoManager, planetManager)
            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWorkStateMultiReportManager_ GetReport")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Each vehicle number whose vehicle info is found adds exactly two totals, working first and
    ''' then not-working. Numbers with no vehicle info add nothing. Any exception discards the
    ''' partial list and returns Nothing.
    ''' </summary>
    Public Shared Function GetReport(sqlConn As IDbConnection, vnoList As List(Of String), startDate As Date, endDate As Date, sensorType As EnumWorkStateSensorType, addrManager As ClassAddrManager, addrDbAddr As String, vehicleinfoManager As ClassVehicleInfoManager,
                                     planetManager As ClassPlanetDataManager) As List(Of ClassSensorWorkStateReportTotal)
        Try
            Dim total = New List(Of ClassSensorWorkStateReportTotal)
            For Each vno In vnoList
                Dim vi = vehicleinfoManager.GetVehicleInfoByVno(vno, sqlConn, True, False, -1)
                If vi IsNot Nothing Then
                    Dim workTotal = New ClassSensorWorkStateReportTotal
                    Dim notWorkTotal = New ClassSensorWorkStateReportTotal
                    workTotal.beginDate = startDate     '工作 总计
                    workTotal.endDate = endDate
                    workTotal.sensorType = sensorType
                    workTotal.vehicleNo = vno
                    workTotal.workState = EnumWorkState.工作
                    notWorkTotal.beginDate = startDate  '未工作 总计
                    notWorkTotal.endDate = endDate
                    notWorkTotal.sensorType = sensorType
                    notWorkTotal.vehicleNo = vno
                    notWorkTotal.workState = EnumWorkState.未工作
                    Dim errMsg As String = ""
                    Dim smList = planetManager.GetPlanetDataByVehicleSn(vi.vehiclesn, sqlConn, startDate, endDate, errMsg, True, False, True, CType(1, NetLibrary.ModuleEnum.EnumTableStoreType))
                    ' With no messages, or no runs below, the pair is still added, carrying only
                    ' dates, sensor type, vehicle number and state, so the output keeps two rows
                    ' per found vehicle.
                    If smList Is Nothing Then
                        total.Add(workTotal)
                        total.Add(notWorkTotal)
                        Continue For
                    End If
                    Dim details = BatchStateChange(smList, sensorType, vno, vi)
                    If details Is Nothing Then
                        total.Add(workTotal)
                        total.Add(notWorkTotal)
                        Continue For
                    End If
                    ' The list from GetAddr replaces the details, and only the working total keeps
                    ' it as detailList.
                    details = ModulePublicFunction.GetAddr(details, addrManager, addrDbAddr)
                    workTotal.detailList = details
                    ' Each figure is a sum over the runs with matching state. For example, working
                    ' runs of 120 s and 300 s plus a not-working run of 60 s give iTime 420 and
                    ' 60.
                    workTotal.distance = details.Where(Function(smrd) smrd.workState = EnumWorkState.工作).Sum(Function(smrd) smrd.distance)
                    workTotal.iTime = details.Where(Function(smrd) smrd.workState = EnumWorkState.工作).Sum(Function(smrd) smrd.iTime)
                    workTotal.oil = details.Where(Function(smrd) smrd.workState = EnumWorkState.工作).Sum(Function(smrd) smrd.oil)
                    workTotal.oilAdd = details.Where(Function(smrd) smrd.workState = EnumWorkState.工作).Sum(Function(smrd) smrd.oilAdd)
                    notWorkTotal.distance = details.Where(Function(smrd) smrd.workState = EnumWorkState.未工作).Sum(Function(smrd) smrd.distance)
                    notWorkTotal.iTime = details.Where(Function(smrd) smrd.workState = EnumWorkState.未工作).Sum(Function(smrd) smrd.iTime)
                    notWorkTotal.oil = details.Where(Function(smrd) smrd.workState = EnumWorkState.未工作).Sum(Function(smrd) smrd.oil)
                    notWorkTotal.oilAdd = details.Where(Function(smrd) smrd.workState = EnumWorkState.未工作).Sum(Function(smrd) smrd.oilAdd)
                    total.Add(workTotal)
                    total.Add(notWorkTotal)
                End If
            Next
            Return total
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassWorkStateMultiReportManager_ GetReport")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Picks the message value that matches the sensor type; a numbered sensor and its paired door
    ''' read the same value (first sensor and front door both use ps1). Types not listed return 未工作.
    ''' </summary>
    Public Shared Function GetWorkState(sensorType As EnumWorkStateSensorType, curSm As ClassSendMsg) As EnumWorkState
        Dim nowWorkState = EnumWorkState.未工作
        Select Case sensorType
            Case EnumWorkStateSensorType.ACC
                nowWorkState = curSm.IsPowerOn
            Case EnumWorkStateSensorType.一路传感器, EnumWorkStateSensorType.前门
                nowWorkState = curSm.ps1
            Case EnumWorkStateSensorType.二路传感器, EnumWorkStateSensorType.中门
                nowWorkState = curSm.ps2
            Case EnumWorkStateSensorType.三路传感器, EnumWorkStateSensorType.后门
                nowWorkState = curSm.ps3
            Case EnumWorkStateSensorType.四路传感器, EnumWorkStateSensorType.驾驶室门
                nowWorkState = curSm.ps4
        End Select
        Return nowWorkState
    End Function

    ''' <summary>
    ''' Returns Nothing for a null or empty list or after a logged exception. Otherwise it gives one
    ''' detail per run of equal state, in message order.
    ''' </summary>
    Public Shared Function BatchStateChange(smList As List(Of ClassSendMsg), sensorType As EnumWorkStateSensorType, vno As String, vi As ClassVehicleInfo) As List(Of ClassSensorWorkStateReportDetail)
        Try


            If smList Is Nothing OrElse smList.Count = 0 Then
                Return Nothing
            End If
            Dim i As Integer = 0
            Dim preChangeIndex = 0
            Dim preState = GetWorkState(sensorType, smList(0))
            Dim detailList = New List(Of ClassSensorWorkStateReportDetail)
            ' Example states W W N N N W at indices 0–5. At i=2 the run 0–1 is emitted, ending at
            ' message 2. At i=5 the run 2–4 is emitted, ending at message 5. So each run's end
            ' time is the first message of the next run.
            While i < smList.Count
                Dim curSm = smList(i)
                Dim nowState = GetWorkState(sensorType, curSm)
                If nowState <> preState Then
                    ' i is passed as the exclusive end, so the run's message range is
                    ' preChangeIndex..i-1.
                    Dim swrd = GetReportDetail(smList(preChangeIndex), curSm, smList, vi, i, preChangeIndex, sensorType, preState)
                    detailList.Add(swrd)
                    preState = nowState
                    preChangeIndex = i
                End If
                i += 1
            End While
            ' After the loop i equals smList.Count, which exceeds preChangeIndex, so the last run
            ' (from the final change to the last message) is emitted here.
            If preChangeIndex <> i Then
                Dim curSm = smList(i - 1)
                Dim swrd = GetReportDetail(smList(preChangeIndex), curSm, smList, vi, i, preChangeIndex, sensorType, preState)
                detailList.Add(swrd)
            End If
            Return detailList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchStateChange")
        End Try
        Return Nothing
    End Function

    Private Shared Function GetReportDetail(fstSm As ClassSendMsg, curSm As ClassSendMsg, smList As List(Of ClassSendMsg), vi As ClassVehicleInfo, i As Integer, preChangeIndex As Integer, sensorType As EnumWorkStateSensorType, preState As EnumWorkState) As ClassSensorWorkStateReportDetail
        ' Oil readings are scaled by tankSize when positive, otherwise by fullCostOil.
        Dim tanksize As Decimal = IIf(vi.tankSize > 0, vi.tankSize, vi.fullCostOil)
        Dim swrd = New ClassSensorWorkStateReportDetail
        With swrd
            .beginDate = fstSm.MyRecDate
            Dim relList As List(Of ClassSendMsg)
            relList = smList.GetRange(preChangeIndex, i - preChangeIndex)
            ' Past index 5 the range is extended one message back, so distance and oil change
            ' start from the last reading of the previous run. Example: preChangeIndex 10, i 15
            ' turns 10..14 into 9..14.
            If preChangeIndex > 5 Then
                relList = smList.GetRange(preChangeIndex - 1, i - preChangeIndex + 1)
            End If
            If relList.Count > 0 Then
                ' Multiply by 100, convert with CLng (round to nearest, ties to even), divide by
                ' 100. For example 12.345 becomes 1234.5, then 1234, then 12.34.
                .distance = (CLng(ModuleMapx.GetDistance(relList) * 100) \ 1) / 100
                ' Fuel change is last reading minus first reading. Only a rise (positive) leads to
                ' jump-point analysis; a fall or no change keeps this difference.
                .oil = (CLng((relList.Last.Oil - relList.First.Oil) * tanksize * 100) \ 1) / 100
                If .oil > 0 Then
                    ' Both branches below perform the same steps whatever the run's state.
                    If preState = EnumWorkState.工作 Then
                        '找跳变点 跳变点至少前后5分钟
                        Dim isIgnore = False
                        If preChangeIndex > 5 Then
                            ' For jump detection the window widens to five messages before the
                            ' run. Example: preChangeIndex 10, i 15 gives range 5..14. Runs
                            ' starting at index 5 or less keep the unextended range.
                            relList = smList.GetRange(preChangeIndex - 5, i - preChangeIndex + 5)
                        End If
                        Dim jumpList = ClassBatchOilByCross.GetJumpPoint(relList, 0.05, isIgnore, vi.tankSize)
                        If jumpList IsNot Nothing AndAlso jumpList.Count > 0 Then
                            ' When jump points are found, oil becomes the summed TotalAddOil of
                            ' normal-decrease points and oilAdd that of normal-increase points,
                            ' both scaled and rounded. With no jump points, oil keeps the positive
                            ' difference and oilAdd stays unset.
                            .oil = (CLng(jumpList.Where(Function(ei) ei.OilState = EnumOilState.正常减少).Sum(Function(ei) ei.TotalAddOil) * tanksize * 100) \ 1) / 100
                            .oilAdd = (CLng(jumpList.Where(Function(ei) ei.OilState = EnumOilState.正常增加).Sum(Function(ei) ei.TotalAddOil) * tanksize * 100) \ 1) / 100
                            If .oilAdd > 0 AndAlso .oil = 0 Then
                                ' With fuel added but no decrease, oil becomes last reading minus
                                ' the window maximum, which is zero or negative because the
                                ' maximum is at least the last reading.
                                Dim maxOil As Decimal = relList.Max(Function(sm) sm.Oil)
                                .oil = (CLng((relList.Last.Oil - maxOil) * tanksize * 100) \ 1) / 100
                            End If
                        End If
                    Else
                        '找跳变点 跳变点至少前后5分钟
                        Dim isIgnore = False
                        If preChangeIndex > 5 Then
                            ' Same widening as the working branch, e.g. preChangeIndex 8, i 12
                            ' gives range 3..11.
                            relList = smList.GetRange(preChangeIndex - 5, i - preChangeIndex + 5)
                        End If
                        Dim jumpList = ClassBatchOilByCross.GetJumpPoint(relList, 0.05, isIgnore, vi.tankSize)
                        If jumpList IsNot Nothing AndAlso jumpList.Count > 0 Then
                            .oil = (CLng(jumpList.Where(Function(ei) ei.OilState = EnumOilState.正常减少).Sum(Function(ei) ei.TotalAddOil) * tanksize * 100) \ 1) / 100
                            .oilAdd = (CLng(jumpList.Where(Function(ei) ei.OilState = EnumOilState.正常增加).Sum(Function(ei) ei.TotalAddOil) * tanksize * 100) \ 1) / 100
                            If .oilAdd > 0 AndAlso .oil = 0 Then
                                Dim maxOil As Decimal = relList.Max(Function(sm) sm.Oil)
                                .oil = (CLng((relList.Last.Oil - maxOil) * tanksize * 100) \ 1) / 100
                            End If
                        End If
                    End If
                End If
            End If
            ' curSm is the first message of the next state or the final message, so adjacent runs
            ' share a boundary timestamp.
            .endDate = curSm.MyRecDate
            .startSm = fstSm
            .endSm = curSm


            .sensorType = sensorType
            .vehicleNo = vi.VehicleNO
            .workState = preState
            ' Whole seconds between begin and end; 08:00:00 to 08:05:30 gives 330.
            .iTime = DateAndTime.DateDiff(DateInterval.Second, .beginDate, .endDate)
        End With
        Return swrd
    End Function

End Class
