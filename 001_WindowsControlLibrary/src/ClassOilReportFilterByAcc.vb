''' <summary>
''' Classifies fuel changes over stopped and running periods of a record list. BatchFilter stores
''' the add and subtract gates and then hands the list to an owned ClassACCReport. Its ACC_PowerOff
''' and ACC_PowerOn events come back synchronously to the two handlers, which use the boundary Tags
''' as indices into the sender list. Each handler moves those indices to records where Oil has
''' settled, copies the records between them and subtracts the start Oil from the end Oil. It then
''' raises one of the four oil events with the list as sender, so the gates must be set before the
''' scan starts.
''' </summary>
Public Class ClassOilReportFilterByAcc

#Region "发送事件"
    Public Event NormalOilAdd(ByVal o As Object, ByVal eir As ClassExtendInfoReport)
    Public Event NormalOilSub(ByVal o As Object, ByVal eir As ClassExtendInfoReport)
    Public Event UnNormalOilSub(ByVal o As Object, ByVal eir As ClassExtendInfoReport)
    Public Event UnNormalOilAdd(ByVal o As Object, ByVal eir As ClassExtendInfoReport)
#End Region

#Region "类属性对象"
    Private WithEvents accReport As ClassACCReport
#End Region

#Region "类字段"
    Private oilAddGate As Integer
    Private oilSubGate As Integer

#End Region

    Public Sub New()
        accReport = New ClassACCReport
    End Sub

    Public Sub BatchFilter(ByVal extList As List(Of ClassSendMsg), ByVal oag As Integer, ByVal osg As Integer)
        oilAddGate = oag
        oilSubGate = osg
        accReport.BatchExtendInfoForACCChange(extList)
    End Sub

#Region "过滤"
    Private Sub accReport_ACC_PowerOff(ByVal sender As Object, ByVal ACCReport As ClassExtendInfoReport) Handles accReport.ACC_PowerOff
        Try
            Dim extList As List(Of ClassSendMsg) = sender
            ' Stopped periods whose TotalTime is under 5*60 are not classified.
            If ACCReport.TotalTime < 5 * 60 Then
                Exit Sub
            End If
            Dim preIndex As Integer = CInt(ACCReport.PreExtendInfo.Tag)
            Dim curIndex As Integer = CInt(ACCReport.CurExtendInfo.Tag)
            'ACC On 附近最稳定的状态为最近的一个OIl稳定的状态
            If curIndex > preIndex + 1 Then
                preIndex = preIndex + 1
                curIndex = curIndex - 1
            End If

            ' Only the start moves forward to a settled reading; the end stays at curIndex.
            preIndex = GetStableState(extList, preIndex, curIndex)

            Dim preEI As ClassSendMsg = extList(preIndex)
            Dim curEI As ClassSendMsg = extList(curIndex)
            Dim eir As New ClassExtendInfoReport
            eir.PreExtendInfo = preEI
            eir.CurExtendInfo = curEI
            ' The copy stops before curIndex, and spans of fewer than three records raise no
            ' event.
            Dim atTheStopPeriod As List(Of ClassSendMsg) = CopyArrayList(preIndex, curIndex, extList)
            If atTheStopPeriod.Count < 3 Then Exit Sub
            eir.Tag = atTheStopPeriod
            eir.RunState = EnumCarRunState.停车
            Dim oil As Single = eir.CurExtendInfo.Oil - eir.PreExtendInfo.Oil
            ' Cases are tested in order, so a rise exactly equal to oilAddGate matches the 0.001
            ' To oilAddGate case and is 正常. With oilAddGate 10, a rise of 12 is 正常增加. Zero and
            ' rises are raised as NormalOilAdd, and a fall of exactly oilSubGate counts as 异常减少.
            Select Case oil
                Case Is < 0
                    If Math.Abs(oil) >= oilSubGate Then
                        eir.OilState = EnumOilState.异常减少
                        RaiseEvent UnNormalOilSub(extList, eir)
                    Else
                        eir.OilState = EnumOilState.正常浮动
                        RaiseEvent NormalOilSub(extList, eir)
                    End If
                Case 0
                    eir.OilState = EnumOilState.正常
                    RaiseEvent NormalOilAdd(extList, eir)
                Case 0.001 To oilAddGate
                    eir.OilState = EnumOilState.正常
                    RaiseEvent NormalOilAdd(extList, eir)
                Case Is >= oilAddGate
                    eir.OilState = EnumOilState.正常增加
                    RaiseEvent NormalOilAdd(extList, eir)
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "accReport_ACC_PowerOff")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the records from startIndex up to but not including endIndex, so 3 and 6 give
    ''' records 3, 4 and 5. It returns an empty list when startIndex is not below endIndex, and
    ''' Nothing after logging if indexing fails.
    ''' </summary>
    Public Function CopyArrayList(ByVal startIndex As Integer, ByVal endIndex As Integer, ByVal extendList As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
        Try
            Dim ei As New List(Of ClassSendMsg)
            While startIndex < endIndex
                ei.Add(extendList(startIndex))
                startIndex += 1
            End While
            Return ei
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CopyArrayList")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Walks forward from startIndex+1 to just before endIndex, keeping a reference record. A
    ''' record less than 3 DateDiff minutes after the start whose Oil differs becomes the new
    ''' reference. The first such record whose Oil matches the reference is returned, and later
    ''' records are skipped. Example: Oil 50, 48, 48 from index 3 returns 5; with no match,
    ''' startIndex is returned.
    ''' </summary>
    Public Function GetStableState(ByVal extList As List(Of ClassSendMsg), ByVal startIndex As Integer, ByVal endIndex As Integer) As Integer
        Try
            Dim ei As ClassSendMsg = extList(startIndex)
            Dim st As Date = ei.SystemTime
            Dim index As Integer = startIndex + 1
            While index < endIndex
                If DateDiff(DateInterval.Minute, st, extList(index).SystemTime) < 3 Then
                    If extList(index).Oil <> ei.Oil Then
                        ei = extList(index)
                    Else
                        Return index
                    End If
                End If
                index += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetStableState")
        End Try
        Return startIndex
    End Function

    ''' <summary>
    ''' Runs the same search forward with no end bound. It returns the current index once a record
    ''' matches, lies 3 or more minutes after the start, or is the last record, whose Oil is never
    ''' compared. Example: Oil 40, 39, 39 from index 10 returns 12.
    ''' </summary>
    Public Function GetRunStableStateAF(ByVal extList As List(Of ClassSendMsg), ByVal startIndex As Integer) As Integer
        Try
            Dim ei As ClassSendMsg = extList(startIndex)
            Dim st As Date = ei.SystemTime
            'startIndex当前的相同状态的数据下标
            Dim index As Integer = Math.Min(startIndex + 1, extList.Count - 1)
            While True
                '后面的3分钟内的相同状态是否有不一样的OIL
                If index + 1 < extList.Count Then
                    If DateDiff(DateInterval.Minute, st, extList(index).SystemTime) < 3 Then
                        If extList(index).Oil <> ei.Oil Then
                            ei = extList(index)
                        Else : Return index

                        End If
                    Else : Return index
                    End If
                Else : Return index
                End If
                index += 1
            End While

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetStableState")
        End Try
        Return startIndex
    End Function

    ''' <summary>
    ''' Mirrors the forward search backward, measuring minutes from each earlier record up to the
    ''' start time, and returns 0 past the front. From startIndex 0 it compares record 0 with itself
    ''' and returns 0.
    ''' </summary>
    Public Function GetRunStableStatePre(ByVal extList As List(Of ClassSendMsg), ByVal startIndex As Integer) As Integer
        Try
            Dim ei As ClassSendMsg = extList(startIndex)
            Dim st As Date = ei.SystemTime
            'startIndex当前的相同状态的数据下标
            Dim index As Integer = Math.Max(startIndex - 1, 0)
            While True
                If index >= 0 Then
                    If DateDiff(DateInterval.Minute, extList(index).SystemTime, st) < 3 Then
                        If extList(index).Oil <> ei.Oil Then
                            ei = extList(index)
                        Else : Return index

                        End If
                    Else : Return index
                    End If
                Else : Return 0
                End If
                index -= 1
            End While

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetStableState")
        End Try
        Return startIndex
    End Function


    Private Sub accReport_ACC_PowerOn(ByVal sender As Object, ByVal ACCReport As ClassExtendInfoReport) Handles accReport.ACC_PowerOn
        Try
            Dim extList As List(Of ClassSendMsg) = sender
            ' Running periods under 3*60 are not classified.
            If ACCReport.TotalTime < 3 * 60 Then Exit Sub
            Dim preIndex As Integer = CInt(ACCReport.PreExtendInfo.Tag)
            Dim curIndex As Integer = CInt(ACCReport.CurExtendInfo.Tag)

            ' The running span is widened by one record each way within the list, so Tags 4 and 9
            ' in 12 records become 3 and 10. Both ends then move outward to settled readings.
            If preIndex > 0 Then preIndex = preIndex - 1
            If curIndex + 1 < extList.Count Then curIndex = curIndex + 1


            preIndex = GetRunStableStatePre(extList, preIndex)
            Dim preEI As ClassSendMsg = extList(preIndex)

            curIndex = GetRunStableStateAF(extList, curIndex)

            Dim curEI As ClassSendMsg = extList(curIndex)
            Dim eir As New ClassExtendInfoReport
            eir.PreExtendInfo = preEI
            eir.CurExtendInfo = curEI
            Dim atTheRunPeriod As List(Of ClassSendMsg) = CopyArrayList(preIndex, curIndex, extList)
            If atTheRunPeriod.Count < 3 Then Exit Sub
            eir.Tag = atTheRunPeriod
            eir.RunState = EnumCarRunState.行驶
            Dim oil As Single = eir.CurExtendInfo.Oil - eir.PreExtendInfo.Oil

            ' Every non-abnormal result, rises included, is raised as NormalOilSub. A fall of
            ' exactly oilSubGate is 正常浮动 here, so with oilSubGate 5 a difference of -5 is 正常浮动 and
            ' -6 is 异常减少.
            Select Case oil
                Case Is > oilAddGate
                    eir.OilState = EnumOilState.异常增加
                    RaiseEvent UnNormalOilAdd(extList, eir)
                Case 0.001 To oilAddGate
                    eir.OilState = EnumOilState.正常浮动
                    RaiseEvent NormalOilSub(extList, eir)
                Case 0
                    eir.OilState = EnumOilState.正常
                    RaiseEvent NormalOilSub(extList, eir)
                Case Is < 0
                    If Math.Abs(oil) <= oilSubGate Then
                        eir.OilState = EnumOilState.正常浮动
                        RaiseEvent NormalOilSub(extList, eir)
                    Else
                        eir.OilState = EnumOilState.异常减少
                        RaiseEvent UnNormalOilSub(extList, eir)
                    End If
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "accReport_ACC_PowerOn")
        End Try
    End Sub

#End Region

End Class
