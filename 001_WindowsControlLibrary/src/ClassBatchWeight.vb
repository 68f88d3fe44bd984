' Splits a time-ordered list of ClassSendMsg records into intervals. A scan method finds the next
' stretch where speed stays above a threshold, or at exactly zero, for longer than a given number
' of seconds. A driver method calls that scan repeatedly, each time resuming just past the
' previous interval's end. Both scans report through ByRef begin and end positions that the caller
' must preset to -1, and a stretch is only reported once a record outside it closes it.
' BatchZoneAlertNoAlertSetNew runs the speed-based split inside a logging try block.
Imports System.Collections.Generic
Imports CommonDll

Public Class ClassBatchWeight
    Sub New()
    End Sub

    ''' <summary>
    ''' 根据速度值区分历史信息区间
    ''' </summary>
    ''' <param name="inSmList"></param>
    ''' <param name="minSpeed"></param>
    ''' <param name="minContinueTime"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSmArrayByMinSpeedContinueTime(ByVal inSmList As List(Of ClassSendMsg), minSpeed As Integer, minContinueTime As Integer) As List(Of List(Of ClassSendMsg))
        ' Intervals never overlap, because after each hit the search resumes at endPos + 1. An
        ' empty input, or a search that finds nothing, returns an empty list rather than Nothing.
        Dim i As Integer = 0
        Dim resultV As New List(Of List(Of ClassSendMsg))

        While i < inSmList.Count
            ' Both positions must be reset to -1 on every pass. The scan treats beginPos = -1 as
            ' "no run open" and sets endPos only when a run closes.
            Dim startPos As Integer = -1
            Dim endPos As Integer = -1
            Me.GetQuJianByMinSpeedContinueTime(inSmList, minSpeed, minContinueTime, i, startPos, endPos)

            ' A run that is still open when the list ends leaves endPos at -1, so trailing fast
            ' records are not returned and the loop stops.
            If startPos = -1 OrElse endPos = -1 Then
                Exit While
            End If

            ' The copied interval includes endPos, the first slow record that closed the run.
            ' Example with minSpeed 30 and minContinueTime 300: speeds 10, 40, 50, 20 at 0, 100,
            ' 500 and 600 s give the interval of indices 1 to 3.
            Dim j As Integer = startPos
            Dim v As New List(Of ClassSendMsg)
            While j <= endPos
                v.Add(inSmList.Item(j))
                j = j + 1
            End While

            resultV.Add(v)

            i = endPos + 1
        End While

        Return resultV
    End Function

    ''' <param name="inSmList"></param>
    ''' <param name="minSpeed"></param>
    ''' <param name="minContinueTime"></param>
    ''' <param name="startIndex">开始索引，小于等于此速度所持续的时间是否大于给定值，如果大于等于给定值就将区间起始点置为第一个发生此情况的最接近的点，结束点再循环内一直置为最后一个大于等于此速度的点</param>
    ''' <param name="beginPos"></param>
    ''' <param name="endPos"></param>
    ''' <remarks></remarks>
    Sub GetQuJianByMinSpeedContinueTime(ByVal inSmList As List(Of ClassSendMsg), minSpeed As Integer, minContinueTime As Integer, startIndex As Integer, ByRef beginPos As Integer, ByRef endPos As Integer)
        ' Scans forward from startIndex. The first record faster than minSpeed opens a run, and
        ' later fast records leave beginPos unchanged. The first record at or below minSpeed then
        ' either closes the run or discards it. Slow records seen while no run is open are
        ' skipped.
        Dim i As Integer = startIndex

        While i < inSmList.Count
            Dim curSm As ClassSendMsg = inSmList.Item(i)

            If curSm.MyRecSpeed > minSpeed Then
                If beginPos = -1 Then
                    beginPos = i
                End If
            ElseIf beginPos <> -1 Then
                '到达前一个速度档位下限起
                Dim beginSm As ClassSendMsg = inSmList.Item(beginPos)

                ' The check is strictly greater, so with minContinueTime 300, a slow record 300 s
                ' after the start resets the start, while one 301 s after keeps it. Once a stretch
                ' qualifies, the scan stops at that slow record, which becomes endPos.
                If DateDiff(DateInterval.Second, beginSm.MyRecDate, curSm.MyRecDate) > minContinueTime Then
                    endPos = i
                    Exit While
                Else
                    ' A run that is too short is dropped and the scan goes on, so the next fast
                    ' record starts a fresh run from its own index.
                    beginPos = -1
                End If
            End If

            i = i + 1
        End While

    End Sub

    ''' <summary>
    ''' 根据0速度区分历史信息区间
    ''' </summary>
    ''' <param name="inSmList"></param>
    ''' <param name="minContinueTime"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSmArrayByZeroSpeedContinueTime(ByVal inSmList As List(Of ClassSendMsg), minContinueTime As Integer) As List(Of List(Of ClassSendMsg))
        Dim i As Integer = 0
        Dim resultV As New List(Of List(Of ClassSendMsg))

        While i < inSmList.Count
            Dim startPos As Integer = -1
            Dim endPos As Integer = -1
            Me.GetQuJianByZeroSpeedContinueTime(inSmList, minContinueTime, i, startPos, endPos)

            If startPos = -1 OrElse endPos = -1 Then
                Exit While
            End If

            Dim j As Integer = startPos
            Dim v As New List(Of ClassSendMsg)
            While j <= endPos
                v.Add(inSmList.Item(j))
                j = j + 1
            End While

            resultV.Add(v)

            i = endPos + 1
        End While

        Return resultV
    End Function

    ''' <summary>
    ''' 给定的速度为0行驶时间大于最小行驶时间为一个区间
    ''' </summary>
    ''' <param name="inSmList"></param>
    ''' <param name="minContinueTime"></param>
    ''' <param name="startIndex">开始索引，小于等于此速度所持续的时间是否大于给定值，如果大于等于给定值就将区间起始点置为第一个发生此情况的最接近的点，结束点再循环内一直置为最后一个大于等于此速度的点</param>
    ''' <param name="beginPos"></param>
    ''' <param name="endPos"></param>
    ''' <remarks></remarks>
    Sub GetQuJianByZeroSpeedContinueTime(ByVal inSmList As List(Of ClassSendMsg), minContinueTime As Integer, startIndex As Integer, ByRef beginPos As Integer, ByRef endPos As Integer)
        ' Same scan as the speed-based one with the test turned around. A run is made of records
        ' whose speed is exactly 0 and is closed by the first nonzero record. That closing record
        ' becomes endPos if it comes more than minContinueTime seconds after the run's first
        ' record; otherwise the run is dropped.
        Dim i As Integer = startIndex

        While i < inSmList.Count
            Dim curSm As ClassSendMsg = inSmList.Item(i)

            If curSm.MyRecSpeed = 0 Then
                If beginPos = -1 Then
                    beginPos = i
                End If
            ElseIf beginPos <> -1 Then
                '到达前一个速度档位下限起
                Dim beginSm As ClassSendMsg = inSmList.Item(beginPos)

                ' DateDiff counts whole seconds from the run's first zero-speed record to the
                ' moving record. With minContinueTime 600, a move 601 s later qualifies and one
                ' 600 s later does not.
                If DateDiff(DateInterval.Second, beginSm.MyRecDate, curSm.MyRecDate) > minContinueTime Then
                    endPos = i
                    Exit While
                Else
                    beginPos = -1
                End If
            End If

            i = i + 1
        End While

    End Sub

    Public Function BatchZoneAlertNoAlertSetNew(vi As ClassVehicleInfo, ByRef smList As List(Of ClassSendMsg), Optional minSpeed As Integer = 30, Optional minContinueTime As Integer = 300) As List(Of ClassTransLog)
        Try
            ' The defaults of 30 and 300 apply unless other values are passed. Any exception is
            ' logged as Critical under this method's name and swallowed, and Nothing is returned
            ' on every path.
            Dim allSmArray = Me.GetSmArrayByMinSpeedContinueTime(smList, minSpeed, minContinueTime)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "BatchZoneAlertNoAlertSetNew")
        End Try


        Return Nothing
    End Function

End Class
