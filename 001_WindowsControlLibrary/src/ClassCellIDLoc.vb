' Looks up a location for a (lac, cell) pair through an HTTP service whose base address comes from
' My.Settings.appCellIdApiAddr. GetLoc starts the request and returns at once. GetLocAsync later
' reads the reply on a callback thread, parses the JSON into ClassCellIDLocJson and raises
' RecLacCell. Pairs the service could not resolve, or whose request failed, are stored in
' notFoundList. GetLoc checks that list first, so such pairs are not requested again.
Imports Newtonsoft.Json
Imports CommonDll.ClassMyLog

''' <summary>
''' cellid.cn 查询lac,cellid查询地理经纬度
''' </summary>
Public Class ClassCellIDLoc
    ''' <summary>
    ''' Cache of (lac, cell) pairs not to query again. It is read by GetLoc and written by the
    ''' callback on another thread, so every access is inside SyncLock.
    ''' </summary>
    Dim notFoundList As New List(Of KeyValuePair(Of String, String))
    ''' <summary>
    ''' True only means a request was started; the answer arrives later through RecLacCell. False
    ''' means the pair is already cached as not found, or the request could not be created.
    ''' </summary>
    Function GetLoc(ByVal lac As String, ByVal cell As String, ByVal token As String) As Boolean

        Try

            Dim oneRec As New KeyValuePair(Of String, String)(lac, cell)
            Dim isKnown As Boolean
            SyncLock notFoundList
                isKnown = notFoundList.Contains(oneRec)
            End SyncLock
            If Not isKnown Then
                ' lac, cell and token are placed in the query string as given.
                Dim req As Net.HttpWebRequest = Net.WebRequest.Create(String.Format(My.Settings.appCellIdApiAddr & "/cellid.php?lac={0}&cell_id={1}&token={2}", lac, cell, token))
                '## 异步获取

                req.BeginGetResponse(AddressOf GetLocAsync, New Object() {req, lac, cell})

                Return True
            Else
                WriteEntry(String.Format("原来查找过，没有,lac:{0},cell:{1}", lac, cell))
                Return False
            End If

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetLoc")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The state array is unpacked in the same order GetLoc packed it: request, lac, cell.
    ''' </summary>
    Private Sub GetLocAsync(ByVal ir As IAsyncResult)
        Dim req As Net.HttpWebRequest = CType(ir.AsyncState(0), Net.HttpWebRequest)
        Dim lac As String = CType(ir.AsyncState(1), String)
        Dim cell As String = CType(ir.AsyncState(2), String)
        Try

            With req
                Using sr As New IO.StreamReader(.EndGetResponse(ir).GetResponseStream)

                    Dim JsonSet As New JsonSerializerSettings
                    JsonSet.NullValueHandling = NullValueHandling.Ignore
                    Dim recStr As String = sr.ReadToEnd
                    ' The check ignores case, but only the exact text "Error" is renamed. The
                    ' rename lets that JSON key bind to the SrvError property.
                    If recStr.ToLower.Contains("error") Then
                        recStr = recStr.Replace("Error", "SrvError")
                    End If

                    Try
                        Dim oClassCellIDLocJson As ClassCellIDLocJson = JsonConvert.DeserializeObject(Of ClassCellIDLocJson)(recStr, JsonSet)
                        If oClassCellIDLocJson IsNot Nothing Then
                            ' Only this not-found answer is cached; other error codes allow the
                            ' pair to be asked again.
                            If oClassCellIDLocJson.SrvError = EnumClassCellIdLoc.未查询到结果 Then      '## 此服务器找不到
                                Dim oneRec As New KeyValuePair(Of String, String)(lac, cell)
                                SyncLock notFoundList
                                    notFoundList.Add(oneRec)
                                End SyncLock

                            End If
                            ' Raised for every parsed reply, including not-found ones; subscribers
                            ' receive the raw text and the parsed object.
                            RaiseEvent RecLacCell(recStr, oClassCellIDLocJson)

                        End If
                    Catch ex As Exception
                        ' A reply that cannot be parsed is only logged: no event is raised and the
                        ' pair is not cached.
                        WriteException(ex, TraceEventType.Critical, String.Format("GetLocAsync cellid,recStr:{0}, lac:{1}, cell:{2}", recStr, lac, cell))
                    End Try

                End Using
            End With

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, String.Format("GetLocAsync cellid,recStr:{0}, lac:{1}, cell:{2},exMsg:{3},stack:{4}", "", lac, cell, ex.Message, ex.StackTrace))

            ' When the request itself fails, a not-found result is built and the pair is cached.
            ' The event then carries empty text, so listeners still get an answer.
            Dim oClassCellIDLocJson As New ClassCellIDLocJson
            oClassCellIDLocJson.SrvError = EnumClassCellIdLoc.未查询到结果
            Dim oneRec As New KeyValuePair(Of String, String)(lac, cell)
            SyncLock notFoundList
                notFoundList.Add(oneRec)
            End SyncLock
            RaiseEvent RecLacCell("", oClassCellIDLocJson)

        End Try

    End Sub
    ''' <summary>
    ''' The first argument carries the raw response text, or "" after a failed request, not the
    ''' object that raised the event.
    ''' </summary>
    Event RecLacCell(ByVal sender As Object, ByVal lacCellJson As ClassCellIDLocJson)

End Class

''' <summary>
''' Parsed with NullValueHandling.Ignore, so JSON nulls leave these properties at their defaults,
''' such as 0 for lat and lon.
''' </summary>
Public Class ClassCellIDLocJson
    ''' <summary>
    ''' lac (小区码)：一个城市里面，cellid对应的小区安装区域码
    ''' </summary>
    Public Property lac As UInt32
    ''' <summary>
    ''' cell_id (基站编号)：全国移动网络中基站编号
    ''' </summary>
    Public Property cell_id As UInt32
    ''' <summary>
    ''' lat (纬度)：基站物理坐标，保留小数点后6位
    ''' </summary>
    Public Property lat As Double
    ''' <summary>
    ''' lon (经度)：基站物理坐标，保留小数点后6位
    ''' </summary>
    Public Property lon As Double
    ''' <summary>
    ''' 本月剩余可查次数，免费查询（0.09元/条）
    ''' </summary>
    Public Property balance As UInt16
    ''' <summary>
    ''' 未查询到结果
    ''' </summary>
    Public Property SrvError As EnumClassCellIdLoc

End Class
