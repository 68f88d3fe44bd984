' Turns a time-ordered list of vehicle position and weight records into transport, stop and alarm
' log entries. BatchWeightReport smooths the records, splits them at the weight jump points found
' by ClassBatchWeightByCross, and builds one log per segment. BatchSpeedChange takes another path.
' It clears short or slow moving stretches, then walks the speed transitions and raises
' RunOverEvent and StopOverEvent. The handlers for those events, in this class, average each
' stretch's weights and raise RunOverReport, StopOverReport or WeightDownAlert, whose handlers
' append ClassTransLog entries to the transLogList passed along every event. The average weight of
' the last valid run travels between events through a ByRef parameter.
Imports WindowsControlLibrary.Mapx
Imports NetLibrary.Mapx
Imports NetLibrary
Imports CommonDll
''' <summary>
''' 批量称重报表
''' </summary>
''' <remarks></remarks>
Public Class ClassBatchWeightReport
    ''' <summary>
    ''' Address database string handed to GetAddr when BatchWeightReport resolves zone names; no
    ''' other member reads it.
    ''' </summary>
    Private _addrDbStr As String
    ''' <summary>
    ''' Address manager handed to GetAddr together with _addrDbStr.
    ''' </summary>
    Private _addrManager As ClassAddrManager
    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <param name="addrDbStr">地址库字符串</param>
    ''' <param name="addrManager">地址管理类</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal addrDbStr As String, ByVal addrManager As ClassAddrManager)
        Me._addrDbStr = addrDbStr
        Me._addrManager = addrManager
    End Sub
    ''' <summary>
    ''' 获取重量K值
    ''' </summary>
    ''' <param name="sm1"></param>
    ''' <param name="sm2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetKValueWeight(ByVal sm1 As ClassSendMsg, ByVal sm2 As ClassSendMsg) As Decimal
        ' Returns the weight slope, in weight units per second, between two records. Calling it
        ' with the arguments swapped gives the same slope, because the time difference and the
        ' weight difference both change sign.
        Dim dValue As Decimal
        Dim tSecond As Decimal = CDec(DateDiff(DateInterval.Second, sm1.MyRecDate, sm2.MyRecDate))
        ' A time difference of zero seconds would divide by zero, so 1 is returned instead of a
        ' slope.
        If tSecond = 0 Then
            dValue = 1
        Else
            dValue = (sm2.weight - sm1.weight) / tSecond
        End If
        Return dValue
    End Function
    ''' <summary>
    ''' 获取速度K值
    ''' </summary>
    ''' <param name="sm1"></param>
    ''' <param name="sm2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetKValueSpeed(ByVal sm1 As ClassSendMsg, ByVal sm2 As ClassSendMsg) As Decimal
        Dim dValue As Decimal
        Dim tSecond As Decimal = CDec(DateDiff(DateInterval.Second, sm1.MyRecDate, sm2.MyRecDate))
        If tSecond = 0 Then
            dValue = 1
        Else
            ' Same scheme as GetKValueWeight, applied to MyRecSpeed; e.g. speeds 20 and 35
            ' recorded 5 seconds apart give 3, and a zero time gap gives 1.
            dValue = (CDec(sm2.MyRecSpeed) - CDec(sm1.MyRecSpeed)) / tSecond
        End If
        Return dValue
    End Function
    ''' <summary>
    ''' 获取批量称重日志列表
    ''' </summary>
    ''' <param name="vi"></param>
    ''' <param name="smList"></param>
    ''' <param name="isEnableNiHe"></param>
    ''' <param name="filterValue"></param>
    ''' <param name="niHeNum"></param>
    ''' <param name="zoneList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BatchWeightReport(ByVal vi As ClassVehicleInfo, ByRef smList As List(Of ClassSendMsg), ByVal isEnableNiHe As Boolean, ByVal filterValue As Decimal, ByVal niHeNum As Integer, ByVal zoneList As List(Of MMLine)) As List(Of ClassTransLog)
        Dim listRtn As New List(Of ClassTransLog)
        Dim i As Integer = 0
        ' The upper bound is evaluated once, when the loop starts, so records inserted below shift
        ' the tail without extending how far i goes. Each pass looks at a record, its successor
        ' and, when there is one, the record after that.
        For i = 0 To smList.Count - 1 - 1
            NetLibrary.Mapx.ModuleMapx.CorrectLngLat(0, smList(i).MyRecLongtitude, smList(i).MyRecLatitude)

            Dim sm1 As ClassSendMsg = smList(i)
            Dim sm2 As ClassSendMsg = smList(i + 1)
            ' Gap filling applies only when the earlier record of the pair is stationary.
            If sm1.MyRecSpeed = 0 Then
                ' A stop that is reported once and then stays silent for more than 600 seconds
                ' gets a copy of sm1 dated 600 seconds later; e.g. sm1 at t and sm2 at t+1500 s
                ' insert a copy at t+600 s between them.
                If DateDiff(DateInterval.Second, sm1.MyRecDate, sm2.MyRecDate) > 10.0# * 60.0# Then
                    Dim msgNew As ClassSendMsg = DeepCopyByReflect(Of ClassSendMsg)(sm1, "")
                    msgNew.MyRecDate = DateAdd(DateInterval.Second, 10.0# * 60.0#, sm1.MyRecDate)
                    smList.Insert(i + 1, msgNew)
                End If
                ' sm2 still refers to the original next record, even if a copy was just inserted
                ' at i+1.
                Dim dDelta As Double = Math.Abs(sm1.weight - sm2.weight)
                If sm1.weight <> 0 Then
                    ' A weight change of more than 10% between two stationary records inserts a
                    ' copy of sm2 dated halfway between them; e.g. 1000 then 1200 gives 0.2, so a
                    ' copy weighing 1200 goes in. Because it is inserted at i+1, it lands ahead of
                    ' any copy inserted just above.
                    If dDelta / sm1.weight > 0.1 Then
                        Dim MsgNew As ClassSendMsg = DeepCopyByReflect(Of ClassSendMsg)(sm2, "")
                        MsgNew.MyRecDate = DateAdd(DateInterval.Second, DateDiff(DateInterval.Second, sm1.MyRecDate, sm2.MyRecDate) / 2.0#, sm1.MyRecDate)
                        smList.Insert(i + 1, MsgNew)
                    End If
                End If
            End If
            ' Smoothing needs a third record, so the pair at the end of the list is left as it is.
            If i < smList.Count - 2 Then
                Dim sm3 As ClassSendMsg = smList(i + 2)

                Dim dK1, dK2 As Decimal
                ' dK1 and dK2 are the slopes into and out of the middle record. A product of zero
                ' or below means a reversal or a flat side, and the middle weight is replaced by
                ' the mean of its neighbours; e.g. weights 1000, 1500 and 1100 at 10 s steps give
                ' 50 and -40, so the middle becomes 1050.
                dK1 = GetKValueWeight(sm2, sm1)
                dK2 = GetKValueWeight(sm3, sm2)
                ''如果变化方向相反 取平均值
                If dK1 * dK2 <= 0 Then
                    ' The write goes to whatever record now sits at i+1. That is an inserted copy
                    ' when an insert happened above, while sm2 keeps its own value.
                    smList(i + 1).weight = (sm1.weight + sm3.weight) / 2.0#
                End If
                ' Speed gets the same reversal test and averaging as weight.
                dK1 = GetKValueSpeed(sm2, sm1)
                dK2 = GetKValueSpeed(sm3, sm2)
                ''如果速度变化方向相反,取平均值
                If dK1 * dK2 <= 0 Then
                    smList(i + 1).MyRecSpeed = (sm1.MyRecSpeed + sm3.MyRecSpeed) / 2.0#
                End If
            End If

        Next

        i = 0
        ' The filtered list replaces smList, and because smList is ByRef the caller receives it
        ' too; the filter parameter here is always 9.
        smList = GetKFilterWeight(smList, 9)

        Dim cm1 As ClassBatchWeightByCross = (New ClassBatchWeightByCross())
        ' Jump detection works from vi.loadWeight scaled by 1000: 1% of that is the second
        ' argument and all of it the last; e.g. a loadWeight of 30 gives 300 and 30000.
        Dim extendInfoReportList As List(Of ClassExtendInfoReport) = cm1.GetJumpPoint(smList, vi.loadWeight * 0.01 * 1000.0#, True, vi.loadWeight * 1000D)

        Dim extendInfoReportList2 As New List(Of ClassExtendInfoReport)

        i = 0
        ' When jump points exist, the first and last records are wrapped as entries whose Pre and
        ' Cur are the same record, and these are added at both ends. So n jump points give n+2
        ' entries and n+1 segments covering the list from start to end. With no jump points the
        ' list stays empty and no log is produced.
        If extendInfoReportList.Count > 0 Then
            Dim firstExtendInfoReport As New ClassExtendInfoReport
            firstExtendInfoReport.CurExtendInfo = smList.First
            firstExtendInfoReport.PreExtendInfo = smList.First
            firstExtendInfoReport.VehicleNo = extendInfoReportList(0).VehicleNo
            extendInfoReportList.Insert(0, firstExtendInfoReport)

            Dim firstExtendInfoReport2 As New ClassExtendInfoReport
            firstExtendInfoReport2.CurExtendInfo = smList.Last
            firstExtendInfoReport2.PreExtendInfo = smList.Last
            firstExtendInfoReport2.VehicleNo = extendInfoReportList.Last.VehicleNo
            extendInfoReportList.Add(firstExtendInfoReport2)
        End If
        ' Each neighbouring pair of entries yields one log entry.
        While i < extendInfoReportList.Count - 1

            Dim info1, info2 As ClassExtendInfoReport
            info1 = extendInfoReportList(i)
            info2 = extendInfoReportList(i + 1)
            Dim ld As ClassTransLogDetails = New ClassTransLogDetails

            Dim eir As New ClassExtendInfoReport
            ' The segment runs from the Cur record of the earlier entry to the Pre record of the
            ' later one; for the added end entries, these are the first and last records of
            ' smList.
            eir.PreExtendInfo = info1.CurExtendInfo
            eir.CurExtendInfo = info2.PreExtendInfo
            eir.VehicleNo = info1.VehicleNo


            Dim preSm As ClassSendMsg = eir.PreExtendInfo
            Dim CurSm As ClassSendMsg = eir.CurExtendInfo
            ld = New ClassTransLogDetails
            With ld
                .inDate = preSm.MyRecDate
                .outDate = CurSm.MyRecDate
                .createDate = Now
                .inOil = preSm.Oil
                .outOil = CurSm.Oil
                ' inWeight and outWeight both hold the change in weight across the segment, which
                ' can be negative.
                .inWeight = CDec(CurSm.weight - preSm.weight)
                .outWeight = CDec(CurSm.weight - preSm.weight)
                .runIndex = 0
                .transLogIndex = 0
                .sn = 0
                .zoneName = ""
                .lng = preSm.MyRecLongtitude
                .lat = preSm.MyRecLatitude
                .endLng = CurSm.MyRecLongtitude
                .endLat = CurSm.MyRecLatitude

                ' GetAddr returns a details object whose zone names are copied back below, and the
                ' end coordinates are set again after the call.
                ld = GetAddr(ld, Me._addrManager, Me._addrDbStr, zoneList, True)
                .endZoneName = ld.endZoneName
                .endLng = CurSm.MyRecLongtitude
                .endLat = CurSm.MyRecLatitude
                .distance = eir.TotalDistance

                Dim dSecond As Long = DateDiff(DateInterval.Second, preSm.MyRecDate, CurSm.MyRecDate)

                .zoneName = ld.zoneName
            End With
            Dim tlg As New ClassTransLog
            With tlg
                .createDate = Now
                .loadDate = ld.inDate
                .loadSite = ld.endZoneName

                .loadLat = ld.lat
                .loadLng = ld.lng
                .unloadLng = ld.endLng
                .unloadLat = ld.endLat

                .logDetails.Add(ld)
                .logType = EnumTransLogLogType.运输日志
                .materialDensity = 0
                .materialName = ""
                ' sn is the count before adding, so it equals the entry's position in listRtn.
                .sn = listRtn.Count
                .totalPrice = 0
                .totalSize = 0
                .totalTime = DateDiff(DateInterval.Minute, ld.outDate, ld.inDate)

                .unloadDate = ld.outDate
                .unLoadSite = ld.zoneName
                .vehicleNo = vi.VehicleNO
                ' With a single detail, Max is that detail's inWeight, so the weight field becomes
                ' the change divided by 1000 with two decimals; e.g. 12345 becomes 12.35.
                .weight = ((From ldt As ClassTransLogDetails In .logDetails Select ldt.inWeight).Max / 1000).ToString("f2")
                .distance = ld.distance.ToString("f2")
                ' The entry stays a transport log only if the unloading point lies inside at least
                ' one zone polygon. Otherwise, including when zoneList is empty, it becomes an
                ' alarm point.
                Dim isInZone = False
                For Each y As MMLine In zoneList
                    If y.IsPointInPolyGon(New MMapPoint(.unloadLng, .unloadLat)) = True Then
                        isInZone = True
                    End If
                Next
                If isInZone = True Then
                    .logType = EnumTransLogLogType.运输日志
                Else
                    .logType = EnumTransLogLogType.异常报警点
                End If
            End With

            listRtn.Add(tlg)
            i += 1
        End While

        ' Weights are rounded to two decimals through their text form, and negative values are
        ' clamped to 0; e.g. -3.456 becomes -3.46 and then 0. This runs after the logs are built,
        ' so it changes only the list the caller gets back.
        If smList IsNot Nothing Then
            For Each y In smList
                y.weight = y.weight.ToString("f2")
                If y.weight < 0 Then y.weight = 0
            Next
        End If

        Return listRtn
    End Function
    ''' <summary>
    ''' Raised by BatchSpeedChange when a moving record is followed by a stopped one, with the
    ''' record list as sender. valideRunValue is ByRef, so the handler's update reaches
    ''' BatchSpeedChange and from there the next run.
    ''' </summary>
    Event RunOverEvent(ByRef sender As Object, ByVal preChangeIndex As Integer, ByVal curIndex As Integer, ByVal isEnableNiHe As Boolean, ByVal niHeNum As Integer, ByVal vi As ClassVehicleInfo, ByVal transLogList As List(Of ClassTransLog), ByRef valideRunValue As Decimal, ByRef lastValideRunIndex As Integer)
    ''' <summary>
    ''' Raised by BatchSpeedChange when a stopped record is followed by a moving one; it covers the
    ''' stop from preChangeIndex to curIndex.
    ''' </summary>
    Event StopOverEvent(ByVal sender As Object, ByVal preChangeIndex As Integer, ByVal curIndex As Integer, ByVal isEnableNiHe As Boolean, ByVal niHeNum As Integer, ByVal vi As ClassVehicleInfo, ByVal transLogList As List(Of ClassTransLog))
    ''' <summary>
    ''' Raised by the RunOverEvent handler with the records of one run and their averaged weight;
    ''' when isValide is False the report handler ignores it.
    ''' </summary>
    Event RunOverReport(ByRef sender As Object, ByVal runningSmList As List(Of ClassSendMsg), ByVal preChangeIndex As Integer, ByVal curIndex As Integer, ByVal avgWeight As Decimal, ByVal isValide As Boolean, ByVal isEnableNiHe As Boolean, ByVal niHeNum As Integer, ByVal vi As ClassVehicleInfo, ByVal transLogList As List(Of ClassTransLog), ByVal valideRunValue As Decimal, ByVal lastValideRunIndex As Integer)
    ''' <summary>
    ''' Raised by the StopOverEvent handler with the stop's records, the index of the first record
    ''' more than one minute into the stop, and the load status found.
    ''' </summary>
    Event StopOverReport(ByVal sender As Object, ByVal stoppingSmList As List(Of ClassSendMsg), ByVal preChangeIndex As Integer, ByVal curIndex As Integer, ByVal actTimeIndex As Integer, ByVal avgWeight As Decimal, ByVal isValide As Boolean, ByVal isEnableNiHe As Boolean, ByVal niHeNum As Integer, ByVal loadStatus As EnumWeightLoadStatus, ByVal vi As ClassVehicleInfo, ByVal transLogList As List(Of ClassTransLog))

    ''' <summary>
    ''' Raised by the StopOverEvent handler when the weight at the end of a stop is more than 8%
    ''' below the weight shortly after the stop began.
    ''' </summary>
    Event WeightDownAlert(ByVal sender As Object, ByVal stoppingSmList As List(Of ClassSendMsg), ByVal preChangeIndex As Integer, ByVal curIndex As Integer, ByVal actTimeIndex As Integer, ByVal avgWeight As Decimal, ByVal isValide As Boolean, ByVal isEnableNiHe As Boolean, ByVal niHeNum As Integer, ByVal loadStatus As EnumWeightLoadStatus, ByVal vi As ClassVehicleInfo, ByVal transLogList As List(Of ClassTransLog))
    ''' <summary>
    ''' 批量过滤低速度
    ''' </summary>
    ''' <param name="smList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BatchFilterLowSpeed(ByVal smList As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
        ' An empty list is returned as it is. Otherwise the list is changed in place and the same
        ' instance is returned.
        If smList.Count < 1 Then Return smList

        Dim i As Integer = 0
        ' Only a stopped record starts a search, so a moving stretch before the first zero speed
        ' is never examined.
        For i = 0 To smList.Count - 1
            If smList.Item(i).MyRecSpeed = 0 Then
                Dim haveSpeedIndex As Integer = GetNextHaveSpeed(smList, i)
                ' No moving record follows this point, so nothing is left to filter.
                If (-1 = haveSpeedIndex) Then Exit For
                ' The moving stretch runs from haveSpeedIndex up to, but not including, the next
                ' stopped record.
                Dim haveZeroSpeedIndex As Integer = GetNextHaveZeroSpeed(smList, haveSpeedIndex)

                If (-1 <> haveZeroSpeedIndex) Then
                    ''重新计算速度
                    If IsSpeedLowAndShort(smList, haveSpeedIndex, haveZeroSpeedIndex) = True Then
                        For j As Integer = haveSpeedIndex To haveZeroSpeedIndex - 1
                            smList(j).MyRecSpeed = 0
                        Next
                        ' Changing i inside a For loop is allowed in VB. Next then resumes
                        ' at the zero-speed record that closed the stretch.
                        i = haveZeroSpeedIndex - 1
                    Else
                        i = haveZeroSpeedIndex - 1
                    End If

                Else
                    ' A moving stretch that runs to the end of the list is kept. i jumps to its
                    ' start, and the remaining passes find no zero speed.
                    i = haveSpeedIndex

                End If
            End If
        Next

        Return smList
    End Function
    ''' <summary>
    ''' 速度点是是否处于低速和时间短
    ''' </summary>
    ''' <param name="smList"></param>
    ''' <param name="startIndex"></param>
    ''' <param name="endIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsSpeedLowAndShort(ByVal smList As List(Of ClassSendMsg), ByVal startIndex As Integer, ByVal endIndex As Integer) As Boolean
        ' A stretch of fewer than 6 records counts as short whatever its speeds; e.g. a start of 4
        ' and a closing zero at 9 give 5, so True.
        If endIndex - startIndex < 6 Then
            Return True
        Else
            Dim i As Integer
            Dim isOverSpeed As Boolean = False
            ' A longer stretch counts as low only if no record exceeds 10; e.g. eight records
            ' peaking at 9 return True, and a single record at 11 makes it False.
            For i = startIndex To endIndex - 1
                If smList(i).MyRecSpeed > 10 Then
                    isOverSpeed = True
                End If
            Next
            Return Not isOverSpeed
        End If
    End Function

    ''' <summary>
    ''' 获取下一个0速度点
    ''' </summary>
    ''' <param name="smList"></param>
    ''' <param name="startIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNextHaveZeroSpeed(ByVal smList As List(Of ClassSendMsg), ByVal startIndex As Integer) As Integer
        Dim i As Integer
        ' The search starts at startIndex inclusive and returns -1 when no stopped record follows,
        ' including when startIndex is past the end.
        For i = startIndex To smList.Count - 1
            If smList(i).MyRecSpeed = 0 Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' 获取下一个有速度的点
    ''' </summary>
    ''' <param name="smList"></param>
    ''' <param name="startIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNextHaveSpeed(ByVal smList As List(Of ClassSendMsg), ByVal startIndex As Integer) As Integer
        Dim i As Integer
        ' Same scan as GetNextHaveZeroSpeed, looking for the first nonzero speed instead.
        For i = startIndex To smList.Count - 1
            If smList(i).MyRecSpeed <> 0 Then
                Return i
            End If
        Next
        Return -1
    End Function


    ''' <summary>
    ''' 批量速度变化
    ''' </summary>
    ''' <param name="smList"></param>
    ''' <param name="isEnableNiHe"></param>
    ''' <param name="niHeNum"></param>
    ''' <param name="vi"></param>
    ''' <param name="transLogList"></param>
    ''' <remarks></remarks>
    Public Sub BatchSpeedChange(
        ByRef smList As List(Of ClassSendMsg),
        ByVal isEnableNiHe As Boolean,
        ByVal niHeNum As Integer,
        ByVal vi As ClassVehicleInfo,
        ByVal transLogList As List(Of ClassTransLog))
        Try
            ' Nothing is reported for a null list.
            If smList Is Nothing Then Exit Sub
            ' Short or slow moving stretches become stops first, so the transitions below see only
            ' runs that IsSpeedLowAndShort rejected.
            smList = BatchFilterLowSpeed(smList)

            Dim i As Integer = 0
            ' lastIndex marks the previous transition; -1 means none yet, and the handlers read it
            ' as index 0.
            Dim lastIndex As Integer = -1 ''上一个索引
            Dim isRunOver As Boolean = False '是否行驶结束？

            ' Weight averaged over the last valid run. The RunOverEvent handler writes it through
            ' its ByRef parameter, and it stays -1 until the first valid run.
            Dim valideRunValue As Decimal = -1 ''有效运行值
            ' At each stop end this takes the old lastIndex, the last moving record of the
            ' previous run (-1 at the first stop). The run report uses it as the loading point.
            Dim lastValideRunIndex As Integer = 0 ''上一个有效运行值
            Dim sm2 As ClassSendMsg
            For i = 0 To smList.Count - 1 - 1
                Dim sm1 As ClassSendMsg = smList(i)
                sm2 = smList(i + 1)
                '开始停车
                If sm1.MyRecSpeed = 0 Then
                    If sm2.MyRecSpeed <> 0 Then
                        ' The stop spans from the previous transition to i, its last stopped
                        ' record.
                        RaiseEvent StopOverEvent(smList, lastIndex, i, isEnableNiHe, niHeNum, vi, transLogList)
                        lastValideRunIndex = lastIndex
                        lastIndex = i
                        isRunOver = True
                    End If

                Else
                    '开始行驶
                    If sm2.MyRecSpeed = 0 Then
                        ' The run spans from the previous transition to i, its last moving record,
                        ' and the handler may update valideRunValue.
                        RaiseEvent RunOverEvent(smList, lastIndex, i, isEnableNiHe, niHeNum, vi, transLogList, valideRunValue, lastValideRunIndex)
                        lastIndex = i
                        isRunOver = False

                    End If

                End If
            Next

            ' After a completed For loop, i is one past the last value visited, here
            ' smList.Count - 1. On an empty list the loop never runs and i stays 0. The
            ' trailing stretch is reported by the kind of the last transition. With no
            ' transitions at all, the whole list is reported as one stop, or as one run when
            ' its last record is moving.
            If lastIndex <> i Then
                If isRunOver = False AndAlso smList(i).MyRecSpeed = 0 Then
                    RaiseEvent StopOverEvent(smList, lastIndex, i, isEnableNiHe, niHeNum, vi, transLogList)
                Else
                    RaiseEvent RunOverEvent(smList, lastIndex, i, isEnableNiHe, niHeNum, vi, transLogList, valideRunValue, lastValideRunIndex)
                End If
            End If
            ' The whole list is weight-filtered only after all events, so the handlers saw
            ' unfiltered weights. The filtered list reaches the caller through the ByRef
            ' parameter.
            If (isEnableNiHe = True) Then
                smList = GetKFilterWeight(smList, niHeNum)
            End If
        Catch ex As Exception
            ' Any exception ends the walk and is logged as Critical without rethrowing, so
            ' transLogList keeps the entries added before it.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSpeedChange")
        End Try
    End Sub

    ''' <summary>
    ''' 行驶结束
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="preChangeIndex"></param>
    ''' <param name="curIndex"></param>
    ''' <remarks></remarks>
    Private Sub ClassBatchWeightReport_RunOverEvent(ByRef sender As Object, ByVal preChangeIndex As Integer, ByVal curIndex As Integer, ByVal isEnableNiHe As Boolean, ByVal niHeNum As Integer, ByVal vi As ClassVehicleInfo, ByVal transLogList As List(Of ClassTransLog), ByRef valideRunValue As Decimal, ByRef lastValideRunIndex As Integer) Handles Me.RunOverEvent
        Try
            ' -1 from BatchSpeedChange means no earlier transition, so the run starts at the first
            ' record.
            If preChangeIndex = -1 Then preChangeIndex = 0


            Dim smList As List(Of ClassSendMsg) = sender
            ' The copy holds curIndex - preChangeIndex + 2 records, reaching one past curIndex to
            ' take in the first stopped record; e.g. 3 and 10 give indexes 3 to 11.
            Dim tempSmList(curIndex - preChangeIndex + 2 - 1) As ClassSendMsg
            ' Near the end of the list the copy is cut to what the list holds; e.g. with 11
            ' records, 3 and 10 shrink it to 8 records, indexes 3 to 10.
            If tempSmList.Count > smList.Count - preChangeIndex Then
                ReDim Preserve tempSmList(smList.Count - preChangeIndex - 1)
            End If
            smList.CopyTo(preChangeIndex, tempSmList, 0, tempSmList.Length)
            ' A run needs at least six records at speed 20 or more. Otherwise it is reported as
            ' invalid and the report handler ignores it.
            Dim fstGt20Sm As List(Of ClassSendMsg) = (From sm As ClassSendMsg In tempSmList Select sm Where sm.MyRecSpeed >= 20).ToList
            If fstGt20Sm.Count < 6 Then
                RaiseEvent RunOverReport(smList, tempSmList.ToList, preChangeIndex, curIndex, 0, False, isEnableNiHe, niHeNum, vi, transLogList, valideRunValue, lastValideRunIndex)
                Exit Sub
            End If

            Dim avgSpan As New Decimal(0.01)
            If isEnableNiHe = True Then
                Dim smListTemp As New List(Of ClassSendMsg)
                ' The weight filter works on the copy only; smList keeps its weights.
                tempSmList = GetKFilterWeight(tempSmList.ToList, niHeNum).ToArray
            End If
            ' GetAvgListInArrayWeight groups the copy, with 6 and 0.01 as its parameters, and each
            ' group's mean weight feeds the total.
            Dim smListList As List(Of ClassSendMsg()) = GetAvgListInArrayWeight(tempSmList, 6, avgSpan)
            Dim totalWeight As New Decimal(0)
            Dim everyAvgWeight As New Decimal(0)
            Dim validMoveTime As Integer = 0
            For Each smArray As ClassSendMsg() In smListList
                Dim avgWeightInMove = CDec(0)
                If smArray.Length > 0 Then
                    Dim tempList = (From sma As ClassSendMsg In smArray Select sma.weight).ToList
                    If tempList.Count > 0 Then
                        avgWeightInMove = tempList.Average
                    End If

                End If

                ' An empty group adds 0 but still counts in validMoveTime; e.g. group means of
                ' 10000 and 10200 plus one empty group give (10000 + 10200 + 0) / 3 ≈ 6733.33.
                everyAvgWeight += avgWeightInMove

                validMoveTime += 1
            Next
            If validMoveTime > 0 Then
                Dim dValue = everyAvgWeight / validMoveTime
                RaiseEvent RunOverReport(smList, tempSmList.ToList, preChangeIndex, curIndex, dValue, True, isEnableNiHe, niHeNum, vi, transLogList, valideRunValue, lastValideRunIndex)
                ' The value is stored after the report is raised. So this run's report receives
                ' the previous run's value as its starting weight, and the next run receives this
                ' one.
                valideRunValue = dValue
            Else
                Dim dValue As Decimal = 0
                ' With no groups, the mean weight of the records at speed 20 or more is used
                ' instead.
                If fstGt20Sm.Count > 0 Then
                    Dim tempList = (From sma As ClassSendMsg In fstGt20Sm Select sma.weight).ToList
                    If tempList.Count > 0 Then
                        dValue = tempList.Average
                    End If

                End If

                RaiseEvent RunOverReport(smList, tempSmList.ToList, preChangeIndex, curIndex, dValue, True, isEnableNiHe, niHeNum, vi, transLogList, valideRunValue, lastValideRunIndex)
                valideRunValue = dValue
            End If
        Catch ex As Exception

            ' Errors are logged without rethrowing, and valideRunValue then keeps its earlier
            ' value.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBatchWeightReport_RunOverEvent")
        End Try
    End Sub
    ''' <summary>
    ''' 停车结束
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="preChangeIndex"></param>
    ''' <param name="curIndex"></param>
    ''' <remarks></remarks>
    Private Sub ClassBatchWeightReport_StopOverEvent(ByVal sender As Object, ByVal preChangeIndex As Integer, ByVal curIndex As Integer, ByVal isEnableNiHe As Boolean, ByVal niHeNum As Integer, ByVal vi As ClassVehicleInfo, ByVal transLogList As List(Of ClassTransLog)) Handles Me.StopOverEvent
        Try
            If preChangeIndex = -1 Then preChangeIndex = 0
            Dim smList As List(Of ClassSendMsg) = sender
            ' The copy covers preChangeIndex to curIndex inclusive; e.g. 3 and 10 give 8 records.
            Dim tempSmList(curIndex - preChangeIndex + 1 - 1) As ClassSendMsg
            smList.CopyTo(preChangeIndex, tempSmList, 0, tempSmList.Length)

            ' A stop of two records or fewer raises no report at all.
            If tempSmList.Count <= 2 Then Exit Sub

            Dim validSmList As New List(Of ClassSendMsg)
            Dim avgWeight As Decimal = 0
            If tempSmList.Count > 0 Then
                ' Zero and negative weights are left out of the average; if no weight is positive,
                ' the average stays 0.
                Dim tempList = (From sm As ClassSendMsg In tempSmList Where sm.weight > 0 Select sm.weight).ToList
                If tempList.Count > 0 Then
                    avgWeight = tempList.Average
                End If

            End If
            If isEnableNiHe = True Then
                ' With too few records for the filter, an invalid report is raised. validSmList
                ' then stays empty, so GetFstSmStopAf below finds nothing unless the duration
                ' check exits first.
                If tempSmList.Count < niHeNum Then
                    RaiseEvent StopOverReport(smList, tempSmList.ToList, preChangeIndex, curIndex, 0, avgWeight, False, isEnableNiHe, niHeNum, EnumWeightLoadStatus.未知, vi, transLogList)
                Else
                    validSmList = GetKFilterWeight(tempSmList.ToList, niHeNum)
                End If
            Else
                validSmList = tempSmList.ToList
            End If

            ' Both endpoints come from smList itself, so lstSm carries the unfiltered weight,
            ' while findSm comes from the possibly filtered validSmList.
            Dim fstSm As ClassSendMsg = smList(preChangeIndex)
            Dim lstSm As ClassSendMsg = smList(curIndex)

            ' A stop whose DateDiff in minutes is below 2 is reported as invalid.
            If DateDiff(DateInterval.Minute, fstSm.MyRecDate, lstSm.MyRecDate) < 2 Then
                RaiseEvent StopOverReport(smList, validSmList, preChangeIndex, curIndex, 0, avgWeight, False, isEnableNiHe, niHeNum, EnumWeightLoadStatus.未知, vi, transLogList)
                Exit Sub
            End If
            ' findIndex points to the first record more than one minute after the stop began,
            ' which skips the readings taken just after stopping.
            Dim findIndex As Integer = GetFstSmStopAf(validSmList, fstSm)
            If findIndex = -1 Then
                RaiseEvent StopOverReport(smList, validSmList, preChangeIndex, curIndex, 0, avgWeight, False, isEnableNiHe, niHeNum, EnumWeightLoadStatus.未知, vi, transLogList)
                Exit Sub
            End If
            Dim findSm As ClassSendMsg = validSmList(findIndex)
            ' The stretch from findSm to the last record must also reach two minutes.
            If DateDiff(DateInterval.Minute, findSm.MyRecDate, lstSm.MyRecDate) < 2 Then
                RaiseEvent StopOverReport(smList, validSmList, preChangeIndex, curIndex, 0, avgWeight, False, isEnableNiHe, niHeNum, EnumWeightLoadStatus.未知, vi, transLogList)
                Exit Sub
            End If
            ' Weight moving from below the stop average to above it counts as loading (装货), and
            ' the reverse as unloading (卸货); e.g. an average of 19000 with findSm at 20000 and the
            ' last record at 18000 is unloading.
            If findSm.weight < avgWeight AndAlso lstSm.weight > avgWeight Then
                RaiseEvent StopOverReport(smList, validSmList, preChangeIndex, curIndex, findIndex, avgWeight, True, isEnableNiHe, niHeNum, EnumWeightLoadStatus.装货, vi, transLogList)
            Else
                If findSm.weight > avgWeight AndAlso lstSm.weight < avgWeight Then
                    RaiseEvent StopOverReport(smList, validSmList, preChangeIndex, curIndex, findIndex, avgWeight, True, isEnableNiHe, niHeNum, EnumWeightLoadStatus.卸货, vi, transLogList)
                Else
                    RaiseEvent StopOverReport(smList, validSmList, preChangeIndex, curIndex, findIndex, avgWeight, False, isEnableNiHe, niHeNum, EnumWeightLoadStatus.未知, vi, transLogList)
                End If
                ' This check runs after both the unloading and the unknown case. A drop of more
                ' than 8% from findSm to the last record raises an alert; e.g. 20000 to 18000 is
                ' 10%. A last weight of 0 or below raises none.
                If lstSm.weight > 0 AndAlso findSm.weight > lstSm.weight Then
                    If (findSm.weight - lstSm.weight) / findSm.weight > 0.08 Then
                        RaiseEvent WeightDownAlert(smList, validSmList, preChangeIndex, curIndex, findIndex, avgWeight, True, isEnableNiHe, niHeNum, EnumWeightLoadStatus.未知, vi, transLogList)
                    End If
                End If

            End If

        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBatchWeightReport_StopOverEvent")
        End Try
    End Sub
    ''' <summary>
    ''' 获取第一个停车结束
    ''' </summary>
    ''' <param name="smList"></param>
    ''' <param name="fstSm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFstSmStopAf(ByVal smList As List(Of ClassSendMsg), ByVal fstSm As ClassSendMsg) As Integer
        Dim i As Integer = 0
        ' Returns the list position of the first record whose DateDiff in minutes from fstSm
        ' exceeds 1, or -1 when no record does or the list is empty.
        For Each sma As ClassSendMsg In smList
            If DateDiff(DateInterval.Minute, fstSm.MyRecDate, sma.MyRecDate) > 1 Then
                Return i
            End If
            i += 1
        Next
        Return -1
    End Function

    ''' <summary>
    ''' 获取下一个有效点
    ''' </summary>
    ''' <param name="smList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNextValideSm(ByVal smList As List(Of ClassSendMsg), ByVal beginIndex As Integer) As Integer
        ' Scans forward from beginIndex, inclusive, for a record whose GPS state is 有效, and
        ' returns -1 when there is none.
        For i As Integer = beginIndex To smList.Count - 1
            If smList(i).IsValideGpsInfo = EnumIsValideGps.有效 Then
                Return i
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' 获取前一个有效点
    ''' </summary>
    ''' <param name="smList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPreValideSm(ByVal smList As List(Of ClassSendMsg), ByVal beginIndex As Integer) As Integer
        Dim i As Integer
        ' A start past the end is pulled back to the last index; an empty list makes it -1 and the
        ' result -1.
        If beginIndex >= smList.Count Then
            beginIndex = smList.Count - 1
        End If
        i = beginIndex
        ' The scan stops before index 0, so a valid record found only at index 0 still gives -1.
        While i > 0

            If smList(i).IsValideGpsInfo = EnumIsValideGps.有效 Then

                Return i
            End If
            i -= 1
        End While
        Return -1
    End Function
    ''' <summary>
    ''' 行驶结束
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="runningSmList"></param>
    ''' <param name="preChangeIndex"></param>
    ''' <param name="curIndex"></param>
    ''' <param name="avgWeight"></param>
    ''' <remarks></remarks>
    Private Sub ClassBatchWeightReport_RunOverReport(ByRef sender As Object, ByVal runningSmList As List(Of ClassSendMsg), ByVal preChangeIndex As Integer, ByVal curIndex As Integer, ByVal avgWeight As Decimal, ByVal isValide As Boolean, ByVal isEnableNiHe As Boolean, ByVal niHeNum As Integer, ByVal vi As ClassVehicleInfo, ByVal transLogList As List(Of ClassTransLog), ByVal valideRunValue As Decimal, ByVal lastValideRunIndex As Integer) Handles Me.RunOverReport
        Try
            Dim orgSmList As List(Of ClassSendMsg) = sender
            Dim fstRunSm As ClassSendMsg = runningSmList(0)
            Dim lstRunSm As ClassSendMsg = runningSmList(runningSmList.Count - 1)


            ' Invalid runs produce no log.
            If isValide = False Then Exit Sub

            ' A fallback index is looked up only when an end record itself lacks a valid GPS
            ' state.
            Dim fstValideIndex As Integer = -1
            If fstRunSm.IsValideGpsInfo <> EnumIsValideGps.有效 Then
                fstValideIndex = GetNextValideSm(runningSmList, 0)
            End If
            Dim lstValideIndex As Integer = -1
            If lstRunSm.IsValideGpsInfo <> EnumIsValideGps.有效 Then
                lstValideIndex = GetPreValideSm(runningSmList, runningSmList.Count - 1)
            End If


            ' -1 from the first run maps to index 0.
            If lastValideRunIndex = -1 Then lastValideRunIndex = 0

            Dim ld As New ClassTransLogDetails
            Dim tlg As ClassTransLog
            With ld
                .inDate = fstRunSm.MyRecDate
                .outDate = lstRunSm.MyRecDate
                .createDate = Now
                .inOil = fstRunSm.Oil
                .outOil = lstRunSm.Oil
                ' inWeight is the previous run's average and outWeight this run's average.
                .inWeight = valideRunValue
                .outWeight = avgWeight
                .runIndex = 0
                .transLogIndex = 0
                .sn = 0
                ' The start point defaults to the record at lastValideRunIndex in the full list,
                ' where the previous run ended. It is replaced by this run's first valid record
                ' only when this run's first record is invalid.
                .lng = orgSmList(lastValideRunIndex).MyRecLongtitude
                .lat = orgSmList(lastValideRunIndex).MyRecLatitude
                .endLng = lstRunSm.MyRecLongtitude
                .endLat = lstRunSm.MyRecLatitude

                If fstValideIndex <> -1 Then

                    .lng = runningSmList(fstValideIndex).MyRecLongtitude
                    .lat = runningSmList(fstValideIndex).MyRecLatitude
                End If
                If lstValideIndex <> -1 Then
                    .endLng = runningSmList(lstValideIndex).MyRecLongtitude
                    .endLat = runningSmList(lstValideIndex).MyRecLatitude
                End If

                .endZoneName = ""
                .distance = GetDistance(runningSmList)

            End With
            ' wt is the change in average weight; a rise fills loadSite and a fall fills
            ' unLoadSite.
            Dim wt As Decimal = avgWeight - valideRunValue
            tlg = New ClassTransLog
            With tlg
                .createDate = Now
                .distance = ld.distance.ToString("f2")
                .loadDate = orgSmList(lastValideRunIndex).MyRecDate
                .loadSite = If(wt > 0, ld.endZoneName, "")
                .loadLng = ld.lng
                .loadLat = ld.lat
                .inIndex = preChangeIndex
                .outIndex = curIndex
                .logDetails.Add(ld)
                .logType = EnumTransLogLogType.运输日志
                .beginWeight = CDec(valideRunValue / 1000).ToString("f2")
                .endWeight = CDec(avgWeight / 1000).ToString("f2")
                .materialDensity = 0
                .materialName = ""
                .sn = transLogList.Count
                .totalPrice = 0
                .totalSize = 0
                .totalTime = DateDiff(DateInterval.Minute, ld.outDate, ld.inDate)
                .unloadDate = fstRunSm.MyRecDate
                .unLoadSite = If(wt < 0, ld.endZoneName, "")
                .vehicleNo = vi.VehicleNO
                ' E.g. a previous average of 12000 and a current one of 15500 give 3.50. On the
                ' first run, the -1 start gives 15501 / 1000, shown as 15.50.
                .weight = CDec((avgWeight - valideRunValue) / 1000).ToString("f2")

                ' A change that rounds to 0.00 adds no log, so only runs whose load changed are
                ' recorded.
                If .weight <> 0 Then
                    transLogList.Add(tlg)
                End If

            End With

        Catch ex As Exception

            ' Errors are logged without rethrowing, and no entry is added for this run.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBatchWeightReport_RunOverReport")
        End Try

    End Sub
    ''' <summary>
    ''' 停车结束
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="stoppingSmList"></param>
    ''' <param name="preChangeIndex"></param>
    ''' <param name="curIndex"></param>
    ''' <remarks></remarks>
    Private Sub ClassBatchWeightReport_StopOverReport(ByVal sender As Object, ByVal stoppingSmList As List(Of ClassSendMsg), ByVal preChangeIndex As Integer, ByVal curIndex As Integer, ByVal actTimeIndex As Integer, ByVal avgWeight As Decimal, ByVal isValide As Boolean, ByVal isEnableNiHe As Boolean, ByVal niHeNum As Integer, ByVal loadStatus As EnumWeightLoadStatus, ByVal vi As ClassVehicleInfo, ByVal transLogList As List(Of ClassTransLog)) Handles Me.StopOverReport
        Try
            ' Only valid stops are logged.
            If isValide = False Then Exit Sub
            Dim fst As ClassSendMsg = stoppingSmList(0)
            Dim last As ClassSendMsg = stoppingSmList(stoppingSmList.Count - 1)

            ''有效点开始
            Dim fstValideIndex As Integer = -1
            ' Fallback indexes are looked up only when an end record lacks a valid GPS state;
            ' otherwise the end records' own coordinates stand.
            If fst.IsValideGpsInfo <> EnumIsValideGps.有效 Then
                fstValideIndex = GetNextValideSm(stoppingSmList, 0)
            End If
            ''有效点结束
            Dim lstValideIndex As Integer = -1
            If last.IsValideGpsInfo <> EnumIsValideGps.有效 Then
                lstValideIndex = GetPreValideSm(stoppingSmList, stoppingSmList.Count - 1)
            End If
            Dim ld As New ClassTransLogDetails
            With ld
                .inDate = fst.MyRecDate
                .outDate = last.MyRecDate
                .createDate = Now
                .inOil = fst.Oil
                .outOil = last.Oil
                ' inWeight is the mean of the stop's positive weights, and outWeight is the weight
                ' of the last record in the list passed in.
                .inWeight = avgWeight
                .outWeight = last.weight
                .runIndex = 0
                .transLogIndex = 0
                .sn = 0
                .zoneName = ""
                .lng = fst.MyRecLongtitude
                .lat = fst.MyRecLatitude
                If fstValideIndex <> -1 Then

                    .lng = stoppingSmList(fstValideIndex).MyRecLongtitude
                    .lat = stoppingSmList(fstValideIndex).MyRecLatitude
                End If
                .endZoneName = ""
                .endLng = last.MyRecLongtitude
                .endLat = last.MyRecLatitude
                If lstValideIndex <> -1 Then
                    .endLng = stoppingSmList(lstValideIndex).MyRecLongtitude
                    .endLat = stoppingSmList(lstValideIndex).MyRecLatitude
                End If
                .distance = GetDistance(stoppingSmList)
                ' ConvertSecondToHourStrChinese turns the stop's length in seconds into text. That
                ' text is kept in zoneName and later becomes unLoadSite.
                Dim dSecond As Long = DateDiff(DateInterval.Second, fst.MyRecDate, last.MyRecDate)
                .zoneName = String.Format("{0}", ConvertSecondToHourStrChinese(dSecond))

            End With
            Dim tlg As New ClassTransLog
            With tlg
                .inIndex = preChangeIndex
                .outIndex = curIndex
                .createDate = Now
                .distance = 0
                .loadDate = ld.inDate
                .loadSite = ld.endZoneName

                .loadLng = ld.lng
                .loadLat = ld.lat
                .logDetails.Add(ld)
                .logType = EnumTransLogLogType.停车点
                .materialDensity = 0
                .materialName = ""
                .sn = transLogList.Count
                .totalPrice = 0
                .totalSize = 0
                .totalTime = DateDiff(DateInterval.Minute, fst.MyRecDate, last.MyRecDate)
                .unloadDate = last.MyRecDate
                .unLoadSite = ld.zoneName
                .vehicleNo = vi.VehicleNO
                ' With one detail, the weight is the stop average divided by 1000; e.g. 18500
                ' gives 18.50.
                .weight = ((From ldt As ClassTransLogDetails In .logDetails Select ldt.inWeight).Max / 1000).ToString("f2")
                .distance = 0
            End With
            ' Every valid stop adds an entry, and its sn is the count before the add, which equals
            ' its position.
            transLogList.Add(tlg)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBatchWeightReport_StopOverReport")
        End Try
    End Sub
    ''' <summary>
    ''' 重量突然减少
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="stoppingSmList"></param>
    ''' <param name="preChangeIndex"></param>
    ''' <param name="curIndex"></param>
    ''' <param name="actTimeIndex"></param>
    ''' <param name="avgWeight"></param>
    ''' <param name="isValide"></param>
    ''' <remarks></remarks>
    Private Sub ClassBatchWeightReport_WeightDownAlert(ByVal sender As Object, ByVal stoppingSmList As List(Of ClassSendMsg), ByVal preChangeIndex As Integer, ByVal curIndex As Integer, ByVal actTimeIndex As Integer, ByVal avgWeight As Decimal, ByVal isValide As Boolean, ByVal isEnableNiHe As Boolean, ByVal niHeNum As Integer, ByVal loadStatus As EnumWeightLoadStatus, ByVal vi As ClassVehicleInfo, ByVal transLogList As List(Of ClassTransLog)) Handles Me.WeightDownAlert
        Try
            If isValide = False Then Exit Sub
            Dim fst As ClassSendMsg = stoppingSmList(0)
            Dim last As ClassSendMsg = stoppingSmList(stoppingSmList.Count - 1)

            ''有效点开始
            Dim fstValideIndex As Integer = -1
            If fst.IsValideGpsInfo <> EnumIsValideGps.有效 Then
                fstValideIndex = GetNextValideSm(stoppingSmList, 0)
            End If
            ''有效点结束
            Dim lstValideIndex As Integer = -1
            If last.IsValideGpsInfo <> EnumIsValideGps.有效 Then
                lstValideIndex = GetPreValideSm(stoppingSmList, stoppingSmList.Count - 1)
            End If
            ' The details are filled the same way as in the stop report: the stop average in, the
            ' last weight out, and the duration text in zoneName.
            Dim ld As New ClassTransLogDetails
            With ld
                .inDate = fst.MyRecDate
                .outDate = last.MyRecDate
                .createDate = Now
                .inOil = fst.Oil
                .outOil = last.Oil
                .inWeight = avgWeight
                .outWeight = last.weight
                .runIndex = 0
                .transLogIndex = 0
                .sn = 0
                .zoneName = ""
                .lng = fst.MyRecLongtitude
                .lat = fst.MyRecLatitude
                If fstValideIndex <> -1 Then

                    .lng = stoppingSmList(fstValideIndex).MyRecLongtitude
                    .lat = stoppingSmList(fstValideIndex).MyRecLatitude
                End If
                .endZoneName = ""
                .endLng = last.MyRecLongtitude
                .endLat = last.MyRecLatitude
                If lstValideIndex <> -1 Then
                    .endLng = stoppingSmList(lstValideIndex).MyRecLongtitude
                    .endLat = stoppingSmList(lstValideIndex).MyRecLatitude
                End If
                .distance = GetDistance(stoppingSmList)
                Dim dSecond As Long = DateDiff(DateInterval.Second, fst.MyRecDate, last.MyRecDate)
                .zoneName = String.Format("{0}", ConvertSecondToHourStrChinese(dSecond))

            End With

            Dim tlg As New ClassTransLog
            With tlg
                .createDate = Now
                .loadDate = ld.inDate
                .loadSite = ld.endZoneName

                .loadLat = ld.lat
                .loadLng = ld.lng
                .unloadLng = ld.endLng
                .unloadLat = ld.endLat

                .logDetails.Add(ld)
                ' This type is overwritten at the end of the block, so the entry is stored as an
                ' alarm point (异常报警点).
                .logType = EnumTransLogLogType.运输日志

                .materialDensity = 0
                .materialName = ""
                .sn = transLogList.Count
                .totalPrice = 0
                .totalSize = 0
                .totalTime = DateDiff(DateInterval.Minute, ld.outDate, ld.inDate)
                .unloadDate = ld.outDate
                .unLoadSite = ld.zoneName
                .vehicleNo = vi.VehicleNO
                ' The weight is the stop average divided by 1000, with two decimals.
                .weight = ((From ldt As ClassTransLogDetails In .logDetails Select ldt.inWeight).Max / 1000).ToString("f2")
                .distance = ld.distance.ToString("f2")
                .logType = EnumTransLogLogType.异常报警点
            End With
            ' sn is the count before adding, which equals the entry's position in transLogList.
            transLogList.Add(tlg)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassBatchWeightReport_WeightDownAlert")
        End Try
    End Sub
End Class
