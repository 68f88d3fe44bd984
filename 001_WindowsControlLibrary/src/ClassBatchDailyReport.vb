' Builds one daily report record per vehicle per day from stored position records and passes each
' one to a ClassWriteDailyReport writer. When the ClassExcuteOnDate trigger raises TimeArrial, the
' vehicle list is reloaded and the previous day is processed; BatchDailyReportMulti instead queues
' a range of days and handles one per timer tick. BatchDailyReport queues one thread-pool item per
' vehicle. BatchDailyReportSingle removes speed jumps through GetNextDisFilterIndex, sums the
' distance, and counts ignition periods through BatchAccOnTime. vehicleList is shared state and
' must be loaded before BatchDailyReport runs.
Imports CommonDll
Imports NetLibrary
Imports System.Threading
Public Class ClassBatchDailyReport
    Dim vehicleManager As New ClassVehicleInfoManager
    Dim planetdataManager As New ClassPlanetDataManager(10)
    Dim writeDaily As ClassWriteDailyReport
    Event recDailyReport(ByVal sender As Object, dailyDistance As Double, dailyAccCount As Integer, dailyDataUsage As Double, preTmpSm As ClassSendMsg, curTmpSm As ClassSendMsg)
    Event RecDailyReportOver(sender As Object)
    Private WithEvents excuteDailyReportOnDate As ClassExcuteOnDate
    Public Sub New(ByVal h As Integer, m As Integer, dbStr As String)
        excuteDailyReportOnDate = New ClassExcuteOnDate(h, m, 1, Nothing)
        _dbStr = dbStr
        writeDaily = New ClassWriteDailyReport(60000, dbStr)
    End Sub
    Private _dbStr As String = ""

    Private vehicleList As List(Of ClassVehicleInfo)

    ''' <summary>
    ''' The vehicle list is reloaded first because BatchDailyReport iterates vehicleList.
    ''' </summary>
    Private Sub excuteDailyReportOnDate_TimeArrial(ByVal o As Object, tag As Object) Handles excuteDailyReportOnDate.TimeArrial
        vehicleList = vehicleManager.GetVehicleListByTidLike(_dbStr, "")
        BatchDailyReport(DateAdd(DateInterval.Day, -1, Now))
    End Sub
    ''' <summary>
    ''' Returns as soon as the work items are queued, without waiting for any reports. Each item
    ''' gets an array holding the vehicle, the window start and the window end, in the order
    ''' BatchDailyReportSingle unpacks them.
    ''' </summary>
    Public Sub BatchDailyReport(d As Date)
        Try
            CommonDll.ClassMyLog.WriteEntry("正在执行" & d)
            ' The window runs from 00:00:00 to 23:59:59 of day d; GetPlanetDataByVehicleSn
            ' includes a record stamped at its start, so a record at midnight counts for day d.
            Dim rSdate As New Date(d.Year, d.Month, d.Day, 0, 0, 0)
            Dim rEdate As New Date(d.Year, d.Month, d.Day, 23, 59, 59)
            For Each vi In vehicleList
                Dim para = {vi, rSdate, rEdate}
                ThreadPool.QueueUserWorkItem(AddressOf BatchDailyReportSingle, para)
            Next
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "excuteDailyReportOnDate_BatchDailyReport")
        End Try
    End Sub
    ''' <summary>
    ''' These fields hold the state of BatchDailyReportMulti: the pending days, the next index and a
    ''' busy flag. batchLock guards them against the Elapsed handler, which runs on a thread-pool
    ''' thread.
    ''' </summary>
    Dim batchList As New List(Of Date)
    Private WithEvents batchTimer As New System.Timers.Timer
    Dim batchIndex As Integer = 0
    Dim isBatching As Boolean
    Private ReadOnly batchLock As New Object
    ''' <summary>
    ''' Handles each day from startTime to endTime inclusive, the first one at once and one more per
    ''' timer tick. For example, the 1st to the 3rd gives end1 = 2, so three days. While isBatching
    ''' is set, a call returns the busy message and leaves the queue alone.
    ''' </summary>
    Public Function BatchDailyReportMulti(startTime As Date, endTime As Date) As String
        SyncLock batchLock
            Try
                If isBatching Then
                    CommonDll.ClassMyLog.WriteEntry("正在执行中,退出")
                    Return "正在执行中，退出"
                Else
                    CommonDll.ClassMyLog.WriteEntry("可以执行")
                End If
                Dim start As Integer = 0
                Dim end1 As Integer = DateDiff(DateInterval.Day, startTime, endTime)
                batchList.Clear()
                batchIndex = 0
                isBatching = True
                While start <= end1
                    Dim newItem As Date = DateAdd(DateInterval.Day, start, startTime)
                    batchList.Add(newItem)
                    start += 1
                End While
                vehicleList = vehicleManager.GetVehicleListByTidLike(_dbStr, "")
                With batchTimer
                    ' Each later day is queued three minutes after the previous one.
                    .Interval = 60000 * 3
                    .Start()
                End With
                Dim d As Date = batchList.Item(batchIndex)
                BatchDailyReport(d)
                batchIndex += 1
            Catch ex As Exception
                ' When endTime is before startTime the list is empty and Item(0) throws;
                ' isBatching is then cleared so that a later call is accepted.
                CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "excuteDailyReportOnDate_BatchDailyReportMulti")
                isBatching = False
            End Try
        End SyncLock
        Return "操作在执行"
    End Function

    ''' <summary>
    ''' Once batchIndex has passed the last day, the next tick resets the batch state and stops the
    ''' timer.
    ''' </summary>
    Private Sub batchTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles batchTimer.Elapsed
        SyncLock batchLock
            If batchIndex < batchList.Count Then
                Dim d As Date = batchList.Item(batchIndex)
                BatchDailyReport(d)
                batchIndex += 1
            Else
                CommonDll.ClassMyLog.WriteEntry("执行完成")
                isBatching = False
                batchList.Clear()
                batchTimer.Stop()
                batchIndex = 0
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' o is the three-item array built in BatchDailyReport. Any exception is logged, and that
    ''' vehicle gets no report.
    ''' </summary>
    Public Sub BatchDailyReportSingle(o As Object)
        Try
            Dim vi As ClassVehicleInfo = o(0)
            Dim rSdate As Date = o(1)
            Dim rEdate As Date = o(2)
            Dim d As Long = 0
            Dim dailyReportSm As New ClassDailyReport
            With dailyReportSm
                Dim splList As List(Of ClassSendMsg) = planetdataManager.GetPlanetDataByVehicleSn(vi.vehiclesn, _dbStr, rSdate, rEdate, "", True, True, False, CType(1, NetLibrary.ModuleEnum.EnumTableStoreType))
                Dim disFilterSplList As New List(Of ClassSendMsg)
                If splList Is Nothing Then
                    splList = New List(Of ClassSendMsg)
                End If
                ' Records with a zero longitude or latitude are dropped here. From this point
                ' splList is the filtered list, which also drives dataUsage, the start and end
                ' records, and the ignition count.
                If splList IsNot Nothing AndAlso splList.Count > 0 Then
                    splList = (From sm In splList
                               Select sm
                   Where sm.MyRecLongtitude <> 0 And sm.MyRecLatitude <> 0).ToList
                    ' Keeps the first record. For each later index it skips forward while
                    ' GetNextDisFilterIndex rejects the record against preSm. Example: with A, B,
                    ' C where B is far from A after one second, at i = 1 B is skipped, C is
                    ' checked against A and added, and the loop resumes at i = 3.
                    For i = 0 To splList.Count - 1
                        If i > 0 Then
                            Dim preSm As ClassSendMsg = splList(i - 1)
                            While True
                                Dim newIndex As Integer = GetNextDisFilterIndex(splList, preSm, i)
                                If newIndex = i Then
                                    Exit While
                                End If
                                i = newIndex
                            End While
                            If i < splList.Count Then
                                Dim dyUseSm As ClassSendMsg = splList(i)
                                disFilterSplList.Add(dyUseSm)
                            End If
                        Else
                            disFilterSplList.Add(splList(0))
                        End If
                    Next
                    d = ModuleMapx.GetDistance(disFilterSplList)
                End If
                Dim startSm As New ClassSendMsg
                Dim endSm As New ClassSendMsg
                ' With fewer than two records, the start and end come from the terminal ID and the
                ' window bounds, and position and speed keep their ClassSendMsg defaults.
                If splList.Count > 1 Then
                    startSm = splList(0)
                    endSm = splList(splList.Count - 1)
                Else
                    startSm.MyTerminalID = vi.TerminalID
                    startSm.MyRecDate = rSdate
                    endSm.MyTerminalID = vi.TerminalID
                    endSm.MyRecDate = rEdate
                End If
                ' accCount is raised by the number of ignition-on runs, and the return value is
                ' their total seconds.
                .angle = BatchAccOnTime(splList, .accCount)
                .currentTime = startSm.MyRecDate
                .dataUsage = splList.Count * 50
                .dayDistance = d
                .latitude = startSm.MyRecLatitude
                .longititude = startSm.MyRecLongtitude
                .speed = startSm.MyRecSpeed
                .systemTime = Now
                .terminalid = startSm.MyTerminalID
                .totalDistance = d
                .endLng = endSm.MyRecLongtitude
                .endLat = endSm.MyRecLatitude
                .endDate = endSm.MyRecDate
            End With
            writeDaily.Add(dailyReportSm)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "excuteDailyReportOnDate_BatchDailyReportSingle")
        End Try
    End Sub
    ''' <summary>
    ''' For each run of POWER records, adds one to accCount and adds the seconds from the run's
    ''' first POWER record to its last. The scan then resumes past the NOPOWER record that ended the
    ''' run. Example: off, on, on, off, on at t0..t4 gives (t2 - t1) + 0 seconds and a count of 2.
    ''' </summary>
    Public Function BatchAccOnTime(plList As List(Of ClassSendMsg), ByRef accCount As Integer) As Decimal
        Dim accOnMinutes As Decimal = 0
        Dim start As Integer = 0
        If plList.Count = 0 Then
            Return 0
        End If
        While start < plList.Count
            Dim accChange As Integer = GetAccChange(plList, start, EnumIsPowerOn.POWER)
            If accChange < plList.Count Then
                accCount += 1
                ' If the run reaches the end of the list this returns Count, so offPoweriIndex - 1
                ' is the last record.
                Dim offPoweriIndex As Integer = GetAccChange(plList, accChange, EnumIsPowerOn.NOPOWER)
                If offPoweriIndex = accChange Then
                    accOnMinutes += DateDiff(DateInterval.Second, plList(accChange).MyRecDate, plList(offPoweriIndex - 1).MyRecDate)
                    Exit While
                Else

                    accOnMinutes += DateDiff(DateInterval.Second, plList(accChange).MyRecDate, plList(offPoweriIndex - 1).MyRecDate)
                    start = offPoweriIndex
                End If
            Else
                start = accChange
            End If
            start += 1
        End While
        Return accOnMinutes
    End Function
    ''' <summary>
    ''' 从startIndex开始，依次查询下一个状态为state的index
    ''' </summary>
    Public Function GetAccChange(plList As List(Of ClassSendMsg), startIndex As Integer, state As EnumIsPowerOn) As Integer
        While startIndex < plList.Count
            If plList(startIndex).IsPowerOn = state Then
                Return startIndex
            End If
            startIndex += 1
        End While
        Return startIndex
    End Function

    ''' <summary>
    ''' Returns i + 1, so the caller skips record i, when record i is not later than lastSm or when
    ''' distance * 3600 / seconds is 150 or more. Otherwise it returns i, which ends the caller's
    ''' skip loop.
    ''' </summary>
    Public Function GetNextDisFilterIndex(smList As List(Of ClassSendMsg), lastSm As ClassSendMsg, i As Integer) As Integer
        Try
            If i < smList.Count Then
                Dim curSm As ClassSendMsg = smList(i)
                Dim _seconds As Double = DateDiff(DateInterval.Second, lastSm.MyRecDate, curSm.MyRecDate)
                If _seconds > 0 Then
                    If NetLibrary.Mapx.ModuleMapx.GetDistance(New NetLibrary.Mapx.MMapPoint(lastSm.MyRecLongtitude, lastSm.MyRecLatitude), New NetLibrary.Mapx.MMapPoint(curSm.MyRecLongtitude, curSm.MyRecLatitude)) * 3600 / _seconds >= 150 Then
                        i += 1
                        lastSm = smList(i - 1)
                        Return i
                    End If
                Else
                    i += 1
                    lastSm = smList(i - 1)
                    Return i
                End If
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetNextDisFilterIndex")
        End Try

        Return i
    End Function
End Class
