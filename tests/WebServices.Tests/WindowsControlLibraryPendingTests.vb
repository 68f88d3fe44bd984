Imports System.Text
Imports NetLibrary.Mapx
Imports WebServices
Imports WindowsControlLibrary

''' <summary>Tests of WindowsControlLibrary classes that are not yet in its build (left out by the project for now).</summary>
Partial Public Class WindowsControlLibraryWebServicesTests
    <Fact>
    Public Sub BaiduIpLocation_KnownAndUnknownAddress()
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
        Assert.Equal("上海市 上海市 黄浦区 人民大道人民广场", text)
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
        loc.GetWifi("00-87-36-05-5d-eb")
        Assert.True(Wait(done))
        Assert.Equal(39.9845D, got.lat)
        Assert.Equal("00-87-36-05-5d-eb", got.mac)
    End Sub

    <Fact>
    Public Sub KuaiDi_DetailOfAParcelAndUnknownNumber()
        Dim m As New ClassKuaiDiInfoManager(True)
        Dim sb As New StringBuilder
        Dim info = m.GetKaiDiDetailInfo("shunfeng", "SF1000000001", sb, "key", "customer")
        Assert.Equal(EnumKuaiDi100State.签收, info.kdState)
        Assert.Equal("顺丰", info.comName)
        Assert.Contains("已签收", info.contextDetails)
        Assert.Null(m.GetKaiDiDetailInfo("shunfeng", "SF0", sb, "key", "customer"))
    End Sub

    <Fact(Skip:="ClassFiveDataInterface logs with My.Application.Log from the response thread; under Mono each thread gets its own file listener and the second one throws IOException (sharing violation) unhandled, which ends the test run")>
    Public Sub FiveSheet_KnownAndUnknownDocument()
        Dim api As New ZenriRen.ClassFiveDataInterface
        Dim got As New Concurrent.ConcurrentQueue(Of ZenriRen.ClassFiveDataAldaNex)
        Dim done As New Threading.SemaphoreSlim(0)
        AddHandler api.recFiveData, Sub(o, f, s)
                                        got.Enqueue(f)
                                        done.Release()
                                    End Sub
        api.GetFiveData("D2026120001", False, False)
        Assert.True(done.Wait(15000))
        Dim sheet = got.Last()
        Assert.True(sheet.success)
        Assert.Equal("东方叶片厂|江苏盐城基地", sheet.five_sheet.Send_Name)
        Assert.All(sheet.five_sheets_details, Sub(d) Assert.Equal("D2026120001", d.Header_Id))
        api.GetFiveData("NONE", False, True)
        Assert.True(done.Wait(15000))
        Assert.False(got.Last().success)
    End Sub
End Class
