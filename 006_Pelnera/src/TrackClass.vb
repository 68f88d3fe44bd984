''' <summary>
''' Groups track points by coordinates rounded to three decimals and then requests an address for
''' each distinct point. Add files each index/type pair under its rounded point. Start fixes the
''' total and sends the first request. GetAddr raises NeedSendAddr for points in turn, and a 100 ms
''' timer calls it again so that points without a reply are requested again. Remove takes a reply,
''' raises RecAddr, drops the matching point and asks for the next one. When no points remain,
''' GetAddrOver fires and the timer stops. Add, Remove and GetAddr share listLock.
''' </summary>
Public Class ClassTrackAddrManager
    '管理类，不允许有重复的经纬度
    Private trackList As New List(Of ClassTrackAddr)
    Private ReadOnly listLock As New Object
    ''' <summary>
    ''' Sets rounding to three decimals: 116.39749 becomes 116397.49, rounds to 116397 and gives
    ''' 116.397. An exact half rounds to the even neighbour.
    ''' </summary>
    Private floatCount As Integer = 1000
    Event RecProgress(sender As Object, progress As Integer)
    Event RecAddr(sender As Object, tr As ClassTrackAddr)
    Event NeedSendAddr(sender As Object, tr As ClassTrackAddr)
    Event GetAddrOver(sender As Object)

    ''' <summary>
    ''' Elapsed runs on a thread-pool thread, so GetAddr can race with Remove, which is why both
    ''' take listLock.
    ''' </summary>
    Private WithEvents checkTimer As New Timers.Timer
    Private trackSendCounter As Integer = 0
    ''' <summary>
    ''' Denominator for the progress percentage, fixed by Start, so call Start only after all Add
    ''' calls.
    ''' </summary>
    Private totalCount As Integer
    Public Sub Start()
        '初始化总数
        totalCount = trackList.Count
        With checkTimer
            .Interval = 100
            .Enabled = True
        End With
        trackSendCounter = 0
        GetAddr(New Object)
    End Sub

    Public Function GetTrackList() As List(Of ClassTrackAddr)
        Return trackList
    End Function

    Public Sub Clear()
        trackList.Clear()
    End Sub

    ''' <summary>
    ''' Applies the same rounding as Add so that a raw coordinate finds its group. Returns Nothing
    ''' when there is no match, otherwise the stored list itself.
    ''' </summary>
    Public Function GetIndexList(lng As Double, lat As Double) As List(Of KeyValuePair(Of Integer, Integer))
        Try
            lng = (Math.Round(lng * floatCount) \ 1) / floatCount
            lat = (Math.Round(lat * floatCount) \ 1) / floatCount
            Dim i As Integer = IsContainsLngLat(lng, lat)
            If i = -1 Then
                Return Nothing
            Else
                Return trackList(i).IndexList
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetIndexList")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Points that round to the same cell share one entry: (116.3971, 39.9081) and (116.3974,
    ''' 39.9079) both become (116.397, 39.908).
    ''' </summary>
    Public Sub Add(lng As Double, lat As Double, index As Integer, vType As Integer)
        Try
            SyncLock listLock
            lng = (Math.Round(lng * floatCount) \ 1) / floatCount
            lat = (Math.Round(lat * floatCount) \ 1) / floatCount
            Dim i As Integer = IsContainsLngLat(lng, lat)
            Dim item As New KeyValuePair(Of Integer, Integer)(index, vType)
            If i = -1 Then
                Dim newTrackAddr As New ClassTrackAddr
                With newTrackAddr
                    .lng = lng
                    .Lat = lat
                    .IndexList.Add(item)
                End With
                trackList.Add(newTrackAddr)
            Else
                trackList(i).IndexList.Add(item)
            End If
            End SyncLock

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetIndexList_Add")
        End Try
    End Sub
    Public Sub Remove(addrRsp As WindowsControlLibrary.ClassAddrRsp)
        Try
            SyncLock listLock
            ' The timer is paused while the list changes; the GetAddr call below turns it on again
            ' if points remain.
            checkTimer.Enabled = False
            Dim lng As Double = addrRsp.Lng
            Dim lat As Double = addrRsp.Lat
            lng = (Math.Round(lng * floatCount) \ 1) / floatCount
            lat = (Math.Round(lat * floatCount) \ 1) / floatCount

            Dim i As Integer = IsContainsLngLat(lng, lat)
            If i >= 0 Then
                ' The event is raised before removal, so handlers receive the point together with
                ' all its index pairs.
                RaiseEvent RecAddr(addrRsp, trackList(i))
                trackList.RemoveAt(i)
            End If
            GetAddr(New Object)
            End SyncLock
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetIndexList_Remove")
        End Try
    End Sub

    ''' <summary>
    ''' Exact Double comparison only works because callers round both sides the same way first.
    ''' </summary>
    Private Function IsContainsLngLat(lng As Double, lat As Double) As Integer
        Try
            Dim i As Integer = 0
            For Each t As ClassTrackAddr In trackList
                If t.Lat = lat And t.lng = lng Then
                    Return i
                End If
                i = i + 1
            Next
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetIndexList_IsContainsLngLat")
        End Try
        Return -1
    End Function

    Public Sub GetAddr(sender As Object)
        Try
            SyncLock listLock

            ' Sends the point at trackSendCounter and advances the counter, wrapping to 0 after
            ' the last point, so unanswered points are sent again cyclically.
            If trackList.Count > 0 And trackSendCounter < trackList.Count Then

                RaiseEvent NeedSendAddr(sender, trackList(trackSendCounter))
                checkTimer.Enabled = True
                trackSendCounter += 1
                If trackSendCounter >= trackList.Count Then trackSendCounter = 0
            Else
                If trackList.Count = 0 Then
                    RaiseEvent GetAddrOver(sender)
                    checkTimer.Enabled = False
                Else
                    If trackSendCounter >= trackList.Count Then
                        trackSendCounter = 0
                        checkTimer.Enabled = True
                    End If
                End If
            End If
            ' Progress is reported only when the remaining count is a multiple of 10. With
            ' totalCount 250 and 120 left, 120/250*100 = 48, so 52 is reported; an empty list
            ' reports 100.
            If trackList.Count Mod 10 = 0 Then
                RaiseEvent RecProgress(sender, CInt(100 - Math.Round(trackList.Count / totalCount * 100) \ 1))
            End If
            End SyncLock
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "checkTimer_Tick")
        End Try

    End Sub

    Private Sub checkTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        GetAddr(sender)
    End Sub
End Class

Public Class ClassTrackAddr
    ''' <summary>
    ''' Each pair holds Key = index and Value = vType, as passed to Add.
    ''' </summary>
    Public Property IndexList As New List(Of KeyValuePair(Of Integer, Integer))
    Public Property Lat As Double
    Public Property lng As Double
    Public Property Tag As Object
End Class
