' Wraps Baidu map web-service calls: locating an IP address, turning longitude/latitude into an
' address (XML reply), and searching a place name for coordinates (JSON reply). Each URL starts
' from My.Settings.appBaiduApiAddr. ConvertIp2AddrSyn blocks and returns its result. Every other
' public method starts an HttpWebRequest with BeginGetResponse and passes an Object array as
' state. The matching private callback reads that array by index, parses the reply and raises one
' of the class events. Callbacks run on the request's completion thread, and any exception is only
' logged through ClassMyLog, so no event is raised for it.
Imports System.IO
Imports System.Net
Imports System.Xml.Serialization
Imports NetLibrary.Mapx
Imports CommonDll
Imports NetLibrary
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace BaiduApi

    ''' <summary>
    ''' One place-search hit; property names mirror the JSON field names that Json.NET binds to.
    ''' </summary>
    Public Class ClassBaiduGeocoderJsonResult
        Public Property uid As String
        Public Property detail As String
        Public Property telephone As String
        Public Property street_id As String
        Public Property address As String
        Public Property name As String
        Public Property location As New ClassBaiduLocation
    End Class

    ''' <summary>
    ''' Whole place-search reply. results starts as an empty list, so it is not Nothing when the
    ''' reply has no results field.
    ''' </summary>
    Public Class ClassBaiduGeocoderJsonResponse
        Public Property message As String
        Public Property total As Integer
        Public Property results As New List(Of ClassBaiduGeocoderJsonResult)
        Public Property status As String
    End Class


    ''' <summary>
    ''' The XmlType name lets the serializer match the reply's GeocoderSearchResponse element to
    ''' this class.
    ''' </summary>
    <XmlType("GeocoderSearchResponse")> _
    Public Class ClassBaiduGeocoderSearchResponse
        Public Property result As ClassBaiduAddrResult
        Public Property status As String
    End Class

    ''' <summary>
    ''' Coordinates are kept as the text the service sent, not as numbers.
    ''' </summary>
    Public Class ClassBaiduLocation
        Public Property lng As String
        Public Property lat As String
    End Class

    ''' <summary>
    ''' addressComponent is pre-created, so it exists even when the XML omits it.
    ''' </summary>
    <XmlType("result")> _
    Public Class ClassBaiduAddrResult
        Public Property addressComponent As New ClassBaiduAddressComponent
        Public Property business As String
        Public Property location As ClassBaiduLocation
        Public Property formatted_address As String
    End Class

    Public Class ClassBaiduAddressComponent
        Public Property province As String
        Public Property city As String
        Public Property district As String
        Public Property street As String
        Public Property streetNumber As String
    End Class

    Public Class ClassBaiduAPI

#Region "GPS 2 BAIDU"

        ''' <summary>
        ''' Raised by the GetBaiduCoord callback with the parsed reply and the query text that
        ''' produced it.
        ''' </summary>
        Public Event recBaiduJsonAddr(ByVal o As Object, ByVal addrRsp As ClassBaiduGeocoderJsonResponse, ByVal addr As String)
#End Region

#Region "GPS 2 BAIDU"
        Public Event recBaiduAddr(ByVal o As Object, ByVal addr As ClassBaiduGeocoderSearchResponse, ByVal lng As Double, ByVal lat As Double)
        ''' <summary>
        ''' Raised by the row overload of GetBaiDuAddr, handing back the same grid row that was
        ''' passed in.
        ''' </summary>
        Public Event recBaiduAddrRow(ByVal o As Object, ByVal addr As ClassBaiduGeocoderSearchResponse, ByVal row As System.Windows.Forms.DataGridViewRow)

        ''' <summary>
        ''' 解析IP地址
        ''' </summary>
        Public Shared Function ConvertIp2AddrSyn(ByVal key As String, Optional ByVal ip As String = "") As MMapPoint
            Try
                ' coor=bd09ll asks for the point in Baidu's bd09 longitude/latitude.
                Dim url As String = String.Format(My.Settings.appBaiduApiAddr & "/location/ip?ak={0}&coor=bd09ll", key)
                '需要同步时，ip可为空
                If ip.Length > 0 Then
                    url &= "&ip=" & ip
                End If
                Dim steamRq As HttpWebRequest = WebRequest.Create(url)
                Using steamRsp As StreamReader = New StreamReader(steamRq.GetResponse.GetResponseStream)
                    ' A status of 0 is treated as success; any other status returns Nothing.
                    Dim jsonRsp As JObject = JsonConvert.DeserializeObject(steamRsp.ReadToEnd)
                    If CInt(jsonRsp("status")) = 0 Then
                        Dim content As JObject = jsonRsp("content")
                        Dim point As JObject = content("point")
                        Dim addr As String = content("address")
                        ' X/Y come from content.point and PtName from content.address. Tag keeps
                        ' the ip argument, which is empty when none was given.
                        ConvertIp2AddrSyn = New MMapPoint With {.X = point("x"), _
                                         .Y = point("y"), _
                                         .PtName = addr, _
                                         .Tag = ip}
                        Exit Function
                    Else
                        Return Nothing
                    End If
                End Using
            Catch ex As Exception
                ' A transport or parse failure is logged and ends in Nothing, the same result as a
                ' failed status.
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertIp2AddrSyn")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' The tcp value given to ConvertIP2Addr comes back unchanged, so a handler can match the
        ''' reply to its connection.
        ''' </summary>
        Public Event recBaiduIp2Addr(ByVal o As Object, ByVal mp As MMapPoint, ByVal status As EnumACKResult, ByVal tcp As NetLibrary.TITCP)

        ''' <summary>
        ''' 解析IP地址
        ''' </summary>
        Public Sub ConvertIP2Addr(ByVal key As String, Optional ByVal ip As String = "", Optional ByVal tcp As TITCP = Nothing)
            Try
                Dim url As String = String.Format(My.Settings.appBaiduApiAddr & "/location/ip?ak={0}&coor=bd09ll", key)
                If ip.Length > 0 Then
                    url &= "&ip=" & ip
                End If
                Dim steamRq As HttpWebRequest = WebRequest.Create(url)
                ' The state array order {request, ip, tcp} must match the indexes 0–2 read in
                ' BatchGetBaiduIp2Addr.
                steamRq.BeginGetResponse(New AsyncCallback(AddressOf BatchGetBaiduIp2Addr), New Object() {steamRq, ip, tcp})
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertIP2Addr")
            End Try
        End Sub

        Private Sub BatchGetBaiduIp2Addr(ByVal ir As IAsyncResult)
            Try
                Dim steamRq As HttpWebRequest = CType(ir.AsyncState(0), HttpWebRequest)
                Dim ip As String = CType(ir.AsyncState(1), String)
                Dim tcp As NetLibrary.TITCP = CType(ir.AsyncState(2), NetLibrary.TITCP)
                Using steamRsp As StreamReader = New StreamReader(steamRq.EndGetResponse(ir).GetResponseStream)
                    Dim jsonRsp As JObject = JsonConvert.DeserializeObject(steamRsp.ReadToEnd)
                    ' On success the event carries the built point and 成功_确认. Otherwise it carries
                    ' Nothing and 失败. Either way the sender is the parsed JSON.
                    If CInt(jsonRsp("status")) = 0 Then
                        Dim content As JObject = jsonRsp("content")
                        Dim point As JObject = content("point")
                        Dim addr As String = content("address")
                        Dim mp As New MMapPoint
                        mp.X = point("x")
                        mp.Y = point("y")
                        mp.PtName = addr
                        mp.Tag = ip

                        RaiseEvent recBaiduIp2Addr(jsonRsp, mp, EnumACKResult.成功_确认, tcp)
                    Else
                        RaiseEvent recBaiduIp2Addr(jsonRsp, Nothing, EnumACKResult.失败, tcp)
                    End If
                End Using
                ' An exception before this point means no event is raised, so a caller waiting on
                ' recBaiduIp2Addr hears nothing.
                steamRq = Nothing
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchGetBaiduIp2Addr")
            End Try
        End Sub


        ''' <summary>
        ''' Overload for grid rows: the reply is tied to the given DataGridViewRow, not to
        ''' coordinates.
        ''' </summary>
        Public Sub GetBaiDuAddr(ByVal lng As Double, ByVal lat As Double, ByVal key As String, _
                                 ByVal row As System.Windows.Forms.DataGridViewRow)
            Try

                ' Coordinates are handed to CorrectLngLat with the Baidu map kind before the URL
                ' is built.
                NetLibrary.Mapx.ModuleMapx.CorrectLngLat(EnumIsGoogleMap.百度, lng, lat)
                ' Latitude ({1}) is placed before longitude ({0}). For example, lng 116.4 and lat
                ' 39.9 give location=39.9,116.4.
                Dim steamRq As HttpWebRequest = WebRequest.Create(String.Format(My.Settings.appBaiduApiAddr & "/geocoder?output=xml&location={1},{0}&key={2}", lng, lat, key))
                ' State is {request, row}; GetBaiduAddrRow reads them back at indexes 0 and 1.
                steamRq.BeginGetResponse(New AsyncCallback(AddressOf GetBaiduAddrRow), New Object() {steamRq, row})
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetBaiDuAddr")
            End Try
        End Sub

        ''' <summary>
        ''' Deserializes the XML reply and raises recBaiduAddrRow with the IAsyncResult as sender.
        ''' </summary>
        Private Sub GetBaiduAddrRow(ByVal ir As IAsyncResult)
            Try
                Dim steamRq As HttpWebRequest = CType(ir.AsyncState(0), HttpWebRequest)
                Dim row As System.Windows.Forms.DataGridViewRow = CType(ir.AsyncState(1), System.Windows.Forms.DataGridViewRow)
                Using steamRsp As StreamReader = New StreamReader(steamRq.EndGetResponse(ir).GetResponseStream)

                    Dim xSerializer As New XmlSerializer(GetType(ClassBaiduGeocoderSearchResponse))
                    Dim addr As ClassBaiduGeocoderSearchResponse = xSerializer.Deserialize(steamRsp)
                    RaiseEvent recBaiduAddrRow(ir, addr, row)
                End Using
                steamRq = Nothing
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetBaiduAddrRow")
            End Try
        End Sub

        Public Sub GetBaiDuAddr(ByVal lng As Double, ByVal lat As Double, ByVal key As String)
            Try
                ' Copies are taken before CorrectLngLat, so the event reports the caller's own
                ' coordinates.
                Dim llng As Double = lng
                Dim llat As Double = lat

                NetLibrary.Mapx.ModuleMapx.CorrectLngLat(EnumIsGoogleMap.百度, lng, lat)
                Dim steamRq As HttpWebRequest = WebRequest.Create(String.Format(My.Settings.appBaiduApiAddr & "/geocoder?output=xml&location={1},{0}&key={2}", lng, lat, key))
                ' AddressOf picks the private GetBaiDuAddr(IAsyncResult) overload, because it is
                ' the only one that fits AsyncCallback. State order is {request, lng, lat}.
                steamRq.BeginGetResponse(New AsyncCallback(AddressOf GetBaiDuAddr), New Object() {steamRq, llng, llat})
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetBaiDuAddr")
            End Try
        End Sub

        Private Sub GetBaiDuAddr(ByVal ir As IAsyncResult)
            Try
                Dim steamRq As HttpWebRequest = CType(ir.AsyncState(0), HttpWebRequest)
                Dim lng As Double = CType(ir.AsyncState(1), Double)
                Dim lat As Double = CType(ir.AsyncState(2), Double)
                ' Any failure to reach the service or to parse the XML skips the event.
                Using steamRsp As StreamReader = New StreamReader(steamRq.EndGetResponse(ir).GetResponseStream)
                    Dim xSerializer As New XmlSerializer(GetType(ClassBaiduGeocoderSearchResponse))
                    Dim addr As ClassBaiduGeocoderSearchResponse = xSerializer.Deserialize(steamRsp)
                    ' lng and lat here are the copies from the caller, not the values sent to the
                    ' service.
                    RaiseEvent recBaiduAddr(ir, addr, lng, lat)
                End Using
                steamRq = Nothing
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetBaiduAddr")
            End Try
        End Sub

        Public Sub GetBaiduCoord(ByVal addr As String, ByVal key As String)
            Try
                ' The address goes in at {0} and the key at {1}. The search region is always 全国.
                Dim steamRq As HttpWebRequest = WebRequest.Create(String.Format(My.Settings.appBaiduApiAddr & "/place/v2/search?ak={1}&output=json&query={0}&scope =1&region=全国", addr, key))
                ' State is {request, addr}, so the callback can return the original query text.
                steamRq.BeginGetResponse(New AsyncCallback(AddressOf GetBaiduCoord), New Object() {steamRq, addr})
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetBaiDuAddr")
            End Try
        End Sub

        Private Sub GetBaiduCoord(ByVal ir As IAsyncResult)
            Try
                Dim steamRq As HttpWebRequest = CType(ir.AsyncState(0), HttpWebRequest)
                Dim addr As String = CType(ir.AsyncState(1), String)
                Using steamRsp As StreamReader = New StreamReader(steamRq.EndGetResponse(ir).GetResponseStream)
                    ' Json.NET fills ClassBaiduGeocoderJsonResponse directly. The event fires even
                    ' when status reports an error, so handlers should check status.
                    Dim addrRsp As ClassBaiduGeocoderJsonResponse = JsonConvert.DeserializeObject(Of ClassBaiduGeocoderJsonResponse)(steamRsp.ReadToEnd)
                    RaiseEvent recBaiduJsonAddr(ir, addrRsp, addr)
                End Using
                steamRq = Nothing
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetBaiduAddr")
            End Try
        End Sub

#End Region



    End Class

End Namespace
