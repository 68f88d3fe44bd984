''' <summary>
''' Splits one vehicle's time-ordered records into alternating run and stop segments by speed, and
''' reports each segment as an index range through RunOverEvent or StopOverEvent, with the list as
''' sender. BatchSpeedChange first calls BatchFilterLowSpeed, which sets MyRecSpeed to zero on every
''' short or slow moving stretch between two stops, so handlers see those records as stopped. Stops
''' no longer than stopContinueMinute are not reported and fold into the following run.
''' </summary>
Public Class ClassBatchSpeedChange
    Public Sub BatchSpeedChange(smList As List(Of ClassSendMsg), vi As ClassVehicleInfo, Optional ByVal waitCount As Integer = 3, Optional ByVal haveSpeed As Integer = 5, Optional ByVal isBatchRemain As Boolean = True, Optional ByVal stopContinueMinute As Integer = 1)
        Try
            If smList Is Nothing Then
                Return
            End If
            If smList.Count = 0 Then
                Return
            End If
            smList = BatchFilterLowSpeed(smList, waitCount, haveSpeed)
            Dim i As Integer = 0
            Dim preChangeIndex As Integer = -1
            Dim hasStop As Boolean = False
            ' Compares the pairs (i, i + 1) but stops waitCount + 1 records before the end; for
            ' example, 10 records with waitCount 3 check pairs up to (5, 6). preChangeIndex is the
            ' first record of the segment not yet reported.
            While i < smList.Count - waitCount - 1
                Dim preSm As ClassSendMsg = smList(i)
                Dim sm As ClassSendMsg = smList(i + 1)
                If preSm.MyRecSpeed = 0 Then
                    If sm.MyRecSpeed <> 0 Then
                        If preChangeIndex = -1 Then
                            preChangeIndex = 0
                        End If
                        Dim lastRunSm As ClassSendMsg = smList(preChangeIndex)
                        ' A stop is reported only when it lasts more than stopContinueMinute * 60
                        ' seconds, measured from the segment's first record. A shorter stop keeps
                        ' preChangeIndex, so it is absorbed into the run that follows.
                        If DateDiff(DateInterval.Second, lastRunSm.MyRecDate, preSm.MyRecDate) > stopContinueMinute * 60 Then
                            RaiseEvent StopOverEvent(smList, preChangeIndex, i, vi)
                            preChangeIndex = i + 1
                            hasStop = True
                        End If
                    End If
                Else
                    If sm.MyRecSpeed = 0 Then
                        If preChangeIndex = -1 Then
                            preChangeIndex = 0
                        End If
                        ' A run is reported at every change from moving to zero speed, with no
                        ' length check.
                        RaiseEvent RunOverEvent(smList, preChangeIndex, i, vi)
                        preChangeIndex = i + 1
                        hasStop = False
                    End If
                End If
                i += 1
            End While
            ' The tail becomes a run when the last report was a stop or its last record is moving.
            ' Otherwise it becomes a stop if it is long enough.
            If preChangeIndex <> i Then
                If hasStop = False AndAlso smList(i).MyRecSpeed = 0 Then
                    If preChangeIndex = -1 Then
                        preChangeIndex = 0
                    End If
                    Dim lastStopSm As ClassSendMsg = smList(preChangeIndex)
                    Dim curRunSm As ClassSendMsg = smList(i)
                    If DateDiff(DateInterval.Second, lastStopSm.MyRecDate, curRunSm.MyRecDate) > stopContinueMinute * 60 Then
                        RaiseEvent StopOverEvent(smList, preChangeIndex, i, vi)
                        preChangeIndex = i
                        hasStop = True
                    End If
                Else
                    If preChangeIndex = -1 Then
                        preChangeIndex = 0
                    End If

                    RaiseEvent RunOverEvent(smList, preChangeIndex, i, vi)
                    preChangeIndex = i
                    hasStop = False
                End If

            End If

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSpeedChange" & ex.StackTrace)
        End Try


    End Sub
    Public Event RunOverEvent(ByVal sender As Object, ByVal preChangeIndex As Integer, ByVal curIndex As Integer, vi As ClassVehicleInfo)
    Public Event StopOverEvent(ByVal sender As Object, ByVal preChangeIndex As Integer, ByVal curIndex As Integer, vi As ClassVehicleInfo)
    ''' <summary>
    ''' At each zero-speed record, finds the moving stretch up to the next zero and zeroes that
    ''' stretch when IsSpeedLowAndShort returns true; scanning then resumes at that next zero.
    ''' Moving records before the first zero or after the last zero are never changed.
    ''' </summary>
    Private Function BatchFilterLowSpeed(ByVal smList As List(Of ClassSendMsg), Optional ByVal waitCount As Integer = 3, Optional ByVal haveSpeed As Integer = 5) As List(Of ClassSendMsg)
        Try
            Dim i As Integer = 0
            If smList.Count < 1 Then
                Return smList
            End If
            While i < smList.Count
                Dim sm As ClassSendMsg = smList(i)
                If sm.MyRecSpeed = 0 Then
                    Dim nextSpeedIndex As Integer = GetNextHaveSpeed(smList, i)
                    If nextSpeedIndex = -1 Then
                        Exit While
                    End If
                    Dim nextZeroSpeedIndex As Integer = GetNextHaveZeroSpeed(smList, nextSpeedIndex)
                    If nextZeroSpeedIndex <> -1 Then
                        If IsSpeedLowAndShort(smList, nextSpeedIndex, nextZeroSpeedIndex, waitCount, haveSpeed) Then
                            For x = nextSpeedIndex To nextZeroSpeedIndex - 1
                                smList(x).MyRecSpeed = 0
                            Next
                            i = nextZeroSpeedIndex - 1
                        Else
                            i = nextZeroSpeedIndex - 1
                        End If
                    Else
                        i = nextSpeedIndex
                    End If
                End If
                i += 1
            End While
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchFilterLowSpeed" & ex.StackTrace)
        End Try

        Return smList
    End Function
    ''' <summary>
    ''' Examples with the defaults: speeds 4, 6 give two records, fewer than 3, so the result is
    ''' true. Speeds 3, 4, 5 exceed none of 5, so true. Speeds 3, 8, 4 give false.
    ''' </summary>
    Private Function IsSpeedLowAndShort(ByVal smList As List(Of ClassSendMsg), ByVal startIndex As Integer, ByVal endIndex As Integer, Optional ByVal waitCount As Integer = 3, Optional ByVal haveSpeed As Integer = 5) As Boolean
        Dim preIndex As Integer = startIndex
        Dim hasHighSpeed As Boolean = False
        If (endIndex - startIndex) < waitCount Then
            Return True
        End If
        While preIndex < endIndex
            If (smList(preIndex).MyRecSpeed > haveSpeed) Then
                hasHighSpeed = True
            End If
            preIndex += 1
        End While
        Return Not hasHighSpeed
    End Function
    ''' <summary>
    ''' Like GetNextHaveSpeed, returns the first matching index at or after startIndex, or -1 when
    ''' none remains.
    ''' </summary>
    Private Function GetNextHaveZeroSpeed(ByVal smList As List(Of ClassSendMsg), ByVal startIndex As Integer) As Integer
        For i = startIndex To smList.Count - 1
            Dim sm As ClassSendMsg = smList(i)
            If sm.MyRecSpeed = 0 Then
                Return i
            End If
        Next
        Return -1
    End Function
    Private Function GetNextHaveSpeed(ByVal smList As List(Of ClassSendMsg), ByVal startIndex As Integer) As Integer
        For i = startIndex To smList.Count - 1
            Dim sm As ClassSendMsg = smList(i)
            If sm.MyRecSpeed <> 0 Then
                Return i
            End If
        Next
        Return -1
    End Function
End Class
