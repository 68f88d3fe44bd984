''' <summary>
''' Scans a time-ordered list of ClassSendMsg records for changes in IsPowerOn. For each ended
''' period it raises an event: ACC_PowerOn for a span spent in 行驶 and ACC_PowerOff for a span spent
''' in 熄火. BatchExtendInfoForACCChange drives the scan and calls the two Batch_ methods. Those
''' methods put the span's first and last record into a ClassExtendInfoReport and raise the event
''' with the list itself as sender. Each boundary record's Tag is set to its list index so that
''' handlers can index back into that list.
''' </summary>
Public Class ClassACCReport

#Region "发送事件"

    Public Event ACC_PowerOn(ByVal sender As Object, ByVal ACCReport As ClassExtendInfoReport)
    Public Event ACC_PowerOff(ByVal sender As Object, ByVal ACCReport As ClassExtendInfoReport)

#End Region

    Private accPowerOnCount As Integer = 0
    Private accPowerOffCount As Integer = 0

    ''' <summary>
    ''' 一组数据的最后一个对象与前一组数据最后一个对象比较，
    ''' 动态在动态串中插入有IsPowerOn=0或者1的 信息体
    ''' </summary>
    ''' <param name="extendInfoList"></param>
    ''' <remarks></remarks>
    Public Sub BatchExtendInfoForACCChange(ByVal extendInfoList As List(Of ClassSendMsg))

        Try
            '如果集合为空，则不进行处理
            If extendInfoList.Count = 0 Then Exit Sub
            Dim count As Integer = 0
            ' preState is overwritten by record 0's state before any comparison is made.
            ' preExtendInfo holds the record where the current period began.
            Dim preState As EnumIsPowerOn = EnumIsPowerOn.熄火
            Dim preExtendInfo As New ClassSendMsg

            While count < extendInfoList.Count
                If count >= 1 Then
                    ' A change into 行驶 closes a 熄火 period, so it goes through the power-off path,
                    ' and a change into 熄火 goes through the power-on path. Example: states
                    ' 熄火,熄火,行驶,行驶,熄火 give ACC_PowerOff for records 0 to 2 and ACC_PowerOn for
                    ' records 2 to 4.
                    Select Case extendInfoList(count).IsPowerOn
                        Case EnumIsPowerOn.行驶
                            If extendInfoList(count).IsPowerOn <> preState Then
                                extendInfoList(count).Tag = count
                                Batch_ACC_PowerOff_Event(extendInfoList, preExtendInfo, extendInfoList(count))
                                preExtendInfo = extendInfoList(count)
                            End If
                        Case EnumIsPowerOn.熄火
                            If extendInfoList(count).IsPowerOn <> preState Then
                                extendInfoList(count).Tag = count
                                Batch_ACC_PowerOn_Event(extendInfoList, preExtendInfo, extendInfoList(count))
                                preExtendInfo = extendInfoList(count)
                            End If
                    End Select
                Else
                    preExtendInfo = extendInfoList(count)
                    preExtendInfo.Tag = 0
                End If

                preState = extendInfoList(count).IsPowerOn
                count += 1
            End While

            count = extendInfoList.Count - 1
            ' The still-open last period is reported only when the final record's SystemTime
            ' differs from the period start. In the example record 4 is that start, so nothing
            ' more is raised. A list ending at record 3 would raise ACC_PowerOn for records 2 to
            ' 3.
            If Date.Compare(preExtendInfo.SystemTime, extendInfoList(count).SystemTime) <> 0 Then
                Select Case extendInfoList(count).IsPowerOn
                    Case EnumIsPowerOn.行驶
                        extendInfoList(count).Tag = count
                        Batch_ACC_PowerOn_Event(extendInfoList, preExtendInfo, extendInfoList(count))
                    Case EnumIsPowerOn.熄火
                        extendInfoList(count).Tag = count
                        Batch_ACC_PowerOff_Event(extendInfoList, preExtendInfo, extendInfoList(count))
                End Select
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetExtendInfo")
        End Try

    End Sub


    Public Sub Batch_ACC_PowerOn_Event(ByVal extendinfoList As List(Of ClassSendMsg), ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
        Try
            Dim eir As New ClassExtendInfoReport
            With eir
                .PreExtendInfo = preEI
                .CurExtendInfo = curEI

                ' The event is raised only when both records carry a Vno, and a skipped report
                ' does not advance the counter.
                If preEI.Vno Is Nothing Then Exit Sub
                If curEI.Vno Is Nothing Then Exit Sub


                ' Sn numbers power-on reports per instance and keeps counting across batches.
                ' Power-off reports use their own counter.
                .Sn = accPowerOnCount
                accPowerOnCount += 1

            End With
            RaiseEvent ACC_PowerOn(extendinfoList, eir)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_ACC_PowerOn_Event")
        End Try
    End Sub

    Public Sub Batch_ACC_PowerOff_Event(ByVal extendinfoList As List(Of ClassSendMsg), ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
        Try
            Dim eir As New ClassExtendInfoReport
            With eir

                .PreExtendInfo = preEI
                .CurExtendInfo = curEI

                If preEI.Vno Is Nothing Then Exit Sub
                If curEI.Vno Is Nothing Then Exit Sub

                .Sn = accPowerOffCount
                accPowerOffCount += 1

            End With
            RaiseEvent ACC_PowerOff(extendinfoList, eir)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_ACC_PowerOff_Event")
        End Try
    End Sub

End Class
