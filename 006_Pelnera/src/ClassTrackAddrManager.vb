' Groups coordinates into rounded points, each with a list of (index, vType) pairs, and hands the
' points out one at a time for address lookup. Callers fill the list with Add and then call Start,
' which records the total and starts a 100 ms timer. Each tick calls GetAddr, which raises
' NeedSendAddr for the next point in round-robin order. Remove takes a point out when its reply
' arrives, raises RecAddr and asks for the next point; once the list is empty, GetAddrOver is
' raised and the timer stops.
Imports WindowsControlLibrary

Public Class ClassTrackAddrManager
    ''' <summary>
    ''' Holds one entry per distinct rounded coordinate, because Add merges pairs into an existing
    ''' entry instead of adding a second one.
    ''' </summary>
    Private trackList As New List(Of ClassTrackAddr)
    Private ReadOnly trackLock As New Object
    ''' <summary>
    ''' Scale for rounding coordinates to three decimals before they are stored or compared.
    ''' </summary>
    Private floatCount As Integer = 1000
    Private WithEvents checkTimer As New Timers.Timer '这个定时器是用来定时触发的，不能直接触发
    ''' <summary>
    ''' Position of the next point GetAddr hands out; it wraps to 0 at the end of the list.
    ''' </summary>
    Private trackSendCounter As Integer = 0
    ''' <summary>
    ''' List size captured at Start, used as the denominator for RecProgress.
    ''' </summary>
    Private totalCount As Integer
    Event RecProgress(ByVal sender As Object, ByVal progress As Integer)
    Event RecAddr(ByVal sender As Object, ByVal tr As ClassTrackAddr)

    Event NeedSendAddr(ByVal sender As Object, ByVal tr As ClassTrackAddr)
    Event GetAddrOver(ByVal sender As Object)
    Public Sub Start()
        SyncLock trackLock
            totalCount = trackList.Count
            With checkTimer
                .Interval = 100
                .Enabled = True
            End With
            trackSendCounter = 0
        End SyncLock
        ' Sends the first point right away instead of waiting for the first tick.
        GetAddr(New Object)

    End Sub

    ''' <summary>
    ''' Returns the internal list itself, not a copy, and reads it without taking trackLock.
    ''' </summary>
    Public Function GetTrackList() As List(Of ClassTrackAddr)
        Return trackList
    End Function
    Public Sub Clear()
        SyncLock trackLock
            trackList.Clear()
        End SyncLock
    End Sub

    Public Function GetIndexList(ByVal lng As Double, ByVal lat As Double) As List(Of KeyValuePair(Of Integer, Integer))
        Try
            ' CLng rounds to the nearest integer, with halves going to even, so 116.12345 becomes
            ' 116123.45, then 116123, then 116.123.
            lng = CLng(lng * floatCount) / floatCount
            lat = CLng(lat * floatCount) / floatCount
            SyncLock trackLock
                Dim index As Integer = IsContainsLngLat(lng, lat)
                If index <> -1 Then
                    Return trackList.Item(index).IndexList
                Else
                    Return Nothing
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetIndexList")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Coordinates that round to the same point share one entry, so their pairs build up in one
    ''' IndexList; repeated pairs are kept.
    ''' </summary>
    Public Sub Add(ByVal lng As Double, ByVal lat As Double, ByVal index As Integer, ByVal vType As Integer)
        Dim index2 As Integer
        Dim kv As KeyValuePair(Of Integer, Integer)
        Try
            lng = CLng(lng * floatCount) / floatCount
            lat = CLng(lat * floatCount) / floatCount
            SyncLock trackLock
                index2 = IsContainsLngLat(lng, lat)
                kv = New KeyValuePair(Of Integer, Integer)(index, vType)
                If index2 <> -1 Then
                    trackList.Item(index2).IndexList.Add(kv)
                Else
                    Dim track As New ClassTrackAddr()
                    With track
                        .lng = lng
                        .Lat = lat
                        .IndexList.Add(kv)
                    End With
                    trackList.Add(track)
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetIndexList_Add")
        End Try

    End Sub

    Public Sub Remove(ByVal addrRsp As ClassAddrRsp)
        Dim index As Integer
        Dim lat As Double
        Dim lng As Double
        Dim found As ClassTrackAddr = Nothing
        Try
            ' Stops ticks while the reply is handled; the GetAddr call at the end turns the timer
            ' back on if points remain.
            checkTimer.Enabled = False
            lng = addrRsp.Lng
            lat = addrRsp.Lat

            lng = CLng(lng * floatCount) / floatCount
            lat = CLng(lat * floatCount) / floatCount
            SyncLock trackLock
                index = IsContainsLngLat(lng, lat)
                If index >= 0 Then
                    found = trackList.Item(index)
                    trackList.RemoveAt(index)  '删除
                End If
            End SyncLock
            ' RecAddr is raised outside the lock, with the reply as its sender.
            If found IsNot Nothing Then
                '事件
                RaiseEvent RecAddr(addrRsp, found)
            End If
            GetAddr(New Object)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetIndexList_Remove")
        End Try
    End Sub

    ''' <summary>
    ''' Linear scan using exact Double equality, which matches because stored and searched values
    ''' pass through the same rounding; callers hold trackLock.
    ''' </summary>
    Private Function IsContainsLngLat(ByVal lng As Double, ByVal lat As Double) As Integer
        Dim index As Integer
        Try
            index = 0
            For Each tr As ClassTrackAddr In trackList
                If tr.Lat = lat And tr.lng = lng Then
                    Return index
                End If
                index += 1
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetIndexList_IsContainsLngLat")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Runs from Start, Remove and every tick, so a point can be sent again on later passes until
    ''' its reply removes it.
    ''' </summary>
    Public Sub GetAddr(ByVal sender As Object)
        Dim sendTrack As ClassTrackAddr = Nothing
        Dim isOver As Boolean = False
        Dim remaining As Integer

        Try
            SyncLock trackLock
                ' Takes the point at the counter and advances the counter, wrapping it so the next
                ' call starts again at the front.
                If trackList.Count > 0 And trackSendCounter < trackList.Count Then
                    sendTrack = trackList(trackSendCounter)
                    checkTimer.Enabled = True
                    trackSendCounter += 1
                    If trackSendCounter >= trackList.Count Then
                        trackSendCounter = 0
                    End If
                ElseIf trackList.Count = 0 Then
                    isOver = True
                    checkTimer.Enabled = False
                ElseIf trackSendCounter >= trackList.Count Then
                    trackSendCounter = 0
                    checkTimer.Enabled = True
                End If
                remaining = trackList.Count
            End SyncLock
            If sendTrack IsNot Nothing Then
                RaiseEvent NeedSendAddr(sender, sendTrack)
            End If
            If isOver Then
                RaiseEvent GetAddrOver(sender)
            End If
            ' Progress is reported only when the remaining count is a multiple of 10, including 0;
            ' with 50 points and 20 left, it reports 100 - 40 = 60.
            If remaining Mod 10 = 0 Then
                RaiseEvent RecProgress(sender, 100 - CLng(remaining / totalCount * 100))
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "checkTimer_Tick")
        End Try

    End Sub
    ''' <summary>
    ''' Timers.Timer raises Elapsed on a pool thread, so ticks can overlap with Remove; the lock in
    ''' GetAddr keeps the counter and list consistent.
    ''' </summary>
    Private Sub checkTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        GetAddr(sender)
    End Sub
End Class

Public Class ClassTrackAddr
    Private indexListValue As New List(Of KeyValuePair(Of Integer, Integer))

    Public Property IndexList As List(Of KeyValuePair(Of Integer, Integer))
        Set(ByVal value As List(Of KeyValuePair(Of Integer, Integer)))
            indexListValue = value
        End Set
        Get
            Return indexListValue
        End Get
    End Property

    Private latValue As Double
    Public Property Lat As Double
        Set(ByVal value As Double)
            latValue = value
        End Set
        Get
            Return latValue
        End Get
    End Property

    Private lngValue As Double
    Public Property lng As Double
        Set(ByVal value As Double)
            lngValue = value
        End Set
        Get
            Return lngValue
        End Get
    End Property

    Private tagValue As Object
    Public Property Tag As Object
        Set(ByVal value As Object)
            tagValue = value
        End Set
        Get
            Return tagValue
        End Get
    End Property

End Class
