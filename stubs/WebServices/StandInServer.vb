' STAND-IN: not the real services. A small local HTTP server on 127.0.0.1 that answers, in the shapes the
' project's classes read, the outside web services they call (geocoders and place search, cell and Wi-Fi
' location, SMS gateways, express tracking, road blocks, weather, card balance, the data exchanges and the
' talk platform). Each answer is computed from the request and the small data files in data\.
' Sign-in services answer "refused" unless the caller in the same process (a test) sets SignInAccepted.
Imports System.Threading
Imports System.Web

Public Class SmsRecord
    Public Property Gateway As String = ""
    Public Property Mobiles As String = ""
    Public Property Content As String = ""
    Public Property Account As String = ""
    Public Property Received As Date = Now
End Class

Public Class StandInServer
    ''' <summary>Sign-in (talk platform, weighbridge, data exchange login) is refused unless a test sets this.</summary>
    Public Shared Property SignInAccepted As Boolean = False
    Private Shared ReadOnly smsLock As New Object
    Private Shared ReadOnly smsList As New List(Of SmsRecord)

    ''' <summary>The messages the SMS gateways accepted, oldest first.</summary>
    Public Shared Function SentSms() As List(Of SmsRecord)
        SyncLock smsLock
            Return New List(Of SmsRecord)(smsList)
        End SyncLock
    End Function

    Friend Shared Sub RecordSms(rec As SmsRecord)
        SyncLock smsLock
            smsList.Add(rec)
        End SyncLock
        Console.WriteLine("SMS via {0} to {1}: {2}", rec.Gateway, rec.Mobiles, rec.Content)
    End Sub

    Private ReadOnly listener As New HttpListener
    Private worker As Thread
    Public ReadOnly Property Port As Integer
    Public ReadOnly Property DataDir As String

    Public ReadOnly Property BaseAddress As String
        Get
            Return "http://127.0.0.1:" & Port
        End Get
    End Property

    Public Sub New(port As Integer, Optional dataDir As String = Nothing)
        Me.Port = port
        If dataDir Is Nothing Then dataDir = Path.Combine(Path.GetDirectoryName(GetType(StandInServer).Assembly.Location), "data")
        Me.DataDir = dataDir
        listener.Prefixes.Add(BaseAddress & "/")
    End Sub

    ''' <summary>A free TCP port on 127.0.0.1.</summary>
    Public Shared Function FreePort() As Integer
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    Public Sub Start()
        Data.Load(DataDir)
        WxOpen.DataDir = DataDir
        listener.Start()
        worker = New Thread(AddressOf Listen) With {.IsBackground = True, .Name = "WebServices stand-in"}
        worker.Start()
    End Sub

    Public Sub [Stop]()
        Try
            listener.Stop()
            listener.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Listen()
        While listener.IsListening
            Try
                Dim ctx = listener.GetContext()
                ThreadPool.QueueUserWorkItem(Sub(o) Handle(CType(o, HttpListenerContext)), ctx)
            Catch ex As Exception
                If Not listener.IsListening Then Exit While
            End Try
        End While
    End Sub

    Private Sub Handle(ctx As HttpListenerContext)
        Dim res As StandInResponse
        Try
            res = Route(New StandInRequest(ctx.Request))
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            res = New StandInResponse(ex.Message, "text/plain") With {.Status = 500}
        End Try
        Try
            Dim bytes = res.Encoding.GetBytes(res.Body)
            ctx.Response.StatusCode = res.Status
            ctx.Response.ContentType = res.ContentType & "; charset=" & res.Encoding.WebName
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>Picks the service by the path the real service has (the host is this machine for all).</summary>
    Private Shared Function Route(req As StandInRequest) As StandInResponse
        Dim p = req.Path.ToLowerInvariant()
        Select Case True
            Case p = "/v3/geocode/regeo" : Return Geocoders.GaoDeRegeo(req)
            Case p = "/v3/assistant/inputtips" : Return Geocoders.GaoDeInputTips(req)
            Case p = "/location/ip" : Return Geocoders.BaiduIpLocation(req)
            Case p = "/geocoder" : Return Geocoders.BaiduGeocoderXml(req)
            Case p = "/place/v2/search" : Return Geocoders.BaiduPlaceSearch(req)
            Case p = "/ws/geocoder/v1/" OrElse p = "/ws/geocoder/v1" : Return Geocoders.QQGeocoder(req)
            Case p = "/engine/api/regeocoder/json" : Return Geocoders.SogouRegeocoder(req)
            Case p = "/maps/api/geocode/xml" : Return Geocoders.GoogleGeocodeXml(req)
            Case p = "/cellid.php" : Return CellLocation.CellIdCn(req)
            Case p = "/cell/" OrElse p = "/cell" : Return CellLocation.CellocationCell(req)
            Case p = "/wifi/" OrElse p = "/wifi" : Return CellLocation.CellocationWifi(req)
            Case p = "/" AndAlso req.Query("Action") = "SendSms" : Return Sms.AliSendSms(req)
            Case p = "/sms.aspx" : Return Sms.SoltetixSend(req)
            Case p = "/sdk2/sms_send.asp" : Return Sms.ObsetSend(req)
            Case p = "/poll/query.do" : Return DataExchanges.KuaiDiPollQuery(req)
            Case p = "/autonumber/auto" : Return DataExchanges.KuaiDiAutoNumber(req)
            Case p = "/chinahighway/newmsg.do" : Return DataExchanges.HighWayBlocks(req)
            Case p = "/chinahighway/idlinker.do" : Return DataExchanges.HighWayBlockDetail(req)
            Case p.StartsWith("/logi/five_sheet/") : Return DataExchanges.FiveSheet(req)
            Case p.StartsWith("/apis/") : Return DataExchanges.ZJXL(req)
            Case p = "/station/mobile/serverapi.action" : Return DataExchanges.ChinaMobileAndTalk(req)
            Case p.StartsWith("/api/") : Return DataExchanges.YktBalance(req)
            Case p = "/m/pn12/weather.htm" : Return DataExchanges.Weather(req)
            Case p.StartsWith("/ws/wxopen/") : Return WxOpen.Answer(req)
        End Select
        Return New StandInResponse("no such service on the stand-in: " & req.Path, "text/plain") With {.Status = 404}
    End Function
End Class

Public Class StandInRequest
    Public ReadOnly Property Path As String
    Public ReadOnly Property Method As String
    Public ReadOnly Property RawQuery As String
    Public ReadOnly Property Body As String
    Public ReadOnly Property Headers As Specialized.NameValueCollection
    Public ReadOnly Property RemoteIp As String
    Private ReadOnly queryUtf8 As Specialized.NameValueCollection

    Public Sub New(r As HttpListenerRequest)
        Path = r.Url.AbsolutePath
        Method = r.HttpMethod
        Headers = r.Headers
        Try
            RemoteIp = r.RemoteEndPoint.Address.ToString()
        Catch ex As Exception
            RemoteIp = ""
        End Try
        RawQuery = r.Url.Query.TrimStart("?"c)
        queryUtf8 = HttpUtility.ParseQueryString(RawQuery, Encoding.UTF8)
        If r.HasEntityBody Then
            Using sr As New StreamReader(r.InputStream, Encoding.UTF8)
                Body = sr.ReadToEnd()
            End Using
        Else
            Body = ""
        End If
    End Sub

    ''' <summary>A query value decoded as UTF-8 ("" when absent); names are matched without case.</summary>
    Public Function Query(name As String) As String
        Return If(queryUtf8(name), "").Trim()
    End Function

    ''' <summary>A query value decoded with another encoding (GB2312 for the gateways that send it).</summary>
    Public Function Query(name As String, enc As Encoding) As String
        Return If(HttpUtility.ParseQueryString(RawQuery, enc)(name), "")
    End Function

    ''' <summary>A form value of an x-www-form-urlencoded body.</summary>
    Public Function Form(name As String) As String
        Return If(HttpUtility.ParseQueryString(Body, Encoding.UTF8)(name), "")
    End Function
End Class

Public Class StandInResponse
    Public Property Body As String
    Public Property ContentType As String
    Public Property Status As Integer = 200
    Public Property Encoding As Encoding = Text.Encoding.UTF8

    Public Sub New(body As String, Optional contentType As String = "application/json")
        Me.Body = body
        Me.ContentType = contentType
    End Sub
End Class
