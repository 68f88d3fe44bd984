' Looks up a Wi-Fi MAC address against a configured HTTP location service and reports the parsed
' result through the RecLacCell event. GetWifi starts an asynchronous request unless the MAC is
' already in a shared list of misses. GetWifiAsync runs as the response callback: it parses the
' JSON, records new misses in that list and raises the event. Both methods lock the list because
' callbacks can run on other threads while GetWifi is being called.
Imports System.Net
Imports System.IO
Imports NetLibrary.ModuleString
Imports CommonDll

Public Class ClassCellLocationWifi
    ''' <summary>
    ''' MACs that came back with no result or with a zero coordinate. The list is kept for the
    ''' object's lifetime and only grows, so a MAC in it is not requested again.
    ''' </summary>
    Private notFoundList As New List(Of String)
    Public Sub GetWifi(ByVal mac As String)
        Try
            Dim found As Boolean
            SyncLock notFoundList
                found = notFoundList.Contains(mac)
            End SyncLock
            If Not found Then
                Dim request As HttpWebRequest = CType(WebRequest.Create(String.Format(My.Settings.appCellocationApiAddr & "/wifi/?mac={0}&output=json", mac)), HttpWebRequest)
                ' The request and the MAC travel together as a two-element array in the async
                ' state. GetWifiAsync reads them back by index 0 and 1, so the order here must
                ' match.
                request.BeginGetResponse(New AsyncCallback(AddressOf GetWifiAsync), New Object() {request, mac})
            Else
                ClassMyLog.WriteEntry(String.Format("原来查找过，没有,mac:{0}", mac))
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "GetWifi")
        End Try
    End Sub
    Private Sub GetWifiAsync(ByVal ir As IAsyncResult)
        Dim request As HttpWebRequest = CType(ir.AsyncState(0), HttpWebRequest)
        Dim mac As String = ir.AsyncState(1)
        Try
            Using sReader As New StreamReader(request.EndGetResponse(ir).GetResponseStream)
                Dim jsetings As New Newtonsoft.Json.JsonSerializerSettings
                jsetings.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore
                Dim recStr = sReader.ReadToEnd()
                Try
                    ClassMyLog.WriteEntry(recStr)
                    Dim lacCellJson As ClassCellLocationLocJson = Newtonsoft.Json.JsonConvert.DeserializeObject(Of ClassCellLocationLocJson)(recStr, jsetings)
                    If lacCellJson IsNot Nothing Then
                        SyncLock notFoundList
                            If lacCellJson.errcode = EnumClassCellIdLoc.未查询到结果 Then '向列表插入 未查询到结果的
                                notFoundList.Add(mac)
                            End If
                            ' A MAC can be added by both checks, but Contains still finds it
                            ' either way.
                            If lacCellJson.lon = 0 Or lacCellJson.lat = 0 Then
                                notFoundList.Add(mac)
                            End If
                        End SyncLock
                        lacCellJson.mac = mac
                        RaiseEvent RecLacCell(recStr, lacCellJson)
                    End If
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, String.Format("GetWifiAsync,recStr:{0}, mac:{1}", recStr, mac))
                End Try
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, String.Format("GetWifiAsync,recStr:{0}, mac:{1},exMsg:{2},stack:{3}", "", mac, ex.Message, ex.StackTrace))
            ' On any network or read failure, handlers get an empty result carrying the not-found
            ' code. Its mac is left unset, unlike on the success path.
            Dim lacCellJson As New ClassCellLocationLocJson
            lacCellJson.errcode = EnumClassCellIdLoc.未查询到结果
            RaiseEvent RecLacCell("", lacCellJson)
        End Try
    End Sub
    Public Event RecLacCell(ByVal sender As Object, ByVal lacCellJson As ClassCellLocationLocJson)


End Class
