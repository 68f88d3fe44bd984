' Builds per-vehicle drive reports from time-ordered position and oil records. Each report holds
' running segments, stop segments, the oil added or used in each, and the total distance. The
' BatchReport overloads turn each terminal id into vehicle info and call BatchSingleReport, then
' fill in any missing start and end address tags through the address manager. BatchSingleReport
' loads the records, or takes a supplied list, and hands them to batchSpeedChange, whose
' RunOverEvent and StopOverEvent handlers append segments to the shared runningList and
' stoppingList. Touching runs are then merged. Because those lists are instance fields, one
' instance should build one report at a time.
Imports NetLibrary
Imports CommonDll

Public Class ClassDriveReportManager
    Private vehicleInfoManager As New ClassVehicleInfoManager()
    ''' <summary>
    ''' Supplies the record lists for a vehicle and time range in the overload that loads data
    ''' itself.
    ''' </summary>
    Private planetdataManager As New ClassPlanetDataManager(10)
    Private alertManager As New ClassAlertMsgManager()
    Private _sqlConn As IDbConnection
    Private _dbStr As String = ""
    Private batchOilByCross As New ClassBatchOilByCross()
    ''' <summary>
    ''' Collects run segments appended by batchSpeedChange_RunOverEvent. The connection-taking
    ''' BatchSingleReport overloads replace it with a new list, and the merge step replaces it with
    ''' the merged list.
    ''' </summary>
    Private runningList As New List(Of ClassDriveReportRun)
    ''' <summary>
    ''' Collects stop segments appended by batchSpeedChange_StopOverEvent, reset alongside
    ''' runningList.
    ''' </summary>
    Private stoppingList As New List(Of ClassDriveReportStop)
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses on the two handler subs bind to this instance's
    ''' RunOverEvent and StopOverEvent.
    ''' </summary>
    Private WithEvents batchSpeedChange As New ClassBatchSpeedChange



    ''' <summary>
    ''' Opens a connection that lives only for this call and is disposed by Using, then delegates to
    ''' the connection-taking overload. Any failure is logged and Nothing is returned rather than
    ''' thrown.
    ''' </summary>
    Public Function BatchReport(ByVal dbStr As String, ByVal tidList As List(Of String), ByVal startDate As Date, ByVal endDate As Date, ByVal centersn As Integer, ByVal addrManager As ClassAddrManager, ByVal addrDbStr As String, ByVal stopContinueMinute As Integer, ByVal isNeedSmList As Boolean) As List(Of ClassDriveReport)
        Try
            Using sqlConn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlConn.Open()
                Return BatchReport(dbStr, sqlConn, tidList, startDate, endDate, centersn, addrManager, addrDbStr, stopContinueMinute, isNeedSmList)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDriveReportManager_ BatchReport")
        End Try
        Return Nothing
    End Function

    Public Function BatchReport(ByVal dbStr As String, ByVal sqlConn As IDbConnection, ByVal tidList As List(Of String), ByVal startDate As Date, ByVal endDate As Date, ByVal centersn As Integer, ByVal addrManager As ClassAddrManager, ByVal addrDbStr As String, ByVal stopContinueMinute As Integer, ByVal isNeedSmList As Boolean) As List(Of ClassDriveReport)
        Try
            _sqlConn = sqlConn
            _dbStr = dbStr
            Dim driveReportList As New List(Of ClassDriveReport)
            For Each tid As String In tidList
                ' Filled ByRef by BatchSingleReport with the vehicle number. It stays empty when
                ' no vehicle info is found for the tid.
                Dim vno As String = ""
                Dim vi As ClassVehicleInfo = vehicleInfoManager.GetVehicleInfoByTid(tid, sqlConn, False, True, centersn)
                Dim driveReport As ClassDriveReport = BatchSingleReport(sqlConn, vi, startDate, endDate, stopContinueMinute, vno, isNeedSmList)
                ' A Nothing report becomes a placeholder, so the result keeps one entry per tid in
                ' tidList order. It is labelled with the vehicle number, or the tid when none was
                ' found, for example an unknown tid "T1" gives vehicleNo "T1".
                If driveReport Is Nothing Then
                    driveReport = New ClassDriveReport()
                    driveReport.vehicleNo = CStr(IIf(vno.Length = 0, tid, vno))
                End If
                driveReportList.Add(driveReport)
            Next
            ' Second pass: resolves addresses for run and stop boundary records whose Tag holds
            ' fewer than two characters. A null Tag raises an exception, the catch logs it, and
            ' the whole batch returns Nothing.
            Dim i As Integer = 0
            While i < driveReportList.Count
                Dim dr As ClassDriveReport = driveReportList(i)
                Dim i1 As Integer = 0
                While i1 < dr.runList.Count
                    Dim run As ClassDriveReportRun = dr.runList(i1)
                    If run.startBasic.Tag.ToString.Length < 2 Then
                        Dim iaddr As ClassAddr = addrManager.GetAddrInRect(run.startBasic.MyRecLongtitude, run.startBasic.MyRecLatitude, addrDbStr, 1)
                        If iaddr Is Nothing Then
                            ' An empty Tag is stored when no address is found, and it still counts
                            ' as unresolved on any later pass.
                            run.startBasic.Tag = ""
                        Else
                            run.startBasic.Tag = iaddr.Addr
                        End If

                    End If
                    If run.endBasic.Tag.ToString.Length < 2 Then
                        Dim iaddr As ClassAddr = addrManager.GetAddrInRect(run.endBasic.MyRecLongtitude, run.endBasic.MyRecLatitude, addrDbStr, 1)
                        If iaddr Is Nothing Then
                            run.endBasic.Tag = ""
                        Else
                            run.endBasic.Tag = iaddr.Addr
                        End If
                    End If
                    i1 += 1
                End While
                i1 = 0
                While i1 < dr.stopList.Count
                    Dim stop1 As ClassDriveReportStop = dr.stopList(i1)
                    If stop1.startBasic.Tag.ToString.Length < 2 Then
                        Dim iaddr As ClassAddr = addrManager.GetAddrInRect(stop1.startBasic.MyRecLongtitude, stop1.startBasic.MyRecLatitude, addrDbStr, 1)
                        If iaddr Is Nothing Then
                            stop1.startBasic.Tag = ""
                        Else
                            stop1.startBasic.Tag = iaddr.Addr
                        End If

                    End If
                    If stop1.endBasic.Tag.ToString.Length < 2 Then
                        Dim iaddr As ClassAddr = addrManager.GetAddrInRect(stop1.endBasic.MyRecLongtitude, stop1.endBasic.MyRecLatitude, addrDbStr, 1)
                        If iaddr Is Nothing Then
                            stop1.endBasic.Tag = ""
                        Else
                            stop1.endBasic.Tag = iaddr.Addr
                        End If
                    End If
                    i1 += 1
                End While
                i += 1
            End While
            Return driveReportList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDriveReportManager_ BatchReport")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Single-terminal variant that takes an already loaded record list instead of querying one. If
    ''' SmList is Nothing, it yields an empty report with no segments. Returns a list holding
    ''' exactly one report.
    ''' </summary>
    Public Function BatchReport(ByVal dbStr As String, ByVal sqlConn As IDbConnection, ByVal tid As String, ByVal startDate As Date, ByVal endDate As Date, ByVal centersn As Integer, ByVal addrManager As ClassAddrManager, ByVal addrDbStr As String, ByVal stopContinueMinute As Integer, ByVal SmList As List(Of ClassSendMsg)) As List(Of ClassDriveReport)
        Try
            _sqlConn = sqlConn
            _dbStr = dbStr
            Dim driveReportList As New List(Of ClassDriveReport)
            Dim vno As String = ""
            Dim vi As ClassVehicleInfo = vehicleInfoManager.GetVehicleInfoByTid(tid, sqlConn, False, True, centersn)
            Dim driveReport As ClassDriveReport = BatchSingleReport(sqlConn, vi, startDate, endDate, stopContinueMinute, vno, SmList)
            If driveReport Is Nothing Then
                driveReport = New ClassDriveReport()
                driveReport.vehicleNo = CStr(IIf(vno.Length = 0, tid, vno))
            End If
            ' Same address fill as the batch overload, applied to the single report's runs and
            ' stops.
            Dim i1 As Integer = 0
            While i1 < driveReport.runList.Count
                Dim run As ClassDriveReportRun = driveReport.runList(i1)
                If run.startBasic.Tag.ToString.Length < 2 Then
                    Dim iaddr As ClassAddr = addrManager.GetAddrInRect(run.startBasic.MyRecLongtitude, run.startBasic.MyRecLatitude, addrDbStr, 1)
                    If iaddr Is Nothing Then
                        run.startBasic.Tag = ""
                    Else
                        run.startBasic.Tag = iaddr.Addr
                    End If

                End If
                If run.endBasic.Tag.ToString.Length < 2 Then
                    Dim iaddr As ClassAddr = addrManager.GetAddrInRect(run.endBasic.MyRecLongtitude, run.endBasic.MyRecLatitude, addrDbStr, 1)
                    If iaddr Is Nothing Then
                        run.endBasic.Tag = ""
                    Else
                        run.endBasic.Tag = iaddr.Addr
                    End If
                End If
                i1 += 1
            End While
            i1 = 0
            While i1 < driveReport.stopList.Count
                Dim stop1 As ClassDriveReportStop = driveReport.stopList(i1)
                If stop1.startBasic.Tag.ToString.Length < 2 Then
                    Dim iaddr As ClassAddr = addrManager.GetAddrInRect(stop1.startBasic.MyRecLongtitude, stop1.startBasic.MyRecLatitude, addrDbStr, 1)
                    If iaddr Is Nothing Then
                        stop1.startBasic.Tag = ""
                    Else
                        stop1.startBasic.Tag = iaddr.Addr
                    End If

                End If
                If stop1.endBasic.Tag.ToString.Length < 2 Then
                    Dim iaddr As ClassAddr = addrManager.GetAddrInRect(stop1.endBasic.MyRecLongtitude, stop1.endBasic.MyRecLatitude, addrDbStr, 1)
                    If iaddr Is Nothing Then
                        stop1.endBasic.Tag = ""
                    Else
                        stop1.endBasic.Tag = iaddr.Addr
                    End If
                End If
                i1 += 1
            End While
            driveReportList.Add(driveReport)
            Return driveReportList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDriveReportManager_ BatchReport")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection for one vehicle whose info is already known, then delegates. Errors
    ''' are logged, and Nothing is returned.
    ''' </summary>
    Public Function BatchSingleReport(ByVal dbStr As String, ByVal vi As ClassVehicleInfo, ByVal startDate As Date, ByVal endDate As Date, ByVal addrManager As ClassAddrManager, ByVal addrDbStr As String, ByVal stopContinueMinute As Integer, ByVal isNeedSmList As Boolean) As ClassDriveReport
        Try
            Using sqlConn As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlConn.Open()
                Return BatchSingleReport(dbStr, sqlConn, vi, startDate, endDate, addrManager, addrDbStr, stopContinueMinute, isNeedSmList)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDriveReportManager_ BatchSingleReport1" & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    Public Function BatchSingleReport(ByVal dbStr As String, ByVal sqlConn As IDbConnection, ByVal vi As ClassVehicleInfo, ByVal startDate As Date, ByVal endDate As Date, ByVal addrManager As ClassAddrManager, ByVal addrDbStr As String, ByVal stopContinueMinute As Integer, ByVal isNeedSmList As Boolean) As ClassDriveReport
        Try
            _dbStr = dbStr
            _sqlConn = sqlConn
            ' vi is dereferenced here, so a Nothing vi throws and the method returns Nothing,
            ' unlike the tid-based overloads, which return a placeholder.
            Dim vno As String = vi.VehicleNO
            Dim tid As String = vi.TerminalID
            Dim driveReport As ClassDriveReport = BatchSingleReport(sqlConn, vi, startDate, endDate, stopContinueMinute, vno, isNeedSmList)
            If driveReport Is Nothing Then
                driveReport = New ClassDriveReport()
                driveReport.vehicleNo = CStr(IIf(vno.Length = 0, tid, vno))
            End If
            ' Resolves addresses for boundary records whose Tag is shorter than two characters,
            ' storing an empty string when the lookup finds nothing.
            For Each run As ClassDriveReportRun In driveReport.runList
                If run.startBasic.Tag.ToString.Length < 2 Then
                    Dim iaddr As ClassAddr = addrManager.GetAddrInRect(run.startBasic.MyRecLongtitude, run.startBasic.MyRecLatitude, addrDbStr, 1)
                    If iaddr Is Nothing Then
                        run.startBasic.Tag = ""
                    Else
                        run.startBasic.Tag = iaddr.Addr
                    End If

                End If
                If run.endBasic.Tag.ToString.Length < 2 Then
                    Dim iaddr As ClassAddr = addrManager.GetAddrInRect(run.endBasic.MyRecLongtitude, run.endBasic.MyRecLatitude, addrDbStr, 1)
                    If iaddr Is Nothing Then
                        run.endBasic.Tag = ""
                    Else
                        run.endBasic.Tag = iaddr.Addr
                    End If
                End If

            Next
            For Each stop1 As ClassDriveReportStop In driveReport.stopList
                If stop1.startBasic.Tag.ToString.Length < 2 Then
                    Dim iaddr As ClassAddr = addrManager.GetAddrInRect(stop1.startBasic.MyRecLongtitude, stop1.startBasic.MyRecLatitude, addrDbStr, 1)
                    If iaddr Is Nothing Then
                        stop1.startBasic.Tag = ""
                    Else
                        stop1.startBasic.Tag = iaddr.Addr
                    End If

                End If
                If stop1.endBasic.Tag.ToString.Length < 2 Then
                    Dim iaddr As ClassAddr = addrManager.GetAddrInRect(stop1.endBasic.MyRecLongtitude, stop1.endBasic.MyRecLatitude, addrDbStr, 1)
                    If iaddr Is Nothing Then
                        stop1.endBasic.Tag = ""
                    Else
                        stop1.endBasic.Tag = iaddr.Addr
                    End If
                End If
            Next
            Return driveReport
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDriveReportManager_ BatchSingleReport2" & ex.StackTrace)
        End Try
        Return Nothing
    End Function


    Public Function BatchSingleReport(ByVal sqlConn As IDbConnection, ByVal vi As ClassVehicleInfo, ByVal startDate As Date, ByVal endDate As Date, ByVal stopContinueMinute As Integer, ByRef vno As String, ByVal smList As List(Of ClassSendMsg)) As ClassDriveReport
        Try
            ' Segment lists are reset before anything else, so the handlers start from empty lists
            ' for this vehicle.
            runningList = New List(Of ClassDriveReportRun)
            stoppingList = New List(Of ClassDriveReportStop)
            If vi Is Nothing Then Return Nothing
            Dim tid As String = vi.TerminalID
            vno = vi.VehicleNO
            ' With no records supplied, it returns a report with empty segment lists and no total
            ' distance.
            If smList Is Nothing Then
                Dim driveReport As New ClassDriveReport With {.groupName = vi.groupName, .runList = runningList, .stopList = stoppingList, .vehicleNo = vi.VehicleNO}
                Return driveReport
            End If
            ' False keeps the caller's own record list off the report.
            Return BatchSingleReport(vi, smList, stopContinueMinute, False)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDriveReportManager_ BatchSingleReport4" & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    Public Function BatchSingleReport(ByVal sqlConn As IDbConnection, ByVal vi As ClassVehicleInfo, ByVal startDate As Date, ByVal endDate As Date, ByVal stopContinueMinute As Integer, ByRef vno As String, ByVal isNeedSmList As Boolean) As ClassDriveReport
        Try
            ' Fresh lists for this vehicle, which the handlers fill during the hand-off below.
            runningList = New List(Of ClassDriveReportRun)
            stoppingList = New List(Of ClassDriveReportStop)
            If vi Is Nothing Then Return Nothing
            Dim tid As String = vi.TerminalID
            vno = vi.VehicleNO
            Dim ivno As String = ""
            ' Loads every record for the vehicle between startDate and endDate.
            Dim smList As List(Of ClassSendMsg) = planetdataManager.GetPlanetDataByVehicleSn(vi.vehiclesn, sqlConn, startDate, endDate, ivno, True, False, False, CType(1, ModuleEnum.EnumTableStoreType))
            ' When nothing is loaded, an empty report is returned. Its smList, if requested, is
            ' Nothing.
            If smList Is Nothing Then
                Dim driveReport As New ClassDriveReport
                With driveReport
                    .groupName = vi.groupName
                    .runList = runningList
                    .stopList = stoppingList
                    .vehicleNo = vi.VehicleNO
                    If isNeedSmList Then .smList = smList
                End With


                Return driveReport
            End If
            Return BatchSingleReport(vi, smList, stopContinueMinute, isNeedSmList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDriveReportManager_ BatchSingleReport3" & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    ''' <param name="stopContinueMinute">有连续相同停车状态的机器，连续时间超过此值时，分段统计停车。</param>
    Public Function BatchSingleReport(ByVal vi As ClassVehicleInfo, ByVal smList As List(Of ClassSendMsg), ByVal stopContinueMinute As Integer, ByVal isNeedSmList As Boolean) As ClassDriveReport
        ' Runs the segmentation, merges touching runs, and computes total distance. Callers are
        ' expected to have reset runningList and stoppingList, because the handlers only append to
        ' them.
        Try
            ' The handlers fill runningList and stoppingList as this call raises RunOverEvent and
            ' StopOverEvent. The report reads those lists right after it.
            batchSpeedChange.BatchSpeedChange(smList, vi, 3, 3, True, stopContinueMinute)
            Dim driveReport As New ClassDriveReport
            With driveReport
                .groupName = vi.groupName
                ' Three merge passes, because each pass only joins disjoint adjacent pairs, so a
                ' chain of touching runs shrinks about by half per pass.
                For i = 0 To 2
                    runningList = BatchCombinByTime(runningList)
                Next
                .runList = runningList
                .stopList = stoppingList
                .vehicleNo = vi.VehicleNO
                ' Distance over records with valid GPS only, kept to two decimals. The \ operator
                ' converts x*100 to a whole number by rounding, so 12.3456 becomes 1234.56, then
                ' 1235, then 12.35.
                .totalDistance = CDec((ModuleMapx.GetDistance((From sm As ClassSendMsg In smList Where sm.IsValideGpsInfo = EnumIsValideGps.IsValide).ToList) * 100 \ 1) / 100)
                If isNeedSmList Then .smList = smList
            End With
            Return driveReport
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDriveReportManager_ BatchSingleReport4" & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Joins a run with the next one when its end record time equals the next run's start record
    ''' time. The merged run takes the first run's start and the second run's end. It sums distance
    ''' and oil, keeps the larger max speed, and uses the plain mean of the two average speeds.
    ''' Driver and oil per mile come from the first run.
    ''' </summary>
    Private Function BatchCombinByTime(ByVal eiList As List(Of ClassDriveReportRun)) As List(Of ClassDriveReportRun)
        Try
            If eiList Is Nothing Then Return Nothing
            ' Lists of fewer than three runs come back unchanged, so a pair of touching runs is
            ' never joined here.
            If eiList.Count < 3 Then Return eiList
            Dim combinList As New List(Of ClassDriveReportRun)
            Dim i As Integer = 0
            Dim isAddLast As Boolean = False
            ' Stops one short of the end, because each step looks at element i and i+1. A merged
            ' pair advances i by two, so no run is joined twice in one pass.
            While i < eiList.Count - 1
                Dim run1 As ClassDriveReportRun = eiList(i)
                Dim run2 As ClassDriveReportRun = eiList(i + 1)

                If run1.endBasic.MyRecDate = run2.startBasic.MyRecDate Then
                    Dim r As ClassDriveReportRun = New ClassDriveReportRun
                    r.startBasic = run1.startBasic
                    r.endBasic = run2.endBasic
                    r.avgSpeed = (run1.avgSpeed + run2.avgSpeed) / 2
                    r.distance = run1.distance + run2.distance
                    r.driverName = run1.driverName
                    r.maxSpeed = CShort(IIf(run1.maxSpeed > run2.maxSpeed, run1.maxSpeed, run2.maxSpeed))
                    r.oilPerMile = run1.oilPerMile
                    r.oilSub = run1.oilSub + run2.oilSub
                    r.oilAdd = run1.oilAdd + run2.oilAdd
                    combinList.Add(r)

                    ' When the merged pair includes the final element, the flag stops it being
                    ' added again after the loop.
                    If i = eiList.Count - 2 Then
                        isAddLast = True
                    End If
                    i += 1
                Else
                    combinList.Add(run1)
                End If
                ' Example with five touching runs A to E: this pass gives AB, CD, E, the next
                ' gives ABCD, E, and the third leaves that pair as is.
                i += 1
            End While
            Select Case eiList.Count
                Case 1
                    combinList.Add(eiList(0))
                Case Else
                    ' Adds the final run when it was not consumed by a merge in the loop.
                    If Not isAddLast Then combinList.Add(eiList(eiList.Count - 1))
            End Select
            Return combinList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchCombinByTime")
        End Try
        ' Reached only after an exception, so the list passes through unmerged.
        Return eiList
    End Function

    ''' <summary>
    ''' Handles the end of a running stretch. sender is the record list, and preChangeIndex is where
    ''' the stretch began.
    ''' </summary>
    Private Sub batchSpeedChange_RunOverEvent(ByVal sender As Object, ByVal preChangeIndex As Integer, ByVal curIndex As Integer, ByVal vi As ClassVehicleInfo) Handles batchSpeedChange.RunOverEvent
        Try
            Dim smList As List(Of ClassSendMsg) = CType(sender, List(Of ClassSendMsg))

            Dim sm1 As ClassSendMsg = smList.Item(preChangeIndex)
            ' The end record is taken one past curIndex. For example, preChangeIndex 10 and
            ' curIndex 19 give an end record at 20 and a range covering 10 to 19.
            curIndex += 1
            Dim SM2 As ClassSendMsg = smList.Item(curIndex)
            Dim timedifer As Long = DateDiff(DateInterval.Second, sm1.MyRecDate, SM2.MyRecDate)
            ' Stretches shorter than 60 seconds between start and end record are dropped without a
            ' segment.
            If timedifer < 60 Then Return
            Dim subSmList As List(Of ClassSendMsg) = smList.GetRange(preChangeIndex, curIndex - preChangeIndex)
            Dim maxspeed As Short = (From sm As ClassSendMsg In subSmList Select sm.MyRecSpeed).Max
            Dim avgSpeed As Double = 0
            If subSmList.Count > 0 Then
                Dim speedlist As List(Of Integer) = (From sm As ClassSendMsg In subSmList Select CInt(sm.MyRecSpeed)).ToList()
                If speedlist.Count > 0 Then avgSpeed = speedlist.Average
            End If
            ' Distance over the stretch, kept to two decimals by the same \ rounding used for
            ' total distance.
            Dim driveDistance As Decimal = CDec((ModuleMapx.GetDistance(subSmList) * 100 \ 1) / 100)
            Dim driveReportRun As New ClassDriveReportRun
            With driveReportRun
                .distance = driveDistance
                .avgSpeed = CShort(avgSpeed)
                .driverName = sm1.driverWorkInfo
                .endBasic = SM2
                .maxSpeed = maxspeed
                If driveDistance = 0 Then
                    .oilPerMile = 0
                Else
                    ' Derived from fullCostOil and distance, with zero distance guarded above. For
                    ' example, fullCostOil 10 over 50 gives 10*100/50 = 20.
                    .oilPerMile = CDec((((vi.fullCostOil * 100) / driveDistance) * 100 \ 1) / 100)
                End If
                ' Away from both list edges, the oil window starts four records earlier and ends
                ' on the same record. For example, 10 and 20 become GetRange(6, 14), covering
                ' records 6 to 19.
                If preChangeIndex > 5 AndAlso curIndex < smList.Count - 5 Then
                    subSmList = smList.GetRange(preChangeIndex - 4, curIndex - preChangeIndex + 4)
                End If

                ' Oil change across the window. Volumes below come from multiplying it by
                ' tankSize, or by fullCostOil when tankSize is not positive.
                Dim addandSubDistance As Decimal = CType(subSmList.Last.Oil - subSmList.First.Oil, Decimal)
                If CType(addandSubDistance, Double) > 0.02 Then

                    ' A rise above 0.1 looks back 20 minutes before the window to find the lowest
                    ' reading. oilAdd is max minus min, and oilSub is last minus max, which is
                    ' zero or negative. For example, min 0.3, max 0.8, last 0.75 and tank 60 give
                    ' oilAdd 30 and oilSub -3.
                    If CType(addandSubDistance, Double) > 0.1 Then
                        Dim smList1 As New List(Of ClassSendMsg)
                        Dim stoptime As Date = DateAdd(DateInterval.Minute, -20, subSmList.First.MyRecDate)
                        Dim startTime As Date = subSmList.First.MyRecDate
                        ' The lookback includes the window's first record, since its time equals
                        ' startTime, so the list is not empty when Min and Max run. Appending the
                        ' window repeats that record without changing min or max.
                        smList1 = (From sm As ClassSendMsg In smList Where sm.MyRecDate >= stoptime And sm.MyRecDate <= startTime).ToList
                        If smList1 IsNot Nothing AndAlso smList1.Count > 0 Then smList1.AddRange(subSmList)
                        Dim minoil As Single = (From sm As ClassSendMsg In smList1 Select sm.Oil).Min
                        Dim maxoil As Single = (From sm As ClassSendMsg In smList1 Select sm.Oil).Max
                        .oilAdd = CDec(((maxoil - minoil) * IIf(vi.tankSize > 0, vi.tankSize, vi.fullCostOil) * 100 \ 1) / 100)
                        .oilSub = CDec(((subSmList.Last.Oil - maxoil) * IIf(vi.tankSize > 0, vi.tankSize, vi.fullCostOil) * 100 \ 1) / 100)
                    Else
                        ' Rises between 0.02 and 0.1 count directly as oil added, with nothing
                        ' subtracted.
                        .oilAdd = CDec((addandSubDistance * IIf(vi.tankSize > 0, vi.tankSize, vi.fullCostOil) * 100 \ 1) / 100)
                    End If
                Else
                    .oilAdd = 0
                    ' Rises up to 0.02 are ignored. A drop is stored as a negative oilSub, for
                    ' example -0.05 with tank 60 gives -3.
                    If addandSubDistance < 0 Then .oilSub = CDec((addandSubDistance * IIf(vi.tankSize > 0, vi.tankSize, vi.fullCostOil) * 100 \ 1) / 100)
                End If


                .startBasic = sm1
            End With


            ' Appended to the shared list that BatchSingleReport reads once the batch call
            ' returns.
            runningList.Add(driveReportRun)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDriveReportManager_ batchSpeedChange_RunOverEvent" & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the end of a stop stretch. Unlike the run handler, curIndex is not advanced, so the
    ''' end record is at curIndex and the range stops just before it.
    ''' </summary>
    Private Sub batchSpeedChange_StopOverEvent(ByVal sender As Object, ByVal preChangeIndex As Integer, ByVal curIndex As Integer, ByVal vi As ClassVehicleInfo) Handles batchSpeedChange.StopOverEvent
        Try
            Dim smList As List(Of ClassSendMsg) = CType(sender, List(Of ClassSendMsg))
            Dim sm1 As ClassSendMsg = smList.Item(preChangeIndex)
            Dim SM2 As ClassSendMsg = smList.Item(curIndex)
            Dim timedifer As Long = DateDiff(DateInterval.Second, sm1.MyRecDate, SM2.MyRecDate)
            ' Stops shorter than 60 seconds produce no segment.
            If timedifer < 60 Then Return
            Dim subSmList As List(Of ClassSendMsg) = smList.GetRange(preChangeIndex, curIndex - preChangeIndex)
            Dim driveReportStop As New ClassDriveReportStop
            With driveReportStop
                .endBasic = SM2
                .startBasic = sm1
                ' For stops longer than five records and not near the list end, the first four
                ' records are skipped. For example, 10 and 30 become GetRange(14, 16), covering
                ' records 14 to 29.
                If curIndex - preChangeIndex > 5 AndAlso curIndex < smList.Count - 5 Then
                    subSmList = smList.GetRange(preChangeIndex + 4, curIndex - preChangeIndex - 4)
                End If

                Dim addandSubOil As Decimal = CType(subSmList.Last.Oil - subSmList.First.Oil, Decimal)
                ' Changes of at least 0.05 in either direction are recorded. A rise sets oilAdd
                ' and a drop sets oilSub as a negative volume, for example -0.1 with tank 60 gives
                ' -6. Smaller changes zero both values.
                If CType(Math.Abs(addandSubOil), Double) >= 0.05 Then
                    If addandSubOil > 0 Then
                        .oilAdd = CDec((addandSubOil * IIf(vi.tankSize > 0, vi.tankSize, vi.fullCostOil) * 100 \ 1) / 100)
                    Else
                        .oilSub = CDec((addandSubOil * IIf(vi.tankSize > 0, vi.tankSize, vi.fullCostOil) * 100 \ 1) / 100)
                    End If
                Else
                    .oilAdd = 0
                    .oilSub = 0

                End If

            End With
            ' Appended to the shared stop list that BatchSingleReport places on the report.
            stoppingList.Add(driveReportStop)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDriveReportManager_ batchSpeedChange_StopOverEvent")
        End Try
    End Sub
End Class
