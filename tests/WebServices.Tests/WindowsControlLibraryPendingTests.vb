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




End Class
