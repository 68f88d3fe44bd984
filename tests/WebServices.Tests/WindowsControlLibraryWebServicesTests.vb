Imports System.Text
Imports NetLibrary.Mapx
Imports WebServices
Imports WindowsControlLibrary

''' <summary>WindowsControlLibrary's web-calling classes against the stand-in.</summary>
Partial Public Class WindowsControlLibraryWebServicesTests
    Public Sub New()
        PointAt(GetType(ClassCellIDLoc), "appBaiduApiAddr", "appGaoDeApiAddr", "appQQApiAddr", "appSogouApiAddr", "appGoogleApisAddr",
                "appGoogleMapsAddr", "appCellIdApiAddr", "appCellocationApiAddr", "appAliSmsApiAddr", "appSoltetixSmsAddr", "appSoltetixSmsAddr2",
                "appObsetSmsAddr", "appKuaiDiPollAddr", "appKuaiDiAddr", "appHighWayInfoAddr", "appFiveSheetAddr", "appFiveSheetIntervalAddr",
                "appFiveSheetTestAddr", "appZJXLApiAddr")
    End Sub

    <Fact>
    Public Sub GaoDeAddrSync_NamesTheNearestPlace()
        ' The arguments are key, longitude, latitude and then 0; the answer must name the district
        ' and a single nearby place.
        Dim r = New GaoDe.ClassGetGaoDeAddrSync().GetAddr("key", 116.398, 39.909, 0)
        Assert.True(r.success)
        Assert.Equal("北京市东城区长安街", r.regeocode.formatted_address)
        Assert.Equal("东城区", r.regeocode.addressComponent.district)
        Assert.Equal("天安门", r.regeocode.pois.Single().name)
    End Sub

    <Fact>
    Public Sub GoogleGeocode_PointToAddressAndAddressToPoint()
        Dim m As New ClassGoogleAddrManager
        ' Answers arrive on other threads, so they are queued in a ConcurrentQueue and each one
        ' releases the semaphore once.
        Dim results As New Concurrent.ConcurrentQueue(Of ClassAddrResult)
        Dim done As New Threading.SemaphoreSlim(0)
        AddHandler m.FindResult_Arrival, Sub(o, r)
                                             results.Enqueue(r)
                                             done.Release()
                                         End Sub
        m.GetAddr(116.3975F, 39.9087F)
        Assert.True(done.Wait(15000))
        ' The second request is made only after the first answer arrives, and each result is then
        ' found by its content rather than by arrival order.
        m.GetAddr("西湖")
        Assert.True(done.Wait(15000))
        Dim byPoint = results.First(Function(r) r.Details.Contains("天安门"))
        Assert.True(byPoint.IsFind)
        Dim byName = results.First(Function(r) r.Details.Contains("西湖断桥"))
        ' Longitude is compared to three decimal places.
        Assert.Equal(120.1485, byName.Lng, 3)
    End Sub

    <Fact>
    Public Sub CellIdLoc_FoundCellAndUnknownCellNotAskedTwice()
        Dim loc As New ClassCellIDLoc
        Dim got As New Concurrent.ConcurrentQueue(Of ClassCellIDLocJson)
        Dim done As New Threading.SemaphoreSlim(0)
        AddHandler loc.RecLacCell, Sub(o, j)
                                       got.Enqueue(j)
                                       done.Release()
                                   End Sub
        ' GetLoc returns True when it sends a request; the answer comes through RecLacCell.
        Assert.True(loc.GetLoc("4301", "20986", "token"))
        Assert.True(done.Wait(15000))
        Assert.Equal(39.9093, got.Last().lat, 4)
        Assert.Equal(EnumClassCellIdLoc.成功, got.Last().SrvError)

        Assert.True(loc.GetLoc("1", "2", "token"))
        Assert.True(done.Wait(15000))
        Assert.Equal(EnumClassCellIdLoc.未查询到结果, got.Last().SrvError)
        ' Asking again for the cell already answered as not found returns False at once, so no
        ' second answer is waited for.
        Assert.False(loc.GetLoc("1", "2", "token"))
    End Sub

    <Fact>
    Public Sub AliSms_SendsTheTemplateCode()
        ' The arguments are sign name, template code, mobile and template parameter; the server
        ' records the parameter "4711" as the message content.
        Dim r = New Ali.ClassAliSmsManager().SendSms("车队", "SMS_100", "13900000001", "4711", Nothing)
        Assert.Equal("OK", r.code)
        Assert.Equal("4711", SmsTo("13900000001").Last().Content)
    End Sub

    <Fact>
    Public Sub AliSms_TwoSendsAtOnceEachGetTheirOwnAnswer()
        Dim m As New Ali.ClassAliSmsManager()
        ' Five rounds raise the chance that the two sends overlap. The send to the short number
        ' must get the illegal-number code and the other must get OK, so neither may take the
        ' other's answer from the shared manager.
        For i = 1 To 5
            Dim other = Threading.Tasks.Task.Run(Function() m.SendSms("车队", "SMS_100", "12345", "4712", Nothing))
            Assert.Equal("OK", m.SendSms("车队", "SMS_100", "13900000001", "4713", Nothing).code)
            Assert.Equal("isv.MOBILE_NUMBER_ILLEGAL", other.Result.code)
        Next
    End Sub

    <Fact>
    Public Sub SoltetixSms_BothGatewaysCountTheNumbersAndRefuseMissingLogin()
        Dim m As New SoltetixSms.ClassSoltetixSmsManager
        ' Two comma-separated numbers give a success count of 2.
        Dim r = m.SendSms("1", "acc", "pwd", "13900000002,13900000003", "出车通知", Nothing)
        Assert.Equal("Success", r.returnstatus)
        Assert.Equal(2, r.successCounts)
        ' SendSms1 counts its one number, and its content is recorded by the server.
        Dim r1 = New SoltetixSms.ClassSoltetixSmsManager().SendSms1("1", "acc", "pwd", "13900000004", "回场通知", Nothing)
        Assert.Equal(1, r1.successCounts)
        Assert.Equal("回场通知", SmsTo("13900000004").Last().Content)
        ' An empty password is refused with returnstatus "Faild", and no message is recorded.
        Dim refused = New SoltetixSms.ClassSoltetixSmsManager().SendSms("1", "acc", "", "13900000009", "x", Nothing)
        Assert.Equal("Faild", refused.returnstatus)
        Assert.Empty(SmsTo("13900000009"))
    End Sub

    <Fact>
    Public Sub SoltetixSms_AFailedSend_AnswersWithTheError()
        Dim settingsType = GetType(ClassCellIDLoc).Assembly.GetTypes().First(Function(t) t.FullName.EndsWith(".My.MySettings"))
        ' This points appSoltetixSmsAddr2 at a path the server answers with 404; the constructor
        ' resets it for the next test.
        CType(settingsType.GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)("appSoltetixSmsAddr2") = Base & "/gone"
        Dim started = Now
        Dim r = New SoltetixSms.ClassSoltetixSmsManager().SendSms("1", "acc", "pwd", "13900000010", "x", Nothing)
        Assert.Contains("404", r.message)
        ' The failure must come back as a result carrying the status code, within 60 seconds
        ' rather than after a long wait.
        Assert.True((Now - started).TotalSeconds < 60)
    End Sub

    <Fact>
    Public Sub SoltetixSms_TwoSendsAtOnceEachGetTheirOwnAnswer()
        Dim m As New SoltetixSms.ClassSoltetixSmsManager
        For i = 1 To 5
            ' This is the same overlap check as for the Ali sender: the short number must fail
            ' while the concurrent valid send succeeds, five times over.
            Dim other = Threading.Tasks.Task.Run(Function() m.SendSms("1", "acc", "pwd", "12345", "x", Nothing))
            Assert.Equal("Success", m.SendSms("1", "acc", "pwd", "13900000011", "出车通知", Nothing).returnstatus)
            Assert.Equal("Faild", other.Result.returnstatus)
        Next
    End Sub

    <Fact>
    Public Sub ObsetSms_SendsTheGb2312Message()
        ' The Chinese content must come back unchanged in the server's record.
        Dim answer = New ObsetSms.ClassObsetSmsManager().SendSms("corp01", "acc", "pwd", "13900000006", "车辆离线提醒", Nothing)
        Assert.Equal("1", answer)
        Assert.Equal("车辆离线提醒", SmsTo("13900000006").Last().Content)
    End Sub

    <Fact>
    Public Sub HighWayBlocks_CollectsTheDetailOfEveryBlock()
        Dim m As New ClassHighWayBlockInfoManager("")
        Dim got As List(Of ClassHighWayBlockDetailInfo) = Nothing
        Dim done As New Threading.ManualResetEventSlim
        ' The handler gets the whole list once, after the detail of each block has been fetched.
        AddHandler m.recHighWayTotalDetailInfo, Sub(o, l, s)
                                                    got = l
                                                    done.Set()
                                                End Sub
        m.BatchGetHighWayInfo()
        Assert.True(Wait(done))
        ' The list holds one entry per block, in the order G15 then G4.
        Assert.Equal({"G15", "G4"}, got.Select(Function(d) d.road_code).ToArray())
        Assert.Equal("施工", got(0).block_reason)
    End Sub

    <Fact>
    Public Sub ZJXL_PositionsOnlyWithASignedInToken()
        Dim server = Base.Substring("http://".Length)
        Dim refused As New WindowsControlLibrary.ZJXL.ClassZJXLManager(server, "user", "pwd", "client")
        ' While sign-in is not accepted, a position query reports 令牌失效.
        Assert.Equal(WindowsControlLibrary.ZJXL.EnumLoginResult.令牌失效, refused.GetLastestPositionSingleCar("浙B12345").status)
        StandInServer.SignInAccepted = True
        Try
            Dim m As New WindowsControlLibrary.ZJXL.ClassZJXLManager(server, "user", "pwd", "client")
            Dim pos = m.GetLastestPositionSingleCar("浙B12345", 30)
            Assert.Equal(WindowsControlLibrary.ZJXL.EnumLoginResult.接口执行成功, pos.status)
            Assert.Equal(121.538D, pos.result.lon)
            ' An unknown plate answers 无结果, and two comma-separated plates give two positions.
            Assert.Equal(WindowsControlLibrary.ZJXL.EnumLoginResult.无结果, m.checkVehicleExist("京A00000").status)
            Assert.Equal(2, m.MultiVehicleLastPosition("浙B12345,苏A67890", 30).result.Count)
        Finally
            StandInServer.SignInAccepted = False
        End Try
    End Sub

    <Fact>
    Public Sub ZJXL_DecodeGivesBackTheTextAndAFailedRequestIsNoAnswer()
        Dim code As New WindowsControlLibrary.ZJXL.ClassTransCode
        ' Encode then Decode must give back the text unchanged, including Chinese characters, =
        ' and &.
        Assert.Equal("token=t1&vclN=浙B12345", code.Decode(code.Encode("token=t1&vclN=浙B12345")))
        Dim watch = Diagnostics.Stopwatch.StartNew()
        ' Port 1 on the local machine is expected to refuse the connection, so the WebException
        ' should come well before the 5000 ms timeouts; the stopwatch checks this.
        Assert.Throws(Of Net.WebException)(Function() New WindowsControlLibrary.ZJXL.ClassDataExchangeService(5000, 5000).GetResult("http://127.0.0.1:1/apis/login/x"))
        Assert.True(watch.ElapsedMilliseconds < 4000, "waited the whole timeout for a refused connection")
    End Sub
    <Fact>
    Public Sub CellocationCell_LooksUpTheCell()
        Dim loc As New ClassCellLocationLoc
        Dim got As ClassCellLocationLocJson = Nothing
        Dim done As New Threading.ManualResetEventSlim
        AddHandler loc.RecLacCell, Sub(o, j)
                                       got = j
                                       done.Set()
                                   End Sub
        ' The arguments are lac, cell and carrier; the answer echoes lac as the unsigned value
        ' 41008.
        loc.GetLoc("41008", "3343", EnumChinaTelcom.联通)
        Assert.True(Wait(done))
        Assert.Equal(121.4743D, got.lon)
        Assert.Contains("人民广场", got.address)
        Assert.Equal(41008UI, got.lac)
    End Sub

    <Fact>
    Public Sub CellocationWifi_LooksUpTheAccessPoint()
        Dim loc As New ClassCellLocationWifi
        Dim got As ClassCellLocationLocJson = Nothing
        Dim done As New Threading.ManualResetEventSlim
        AddHandler loc.RecLacCell, Sub(o, j)
                                       got = j
                                       done.Set()
                                   End Sub
        ' The answer echoes the queried MAC in the same dashed form.
        loc.GetWifi("00-87-36-05-5d-eb")
        Assert.True(Wait(done))
        Assert.Equal(39.9845D, got.lat)
        Assert.Equal("00-87-36-05-5d-eb", got.mac)
    End Sub

    <Fact>
    Public Sub KuaiDi_DetailOfAParcelAndUnknownNumber()
        Dim m As New ClassKuaiDiInfoManager(True)
        Dim sb As New StringBuilder
        ' The StringBuilder is passed in and reused for the second query; an unknown parcel number
        ' gives Nothing.
        Dim info = m.GetKaiDiDetailInfo("shunfeng", "SF1000000001", sb, "key", "customer")
        Assert.Equal(EnumKuaiDi100State.签收, info.kdState)
        Assert.Equal("顺丰", info.comName)
        Assert.Contains("已签收", info.contextDetails)
        Assert.Null(m.GetKaiDiDetailInfo("shunfeng", "SF0", sb, "key", "customer"))
    End Sub

    <Fact>
    Public Sub FiveSheet_KnownAndUnknownDocument()
        Dim api As New ZenriRen.ClassFiveDataInterface
        Dim got As New Concurrent.ConcurrentQueue(Of ZenriRen.ClassFiveDataAldaNex)
        Dim done As New Threading.SemaphoreSlim(0)
        AddHandler api.recFiveData, Sub(o, f, s)
                                        got.Enqueue(f)
                                        done.Release()
                                    End Sub
        ' Each GetFiveData raises recFiveData once, so there is one semaphore wait per request,
        ' and Last reads that request's answer.
        api.GetFiveData("D2026120001", False, False)
        Assert.True(done.Wait(15000))
        Dim sheet = got.Last()
        Assert.True(sheet.success)
        Assert.Equal("东方叶片厂|江苏盐城基地", sheet.five_sheet.Send_Name)
        ' Every detail row carries the document number as its Header_Id.
        Assert.All(sheet.five_sheets_details, Sub(d) Assert.Equal("D2026120001", d.Header_Id))
        ' An unknown document still raises the event, with success False.
        api.GetFiveData("NONE", False, True)
        Assert.True(done.Wait(15000))
        Assert.False(got.Last().success)
    End Sub

    <Fact>
    Public Sub FiveSheet_BlockingFetchLinksTheDetailRowsToTheSheet()
        Dim sheet = New ZenriRen.ClassFiveDataInterfaceManager().GetFiveData("D2026120001", False, False)
        Assert.True(sheet.success)
        Assert.NotEmpty(sheet.five_sheets_details)
        ' The detail list on the result and the one on five_sheet are the same object, not two
        ' copies.
        Assert.Same(sheet.five_sheets_details, sheet.five_sheet.FiveDetailDataList)
    End Sub

    <Fact>
    Public Sub BaiduIpLocation_KnownAndUnknownAddress()
        ' The synchronous call returns a point whose X is the longitude; an address it cannot
        ' place gives Nothing.
        Dim p = BaiduApi.ClassBaiduAPI.ConvertIp2AddrSyn("ak", "61.135.1.1")
        Assert.Equal("北京市", p.PtName)
        Assert.Equal(116.310316, CDbl(p.X), 4)
        Assert.Null(BaiduApi.ClassBaiduAPI.ConvertIp2AddrSyn("ak", "8.8.8.8"))
    End Sub

    <Fact>
    Public Sub BaiduGeocoder_AddressOfAPoint()
        Dim api As New BaiduApi.ClassBaiduAPI
        Dim got As BaiduApi.ClassBaiduGeocoderSearchResponse = Nothing
        Dim done As New Threading.ManualResetEventSlim
        AddHandler api.recBaiduAddr, Sub(o, addr, lng, lat)
                                         got = addr
                                         done.Set()
                                     End Sub
        ' The arguments are longitude, latitude, then key.
        api.GetBaiDuAddr(113.3245, 23.1064, "ak")
        Assert.True(Wait(done))
        Assert.Equal("OK", got.status)
        Assert.Equal("广东省广州市海珠区阅江西路", got.result.formatted_address)
        Assert.Equal("海珠区", got.result.addressComponent.district)
    End Sub

    <Fact>
    Public Sub BaiduPlaceSearch_FindsThePlace()
        Dim api As New BaiduApi.ClassBaiduAPI
        Dim got As BaiduApi.ClassBaiduGeocoderJsonResponse = Nothing
        Dim done As New Threading.ManualResetEventSlim
        AddHandler api.recBaiduJsonAddr, Sub(o, rsp, addr)
                                             got = rsp
                                             done.Set()
                                         End Sub
        api.GetBaiduCoord("西湖", "ak")
        Assert.True(Wait(done))
        ' The place name and its lng, compared as text, come from the single result.
        Assert.Equal("西湖断桥", got.results.Single().name)
        Assert.Equal("120.1485", got.results(0).location.lng)
    End Sub

    <Fact>
    Public Sub QQGeocoder_RecommendsTheAddressAndNearbyPlace()
        Dim api As New QQApi.ClassQQApi("key")
        Dim got As QQApi.qqAddrResult = Nothing, text As String = ""
        Dim done As New Threading.ManualResetEventSlim
        AddHandler api.recQQAddr, Sub(o, r, lng, lat, s)
                                      got = r : text = s
                                      done.Set()
                                  End Sub
        ' Status 0 marks success; the event's text argument starts with the recommended address
        ' followed by the district.
        api.GetQQAddr(121.4737, 31.2304)
        Assert.True(Wait(done))
        Assert.Equal(0, got.status)
        Assert.Equal("黄浦区", got.result.ad_info.district)
        Assert.StartsWith("上海市黄浦区人民大道 黄浦区", text)
    End Sub

    <Fact>
    Public Sub SogouRegeocoder_ReadsTheGbkAnswer()
        Dim api As New Sogou.ClassSogouApi("key")
        Dim text As String = Nothing
        Dim done As New Threading.ManualResetEventSlim
        AddHandler api.recSogouAddr, Sub(o, r, lng, lat, s)
                                         text = s
                                         done.Set()
                                     End Sub
        api.GetSogouAddr(121.4737, 31.2304)
        Assert.True(Wait(done))
        ' The event text must show the Chinese decoded correctly from the GBK answer, with fields
        ' separated by spaces.
        Assert.Equal("上海市 上海市 黄浦区 人民大道人民广场", text)
    End Sub

    <Fact>
    Public Sub HttpImageSync_GivesTheServedPicture_AndNothingOnceTheAddressNoLongerAnswers()
        Dim png As Byte()
        ' A 3 by 2 PNG is made in memory so the returned image's width can be checked against what
        ' was served.
        Using bmp As New Drawing.Bitmap(3, 2), ms As New IO.MemoryStream()
            bmp.Save(ms, Drawing.Imaging.ImageFormat.Png)
            png = ms.ToArray()
        End Using
        Dim url = $"http://127.0.0.1:{StandInServer.FreePort()}/"
        Dim sync As New ClassGetHttpImageSync
        Using listener As New Net.HttpListener()
            listener.Prefixes.Add(url)
            listener.Start()
            ' The listener serves exactly one request and is then disposed, so the later GetTips
            ' finds nothing answering.
            Dim serving = Threading.Tasks.Task.Run(Sub()
                                                       Dim ctx = listener.GetContext()
                                                       ctx.Response.ContentType = "image/png"
                                                       ctx.Response.OutputStream.Write(png, 0, png.Length)
                                                       ctx.Response.Close()
                                                   End Sub)
            Dim img = sync.GetTips(url & "tile.png")
            Assert.NotNull(img)
            Assert.Equal(3, img.Width)
            ' This lets the serving task finish before the listener is disposed.
            serving.Wait(5000)
        End Using
        ' With nothing listening on that address any more, GetTips gives Nothing instead of
        ' throwing.
        Assert.Null(sync.GetTips(url & "tile.png"))
    End Sub
End Class
