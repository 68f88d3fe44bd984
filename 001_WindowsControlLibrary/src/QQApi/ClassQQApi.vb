' Reverse-geocodes coordinates through a web service at no more than one new request per second.
' GetQQAddr(lng, lat) queues a pair and starts a one-second timer. Each tick dequeues one pair,
' converts it and starts an asynchronous HTTP request. The callback parses the JSON reply, builds
' a readable address string and raises recQQAddr with the caller's original coordinates. The queue
' is shared between callers and the timer's thread-pool thread, so every access to it happens
' under SyncLock.
Imports System.IO
Imports System.Net
Imports CommonDll

Namespace QQApi
    Public Class ClassQQApi
        Private qqKey As String = ""
        ''' <summary>
        ''' 检查定时器
        ''' </summary>
        ''' <remarks></remarks>
        Private WithEvents checkTimer As New System.Timers.Timer

        ''' <summary>
        ''' 缓存，用于请求地址
        ''' </summary>
        ''' <remarks></remarks>
        Dim requestCache As New Queue(Of KeyValuePair(Of Double, Double))

        Public Sub New(ByVal key As String)
            qqKey = key
            requestCache.Clear()
            ' Interval is set here, but the timer stays off until the first coordinate is queued.
            checkTimer.Interval = 1000
        End Sub

        Public Sub GetQQAddr(ByVal lng As Double, ByVal lat As Double)
            Try
                ' Only pairs where both values are positive are queued; zero or negative
                ' coordinates are ignored.
                If lng <= 0 Or lat <= 0 Then Exit Sub
                SyncLock requestCache
                    requestCache.Enqueue(New KeyValuePair(Of Double, Double)(lng, lat))
                    If Not checkTimer.Enabled Then
                        checkTimer.Enabled = True
                    End If
                End SyncLock
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetQQAddr")
            End Try
        End Sub

        Private Sub BatchGetQQAddr(ByVal lng As Double, ByVal lat As Double)
            Try
                ' The unconverted values are kept so that recQQAddr reports what the caller passed
                ' in, not the converted pair.
                Dim lngDef = lng
                Dim latDef = lat

                ''从百度坐标转到谷歌
                NetLibrary.Mapx.ModuleMapx.DeCorrectLngLat(NetLibrary.Mapx.EnumIsGoogleMap.GoogleMap, lng, lat)

                Dim request As System.Net.HttpWebRequest
                ' The service expects latitude first, so the URL takes lat, then lng; get_poi=1
                ' asks for nearby points of interest, which the callback reads.
                request = WebRequest.Create(String.Format(My.Settings.appQQApiAddr & "/ws/geocoder/v1/?location={0},{1}&key={2}&get_poi=1", lat, lng, qqKey))
                ' The callback reads this state array by position (0 request, 1 lng, 2 lat), so
                ' the order must stay matched.
                request.BeginGetResponse(AddressOf GetQQAddr, New Object() {request, lngDef, latDef})
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetQQAddr")
            End Try
        End Sub

        Private Sub GetQQAddr(ByVal ir As System.IAsyncResult)
            Try
                Dim myRequest = DirectCast(ir.AsyncState(0), HttpWebRequest)
                Dim lng As Double = CDbl(ir.AsyncState(1))
                Dim lat As Double = CDbl(ir.AsyncState(2))
                ' HTTP or network failures throw here, are logged, and raise no event.
                Dim s = myRequest.EndGetResponse(ir)
                Using reader As New StreamReader(s.GetResponseStream)
                    Dim re As String = reader.ReadToEnd()
                    Dim qqAddr = Newtonsoft.Json.JsonConvert.DeserializeObject(Of qqAddrResult)(re)

                    Dim remondStr As String = ""
                    ' Status 0 is success. Otherwise the event is still raised, but with an empty
                    ' recommendation string.
                    If qqAddr.status = 0 Then
                        With qqAddr.result
                            remondStr = .address & " " & .address_reference.town.ToString & " " & .address_reference.village.ToString
                            If .pois.Length > 0 Then
                                Dim poi As Poi = .pois(0)
                                ' Only the nearest listed POI is used; its distance is divided by
                                ' 1000 and shown in kilometres with two decimals, so 1234 becomes
                                ' 1.23.
                                remondStr &= String.Format(" 离{0}{1}千米", poi.title, (poi._distance / 1000).ToString("f2"))
                            End If
                        End With
                    End If
                    ' Raised on the response's callback thread, not the caller's thread.
                    RaiseEvent recQQAddr(ir, qqAddr, lng, lat, remondStr)
                End Using
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetQQAddr")
            End Try

        End Sub

        Public Event recQQAddr(ByVal o As Object, ByVal qqAddrResult As qqAddrResult, ByVal lng As Double, ByVal lat As Double,
                               ByVal recommandStr As String)

        Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
            Try
                SyncLock requestCache
                    ' One request per tick; when the queue is empty the timer turns itself off,
                    ' and the next GetQQAddr turns it back on.
                    If requestCache.Count > 0 Then
                        Dim item As KeyValuePair(Of Double, Double) = requestCache.Dequeue
                        BatchGetQQAddr(item.Key, item.Value)
                    Else
                        checkTimer.Enabled = False
                    End If
                End SyncLock
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "checkTimer_Elapsed")
            End Try
        End Sub
    End Class


End Namespace
