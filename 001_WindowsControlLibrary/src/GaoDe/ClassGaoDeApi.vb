' Turns longitude/latitude points into address text through the GaoDe reverse-geocoding web API
' without blocking the caller. GetGaoDeAddr queues each point with its row index, and a one-second
' timer takes one point per tick and sends an asynchronous HTTP request. The response callback
' cleans up the JSON, builds an address string and raises recGaoDeAddr and recGaoDeAddrRow. On a
' failure both events are raised with a Nothing result, so subscribers still learn that the
' request finished.
Imports System.Timers
Imports WindowsControlLibrary.GaoDe
Imports Newtonsoft.Json
Imports CommonDll

Namespace GaoDe
    <Serializable> _
    Public Class ClassGaoDeApi
        ''' <summary>
        ''' o receives the IAsyncResult of the request. GaoDeAddrResult is Nothing when the request
        ''' or parse failed. recommandStr is the composed address, or an empty string.
        ''' </summary>
        Public Delegate Sub recGaoDeAddrEventHandler(ByVal o As Object, ByVal GaoDeAddrResult As GaoDeAddrResult, ByVal lng As Double, ByVal lat As Double, ByVal recommandStr As String)
        Public Delegate Sub recGaoDeAddrRowEventHandler(ByVal o As Object, ByVal GaoDeAddrResult As GaoDeAddrResult, ByVal lng As Double, ByVal lat As Double, ByVal recommandStr As String, ByVal rowIndex As Integer)
        ''' <summary>
        ''' The key is formatted into the query string of every request.
        ''' </summary>
        Private GaoDeKey As String = ""
        ''' <summary>
        ''' The timer and row indexes are excluded from serialization, while the key and point queue are serialized.
        ''' </summary>
        <NonSerialized()> _
        Private WithEvents checkTimer As New Timers.Timer
        ''' <summary>
        ''' Pairs by position with rowCache. Both queues are only changed together under SyncLock
        ''' requestCache, so the Nth point always dequeues with the Nth row index.
        ''' </summary>
        Private requestCache As New Queue(Of KeyValuePair(Of Double, Double))
        <NonSerialized()> _
        Private rowCache As New Queue(Of Integer)

        Public Sub New(ByVal key As String)
            GaoDeKey = key
            requestCache.Clear()
            ' The interval is 1000 ms, which limits sending to one request per second. The timer
            ' stays off until the first point is queued.
            checkTimer.Interval = 1000
        End Sub
        Public Sub GetGaoDeAddr(ByVal lng As Double, ByVal lat As Double, ByVal rowindex As Integer)
            Try
                ' A point with a zero or negative coordinate is dropped without raising any event,
                ' so its row never gets a callback.
                If lng <= 0 Or lat <= 0 Then
                    Return
                End If
                SyncLock requestCache
                    requestCache.Enqueue(New KeyValuePair(Of Double, Double)(lng, lat))
                    rowCache.Enqueue(rowindex)
                    ' The timer restarts here after it has stopped itself on an empty queue.
                    If checkTimer.Enabled = False Then
                        checkTimer.Enabled = True
                    End If
                End SyncLock
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetGaoDeAddr")
            End Try
        End Sub


        Private Sub BatchGetGaoDeAddr(ByVal lng As Double, ByVal lat As Double)
            Try
                Dim iglng As Double = lng
                Dim iglat As Double = lat
                ' The lookup covers a 1000 m radius with extensions=all. The response supplies the
                ' pois, roads and roadinters lists that are cleaned up in the callback.
                Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(String.Format(My.Settings.appGaoDeApiAddr & "/v3/geocode/regeo?location={0},{1}&key={2}&s=rsv3&radius=1000&extensions=all", lng, lat, GaoDeKey))
                ' The state array holds the request and coordinates but no row index, so the
                ' callback raises only recGaoDeAddr.
                request.BeginGetResponse(AddressOf GetGaoDeAddr, New Object() {request, iglng, iglat})
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetGaoDeAddr")
            End Try
        End Sub

        Private Sub GetGaoDeAddr(ByVal ir As IAsyncResult)
            Try
                Dim request As Net.HttpWebRequest = ir.AsyncState(0)
                Dim iglng As Double = ir.AsyncState(1)
                Dim iglat As Double = ir.AsyncState(2)
                Using sReader As New System.IO.StreamReader(request.EndGetResponse(ir).GetResponseStream, True)
                    Dim recData As String = sReader.ReadToEnd

                    ' Every empty array becomes an empty single-quoted string, and then pois,
                    ' roads and roadinters are forced back to arrays, including when they arrive
                    ' as {}. For example, "city":[] becomes "city":'' and is read as an empty
                    ' string, while "roads":[] stays an empty array.
                    recData = recData.Replace("[]", "''")
                    recData = recData.Replace("pois"":''", "pois"":[]")
                    recData = recData.Replace("roads"":''", "roads"":[]")
                    recData = recData.Replace("roadinters"":''", "roadinters"":[]")
                    recData = recData.Replace("pois"":{}", "pois"":[]")
                    recData = recData.Replace("roads"":{}", "roads"":[]")
                    recData = recData.Replace("roadinters"":{}", "roadinters"":[]")
                    Try
                        Dim result As GaoDeAddrResult = JsonConvert.DeserializeObject(Of GaoDeAddrResult)(
                            recData
                            )
                        Dim addstr As String = ""
                        ' The check is case-insensitive. When info is not ok, the events still
                        ' fire, with an empty address and success left unset.
                        If result.info.ToLower() = "ok" Then
                            With result.regeocode
                                addstr = .formatted_address
                                If .roads.Length > 0 Then
                                    ' The address is built as formatted_address plus a space and
                                    ' the text of the first road, if there is one.
                                    addstr += " " + .roads(0).ToString
                                End If
                            End With
                            result.success = True
                        End If

                        RaiseEvent recGaoDeAddr(ir, result, iglng, iglat, addstr)
                        ' A state array with a fourth element came from BatchGetGaoDeAddrRow. In
                        ' that case the row-specific event is raised as well, after recGaoDeAddr.
                        If CType(ir.AsyncState, Object()).Length > 3 Then
                            RaiseEvent recGaoDeAddrRow(ir, result, iglng, iglat, addstr, ir.AsyncState(3))
                        End If
                    Catch ex As Exception
                        ' The raw response body is logged so that parse failures can be inspected.
                        ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetGaoDeAddr111 " + recData)
                        RaiseGaoDeAddrFailed(ir)
                    End Try
                End Using
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetGaoDeAddr")
                RaiseGaoDeAddrFailed(ir)
            End Try
        End Sub

        ''' <summary>
        ''' Subscribers receive the original coordinates and row index with a Nothing result and an
        ''' empty string. This lets them tell a failed lookup apart from a successful one that has
        ''' no address.
        ''' </summary>
        Private Sub RaiseGaoDeAddrFailed(ByVal ir As IAsyncResult)
            Try
                Dim state As Object() = CType(ir.AsyncState, Object())
                RaiseEvent recGaoDeAddr(ir, Nothing, state(1), state(2), "")
                If state.Length > 3 Then
                    RaiseEvent recGaoDeAddrRow(ir, Nothing, state(1), state(2), "", state(3))
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetGaoDeAddr")
            End Try
        End Sub

        Private Sub BatchGetGaoDeAddrRow(ByVal lng As Double, ByVal lat As Double, ByVal rowIndex As Integer)
            Try
                Dim iglng As Double = lng
                Dim iglat As Double = lat
                Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(String.Format(My.Settings.appGaoDeApiAddr & "/v3/geocode/regeo?location={0},{1}&key={2}&s=rsv3&radius=1000&extensions=all", lng, lat, GaoDeKey))
                ' The row index travels as the fourth state element. Through the GetGaoDeAddr
                ' callback it reaches both events.
                request.BeginGetResponse(AddressOf GetGaoDeAddr, New Object() {request, iglng, iglat, rowIndex})
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetGaoDeAddr")
            End Try
        End Sub

        ''' <summary>
        ''' This callback reads the row index unconditionally and raises only recGaoDeAddrRow. It
        ''' does not set success, and on an exception it only logs, without raising a failure event.
        ''' </summary>
        Private Sub GetGaoDeAddrRow(ByVal ir As IAsyncResult)
            Try
                Dim request As Net.HttpWebRequest = ir.AsyncState(0)
                Dim iglng As Double = ir.AsyncState(1)
                Dim iglat As Double = ir.AsyncState(2)
                Dim index As Integer = ir.AsyncState(3)
                Using sReader As New System.IO.StreamReader(request.EndGetResponse(ir).GetResponseStream, True)
                    Dim recData As String = sReader.ReadToEnd
                    recData = recData.Replace("[]", "''")
                    recData = recData.Replace("pois"":''", "pois"":[]")
                    recData = recData.Replace("roads"":''", "roads"":[]")
                    recData = recData.Replace("roadinters"":''", "roadinters"":[]")
                    recData = recData.Replace("pois"":{}", "pois"":[]")
                    recData = recData.Replace("roads"":{}", "roads"":[]")
                    recData = recData.Replace("roadinters"":{}", "roadinters"":[]")
                    Dim result As GaoDeAddrResult = JsonConvert.DeserializeObject(Of GaoDeAddrResult)(recData)
                    Dim addstr As String = ""
                    If result.info.ToLower() = "ok" Then
                        With result.regeocode
                            addstr = .formatted_address
                            If .roads.Length > 0 Then
                                addstr += " " + .roads(0).ToString
                            End If
                        End With
                    End If

                    RaiseEvent recGaoDeAddrRow(ir, result, iglng, iglat, addstr, index)
                End Using
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetGaoDeAddr")
            End Try
        End Sub


        Public Event recGaoDeAddr As recGaoDeAddrEventHandler

        Public Event recGaoDeAddrRow As recGaoDeAddrRowEventHandler

        ''' <summary>
        ''' Timers.Timer raises Elapsed on a pool thread, which is why the lock is needed. Each tick
        ''' sends at most one request, so five queued points take about five ticks, and the sixth
        ''' tick finds the queue empty and disables the timer.
        ''' </summary>
        Private Sub checkTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles checkTimer.Elapsed
            Try
                SyncLock requestCache
                    If requestCache.Count > 0 Then
                        Dim par As KeyValuePair(Of Double, Double) = requestCache.Dequeue
                        BatchGetGaoDeAddrRow(par.Key, par.Value, rowCache.Dequeue)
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
