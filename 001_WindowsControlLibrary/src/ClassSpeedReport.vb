' Splits a chronological list of received records into stretches of stopped, low-speed,
' normal-speed and over-speed travel, and raises one event for each finished stretch with that
' stretch's first and last record. BatchExtendInfoForSpeedChange walks the list once. It remembers
' the previous record's category and one start record per category, and when the category changes
' it calls the matching Batch_*_Event helpers for the stretch that just ended. Those helpers wrap
' the two records in a ClassExtendInfoReport, number it from the instance counters and raise the
' event. A stopped stretch and a moving stretch (any non-zero speed) are also reported as
' opposites, through Stop_Event and Run_Event.
Imports CommonDll
Public Class ClassSpeedReport
    '各种状态的计数器
    Dim overSpeedCount As Integer = 0
    Dim lowSpeedCount As Integer = 0
    Dim normalRunCount As Integer = 0
    Dim runCount As Integer = 0
    Dim stopCount As Integer = 0


    ''' <summary>
    ''' Every event is raised with the ClassExtendInfoReport as both sender and argument, so a
    ''' handler cannot reach this ClassSpeedReport through sender.
    ''' </summary>
    Public Event overSpeed_Event(sender As Object, SpeedReport As ClassExtendInfoReport)
    Public Event lowSpeed_Event(sender As Object, SpeedReport As ClassExtendInfoReport)
    Public Event Stop_Event(sender As Object, speedReport As ClassExtendInfoReport)
    Public Event Run_Event(sender As Object, speedReport As ClassExtendInfoReport)
    Public Event NormalRun_Event(sender As Object, speedReport As ClassExtendInfoReport)

    ''' <summary>
    ''' 批量分析一组扩展信息，以确定每帧是否为状态改变帧，并逐一发生事件
    ''' </summary>
    ''' <param name="extendInfoList">需要分析的扩展信息列表</param>
    ''' <param name="osg">超速高门限值</param>
    ''' <param name="lsg">怠速门限值</param>
    ''' <remarks></remarks>
    Public Sub BatchExtendInfoForSpeedChange(ByVal extendInfoList As List(Of ClassSendMsg), ByVal osg As Integer, ByVal lsg As Integer)
        Try
            Dim i As Integer = 0
            ' At i = 1 this starting value is replaced by record 1's own category, so record 1
            ' never closes a stretch.
            Dim pre_i_State As EnumSpeedChangeType = EnumSpeedChangeType.停止状态
            ' The start markers begin at the first record, where the first segment starts.
            Dim stopStartSm As ClassSendMsg = extendInfoList(0)

            Dim lowSpeedStartSm As ClassSendMsg = extendInfoList(0)
            Dim overSpeedStartSm As ClassSendMsg = extendInfoList(0)
            Dim runStartSm As ClassSendMsg = extendInfoList(0)
            Dim normalRunStartSm As ClassSendMsg = extendInfoList(0)


            While i < extendInfoList.Count
                ' Record 0 is never classified. It serves as extendInfoList(i - 1) for record 1 and
                ' as the start of the first segment.
                If i < 1 Then
                Else
                    ' The cases are tried in order. A speed of exactly 0 counts as stopped even
                    ' when lsg is above 0, and negative speeds fall into the low-speed case. lsg
                    ' To osg includes both bounds, so a speed equal to osg is normal and not over
                    ' speed.
                    Select Case CSng(extendInfoList(i).MyRecSpeed)
                        Case 0
                            '如果处理的是第一个数据，则前一次的状态不存在，将其改为停止，发生停止事件。
                            If i = 1 Then
                                pre_i_State = EnumSpeedChangeType.停止状态
                            End If
                            '如果前一次的状态是超速，怠速或者运行，这次速度是停止，都将发生离开怠速或者超速的状态以及停止的事件
                            Select Case pre_i_State
                                ' Leaving over speed for a stop closes two stretches, both ending
                                ' at the previous record: the over-speed stretch and the whole
                                ' moving stretch that began at stopStartSm. The current record
                                ' then starts the new stopped stretch.
                                Case EnumSpeedChangeType.超速状态
                                    Batch_OverSpeed_Event(overSpeedStartSm, extendInfoList(i - 1))
                                    runStartSm = extendInfoList(i)
                                    Batch_Run_Event(stopStartSm, extendInfoList(i - 1))
                                Case EnumSpeedChangeType.怠速状态
                                    Batch_LowSpeed_Event(lowSpeedStartSm, extendInfoList(i - 1))
                                    runStartSm = extendInfoList(i)
                                    Batch_Run_Event(stopStartSm, extendInfoList(i - 1))
                                Case EnumSpeedChangeType.正常状态
                                    '如果前一次是正常状态，离开时还要发生离开正常状态的事件
                                    runStartSm = extendInfoList(i)
                                    Batch_Run_Event(stopStartSm, extendInfoList(i - 1))
                                    Batch_NormalRun_Event(normalRunStartSm, extendInfoList(i - 1))
                                ' A stop after a stop continues the same stretch, so nothing is
                                ' raised.
                                Case EnumSpeedChangeType.停止状态
                            End Select
                            pre_i_State = EnumSpeedChangeType.停止状态

                        Case Is < lsg
                            '如果处理的是第一个数据，则前一次的状态不存在，将其改为怠速，发生怠速事件。
                            If i = 1 Then
                                pre_i_State = EnumSpeedChangeType.怠速状态
                            End If

                            '如果前一次的状态是超速，则发生离开超速事件，更新怠速开始时间数据
                            '如果前一次的状态是怠速，不再做处理
                            '如果前一次的状态是正常运行，发生离开正常运行事件，更新怠速开始时间数据
                            '如果前一次的状态是停止，发生离开停止事件，更新怠速开始时间和停止开始时间数据
                            Select Case pre_i_State
                                Case EnumSpeedChangeType.超速状态
                                    Batch_OverSpeed_Event(overSpeedStartSm, extendInfoList(i - 1))
                                    lowSpeedStartSm = extendInfoList(i)
                                ' Normal to low speed stays inside the moving stretch, so only
                                ' NormalRun_Event fires and no Stop or Run event.
                                Case EnumSpeedChangeType.正常状态
                                    lowSpeedStartSm = extendInfoList(i)
                                    Batch_NormalRun_Event(normalRunStartSm, extendInfoList(i - 1))
                                Case EnumSpeedChangeType.停止状态
                                    '如果前一次是停止状态，离开时要发生离开停止事件
                                    Batch_Stop_Event(runStartSm, extendInfoList(i - 1))
                                    stopStartSm = extendInfoList(i)
                                    lowSpeedStartSm = extendInfoList(i)
                            End Select

                            pre_i_State = EnumSpeedChangeType.怠速状态 '更新前一次状态
                        ' Example with lsg = 10, osg = 80 and speeds 0,0,5,50,90,0. Record 1
                        ' adopts stop. Record 2 raises Stop(rec0, rec1) and record 3 raises
                        ' LowSpeed(rec2, rec2). Record 4 raises NormalRun(rec3, rec3), and record
                        ' 5 raises OverSpeed(rec4, rec4) and Run(rec2, rec4). The closing step
                        ' then raises Stop(rec5, rec5).
                        Case lsg To osg
                            '如果处理的是第一个数据，则前一次的状态不存在，将其改为正常状态。
                            If i = 1 Then
                                pre_i_State = EnumSpeedChangeType.正常状态
                            End If

                            '如果前一次的状态是超速，则发生离开超速事件，更新正常运行开始时间数据
                            '如果前一次的状态是怠速，则发生离开怠速事件，更新正常运行开始时间数据
                            '如果前一次的状态是正常运行，不再做处理
                            '如果前一次的状态是停止，发生离开停止事件，更新正常运行开始时间数据
                            Select Case pre_i_State
                                Case EnumSpeedChangeType.停止状态
                                    stopStartSm = extendInfoList(i)
                                    normalRunStartSm = extendInfoList(i)
                                    Batch_Stop_Event(runStartSm, extendInfoList(i - 1))
                                Case EnumSpeedChangeType.超速状态
                                    Batch_OverSpeed_Event(overSpeedStartSm, extendInfoList(i - 1))
                                    normalRunStartSm = extendInfoList(i)
                                Case EnumSpeedChangeType.怠速状态
                                    Batch_LowSpeed_Event(lowSpeedStartSm, extendInfoList(i - 1))
                                    normalRunStartSm = extendInfoList(i)
                            End Select

                            pre_i_State = EnumSpeedChangeType.正常状态 '更新前一次状态
                        Case Is > osg
                            If i = 1 Then
                                pre_i_State = EnumSpeedChangeType.超速状态
                            End If
                            '如果前一次的状态是停止，则发生离开停止事件，更新超速开始时间数据
                            '如果前一次的状态是怠速，则发生离开怠速事件，更新超速开始时间数据
                            '如果前一次的状态是运行，则更新超速开始时间数据
                            '如果前一次的状态是超速，不再做处理

                            Select Case pre_i_State
                                Case EnumSpeedChangeType.停止状态
                                    Batch_Stop_Event(runStartSm, extendInfoList(i - 1))
                                    overSpeedStartSm = extendInfoList(i)
                                    stopStartSm = extendInfoList(i)
                                Case EnumSpeedChangeType.怠速状态
                                    Batch_LowSpeed_Event(lowSpeedStartSm, extendInfoList(i - 1))
                                    overSpeedStartSm = extendInfoList(i)
                                Case EnumSpeedChangeType.正常状态
                                    Batch_NormalRun_Event(normalRunStartSm, extendInfoList(i - 1))
                                    overSpeedStartSm = extendInfoList(i)
                                ' Over speed after over speed extends the current stretch, so no
                                ' event is raised.
                                Case EnumSpeedChangeType.超速状态
                            End Select
                            pre_i_State = EnumSpeedChangeType.超速状态 '更新前一次状态
                    End Select
                End If
                i += 1
            End While

            '为了发生最后一个状态的离开事件，计算最后一帧的开始
            i = extendInfoList.Count
            ' For two or more records, pre_i_State was set from this same last record in the loop,
            ' so the matching branch closes the open stretch. A moving tail gets no final
            ' Run_Event. With one record the loop does nothing and pre_i_State is still stop, so
            ' only a zero speed raises Stop_Event, with that record as both start and end.
            Select Case extendInfoList(i - 1).MyRecSpeed
                Case 0
                    If pre_i_State = EnumSpeedChangeType.停止状态 Then
                        Batch_Stop_Event(runStartSm, extendInfoList(i - 1))
                    End If
                Case Is > osg
                    If pre_i_State = EnumSpeedChangeType.超速状态 Then
                        Batch_OverSpeed_Event(overSpeedStartSm, extendInfoList(i - 1))

                    End If
                Case lsg To osg
                    If pre_i_State = EnumSpeedChangeType.正常状态 Then
                        Batch_NormalRun_Event(normalRunStartSm, extendInfoList(i - 1))
                    End If
                Case Is < lsg
                    If pre_i_State = EnumSpeedChangeType.怠速状态 Then
                        Batch_LowSpeed_Event(lowSpeedStartSm, extendInfoList(i - 1))
                    End If
            End Select
        Catch ex As Exception
            ' An empty list fails on extendInfoList(0) before any event is raised and ends here
            ' with only a log entry.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetExtendInfo")

        End Try
    End Sub
    ''' <summary>
    ''' All five helpers follow this pattern: preEI is the first record of the finished stretch and
    ''' curEI its last. Any failure while building or raising the report, including one thrown by a
    ''' handler, is logged and swallowed, so the calling loop continues.
    ''' </summary>
    Public Sub Batch_OverSpeed_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
        Try
            Dim mySpeedReport As New ClassExtendInfoReport()
            mySpeedReport.PreExtendInfo = preEI
            mySpeedReport.CurExtendInfo = curEI
            ' Sn takes the counter value before the increment, so over-speed reports are numbered
            ' 0, 1, 2 and so on.
            mySpeedReport.Sn = overSpeedCount
            overSpeedCount += 1
            RaiseEvent overSpeed_Event(mySpeedReport, mySpeedReport)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(Batch_OverSpeed_Event))

        End Try
    End Sub
    Public Sub Batch_LowSpeed_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
        Try
            Dim mySpeedReport As New ClassExtendInfoReport()
            mySpeedReport.PreExtendInfo = preEI
            mySpeedReport.CurExtendInfo = curEI
            mySpeedReport.Sn = lowSpeedCount
            lowSpeedCount += 1
            RaiseEvent lowSpeed_Event(mySpeedReport, mySpeedReport)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(Batch_LowSpeed_Event))

        End Try
    End Sub
    Public Sub Batch_Stop_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
        Try
            Dim mySpeedReport As New ClassExtendInfoReport()
            mySpeedReport.PreExtendInfo = preEI
            mySpeedReport.CurExtendInfo = curEI
            mySpeedReport.Sn = stopCount
            stopCount += 1
            RaiseEvent Stop_Event(mySpeedReport, mySpeedReport)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(Batch_Stop_Event))

        End Try
    End Sub
    ''' <summary>
    ''' Called with stopStartSm as preEI, so the report spans a whole moving stretch, including any
    ''' low, normal and over-speed parts inside it.
    ''' </summary>
    Public Sub Batch_Run_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
        Try
            Dim mySpeedReport As New ClassExtendInfoReport()
            mySpeedReport.PreExtendInfo = preEI
            mySpeedReport.CurExtendInfo = curEI
            mySpeedReport.Sn = runCount
            runCount += 1
            RaiseEvent Run_Event(mySpeedReport, mySpeedReport)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(Batch_Run_Event))

        End Try
    End Sub
    Public Sub Batch_NormalRun_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
        Try
            Dim mySpeedReport As New ClassExtendInfoReport()
            mySpeedReport.PreExtendInfo = preEI
            mySpeedReport.CurExtendInfo = curEI
            mySpeedReport.Sn = normalRunCount
            normalRunCount += 1
            RaiseEvent NormalRun_Event(mySpeedReport, mySpeedReport)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(Batch_NormalRun_Event))

        End Try
    End Sub



End Class
