' Reverse-geocodes coordinates through the Sogou web API at a steady pace. GetSogouAddr queues a
' point and starts a one-second timer. Each timer tick takes one point off the queue, converts it
' and starts an asynchronous HTTP request. The callback reads the GBK JSON reply, builds an
' address string and raises recSogouAddr with the coordinates that were queued. The queue is
' shared by caller threads and timer threads and is guarded by SyncLock. The timer switches itself
' off once the queue is empty.
Imports CommonDll
Imports NetLibrary.Mapx
Imports System.Timers
Namespace Sogou
Public Class ClassSogouApi

    Dim SogouKey As String = ""
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on thread-pool threads, so the queue is always accessed
    ''' under a lock.
    ''' </summary>
    Dim WithEvents checkTimer As New System.Timers.Timer
    Private requestCache As New Queue(Of KeyValuePair(Of Double, Double))

    Public Sub New(ByVal key As String)
        SogouKey = key
        requestCache.Clear()
        ' The timer is not started here. It first runs when a point is queued, and with a 1000 ms
        ' interval at most one request starts per second.
        checkTimer.Interval = 1000
    End Sub
    Public Sub GetSogouAddr(ByVal lng As Double, ByVal lat As Double)
        Try
            ' Points with a zero or negative longitude or latitude are dropped silently; for
            ' example, (0, 39.9) never reaches the queue.
            If lng <= 0 Or lat <= 0 Then Exit Sub
            SyncLock requestCache
                requestCache.Enqueue(New KeyValuePair(Of Double, Double)(lng, lat))
                If checkTimer.Enabled = False Then checkTimer.Enabled = True
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetSogouAddr")
        End Try
    End Sub
    Private Sub BatchGetSogouAddr(ByVal lng As Double, ByVal lat As Double)
        Try
            ' The incoming values are copied before DeCorrectLngLat so that the event reports the
            ' coordinates the caller queued.
            Dim lngMark As Double = lng
            Dim latMark As Double = lat
            DeCorrectLngLat(EnumIsGoogleMap.isBaidu, lng, lat)
            ' In the query, {1} is lng and {0} is lat, so points is written as longitude,latitude.
            Dim r As System.Net.HttpWebRequest = System.Net.HttpWebRequest.Create(String.Format(My.Settings.appSogouApiAddr & "/engine/api/regeocoder/json?points={1},{0}&type=1", lat, lng, SogouKey))
            ' The state array order (request, lng, lat) must match the indexes the callback reads.
            r.BeginGetResponse(AddressOf GetSogouAddr, New Object() {r, lngMark, latMark})
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetSogouAddr")
        End Try
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread, so recSogouAddr is raised on that thread and not on the UI
    ''' thread.
    ''' </summary>
    Private Sub GetSogouAddr(ByVal ir As IAsyncResult)
        Try
            Dim r As System.Net.HttpWebRequest = CType(ir.AsyncState(0), System.Net.HttpWebRequest)
            Dim lngMark As Double = CType(ir.AsyncState(1), Double)
            Dim latMark As Double = CType(ir.AsyncState(2), Double)

            Using sr As New IO.StreamReader(r.EndGetResponse(ir).GetResponseStream(), System.Text.Encoding.GetEncoding("GBK"))
                Dim sogouResult As SogouAddrResult = Newtonsoft.Json.JsonConvert.DeserializeObject(Of SogouAddrResult)(sr.ReadToEnd)
                Dim recommandStr As String = ""
                ' The address uses only the first data entry. When the status is not "ok", the
                ' event still fires, with an empty recommandStr.
                If sogouResult.status = "ok" Then
                    With sogouResult.response
                        recommandStr = .data(0).province & " " & .data(0).city & " " & .data(0).district & " " & .data(0).address
                    End With
                End If

                RaiseEvent recSogouAddr(ir, sogouResult, lngMark, latMark, recommandStr)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetSogouAddr")
        End Try
    End Sub
    Public Event recSogouAddr(ByVal o As Object, ByVal SogouAddrResult As SogouAddrResult, ByVal lng As Double, ByVal lat As Double, ByVal recommandStr As String)

    ''' <summary>
    ''' Each tick sends one point. With three points queued, the ticks at 1 s, 2 s and 3 s send
    ''' them, and the fourth tick finds the queue empty and stops the timer.
    ''' </summary>
    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            SyncLock requestCache
                If requestCache.Count > 0 Then
                    Dim point As KeyValuePair(Of Double, Double) = requestCache.Dequeue
                    BatchGetSogouAddr(point.Key, point.Value)
                Else
                    checkTimer.Enabled = False
                    Exit Sub
                End If
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "checkTimer_Elapsed")
        End Try
    End Sub

End Class
End Namespace
