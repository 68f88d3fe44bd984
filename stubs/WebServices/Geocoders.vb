' STAND-IN for the outside geocoders and place search (GaoDe regeo and input tips, Baidu IP location,
' geocoder and place search, QQ geocoder, Sogou regeocoder, Google geocode). Reverse geocoding answers the
' nearest place of data\places.csv; place search filters that list. Not the real services.
Public Module Geocoders
    ''' <summary>
    ''' Any non-empty key or ak is taken as valid here, unlike the real map services, which check it
    ''' against the keys registered with them.
    ''' </summary>
    Private Function NoKey(key As String) As Boolean
        Return key.Length = 0
    End Function

    ''' <summary>GET /v3/geocode/regeo?location=lng,lat&amp;key=&amp;radius=</summary>
    Public Function GaoDeRegeo(req As StandInRequest) As StandInResponse
        Dim lng, lat As Double
        If NoKey(req.Query("key")) Then Return New StandInResponse(Json(New With {.status = "0", .info = "INVALID_USER_KEY", .infocode = "10001"}))
        If Not TryPair(req.Query("location"), lng, lat) Then Return New StandInResponse(Json(New With {.status = "0", .info = "INVALID_PARAMS", .infocode = "20000"}))
        Dim radius As Double = 1000
        If req.Query("radius").Length > 0 Then radius = D(req.Query("radius"))
        Dim places = Nearest(lng, lat)
        Dim p = places(0)
        Dim near = places.Where(Function(x) Distance(x.Lng, x.Lat, lng, lat) <= radius).ToList()
        Dim roads = near.Select(Function(x) New With {.id = x.Id, .name = x.Address, .direction = Direction(x.Lng, x.Lat, lng, lat),
                                    .distance = F(Distance(x.Lng, x.Lat, lng, lat), 1), .location = x.LocationText}).ToList()
        Dim pois = near.Select(Function(x) New With {.id = x.Id, .name = x.Name, .type = "", .tel = "", .direction = Direction(x.Lng, x.Lat, lng, lat),
                                   .distance = F(Distance(x.Lng, x.Lat, lng, lat), 1), .location = x.LocationText, .address = x.Address,
                                   .poiweight = "", .businessarea = ""}).ToList()
        Dim dist = Distance(p.Lng, p.Lat, lng, lat)
        Dim body = New With {
            .status = "1", .info = "OK", .infocode = "10000",
            .regeocode = New With {
                .formatted_address = p.FullAddress,
                .addressComponent = New With {.province = p.Province, .city = p.City, .citycode = p.Citycode, .district = p.District,
                    .adcode = p.Adcode, .township = "", .neighborhood = New With {.name = "", .type = ""}, .building = New With {.name = "", .type = ""},
                    .streetNumber = New With {.street = p.Address, .number = "", .location = p.LocationText, .direction = Direction(p.Lng, p.Lat, lng, lat), .distance = F(dist, 1)},
                    .businessAreas = New Object() {}},
                .pois = pois, .roads = roads, .roadinters = New Object() {}}}
        Return New StandInResponse(Json(body))
    End Function

    ''' <summary>GET /v3/assistant/inputtips?keywords=&amp;key=&amp;city=</summary>
    Public Function GaoDeInputTips(req As StandInRequest) As StandInResponse
        If NoKey(req.Query("key")) Then Return New StandInResponse(Json(New With {.status = "0", .info = "INVALID_USER_KEY", .infocode = "10001", .count = "0", .tips = New Object() {}}))
        Dim found = Search(req.Query("keywords"), req.Query("city"))
        Dim tips = found.Select(Function(x) New With {.id = x.Id, .name = x.Name, .district = x.Province & If(x.City = x.Province, "", x.City) & x.District,
                                    .adcode = x.Adcode, .location = x.LocationText, .address = x.Address}).ToList()
        Return New StandInResponse(Json(New With {.status = "1", .info = "OK", .infocode = "10000", .count = tips.Count.ToString(), .tips = tips}))
    End Function

    ''' <summary>GET /location/ip?ak=&amp;coor=bd09ll&amp;ip= : the place of data\ipranges.csv whose prefix starts the address.</summary>
    Public Function BaiduIpLocation(req As StandInRequest) As StandInResponse
        If NoKey(req.Query("ak")) Then Return New StandInResponse(Json(New With {.status = 101, .message = "AK参数不存在"}))
        Dim ip = req.Query("ip")
        If ip.Length = 0 Then ip = req.RemoteIp
        Dim row = IpRanges.Where(Function(r) ip.StartsWith(r(0))).OrderByDescending(Function(r) r(0).Length).FirstOrDefault()
        Dim p = If(row Is Nothing, Nothing, Places.FirstOrDefault(Function(x) x.Id = row(1)))
        If p Is Nothing Then Return New StandInResponse(Json(New With {.status = 2, .message = "Request Parameter Error:ip[" & ip & "] location failed"}))
        Dim body = New With {.address = String.Format("CN|{0}|{1}|None|None|0|0", p.Province.TrimEnd("省"c, "市"c), p.City.TrimEnd("市"c)),
                             .content = New With {.address = p.City,
                                                  .address_detail = New With {.city = p.City, .province = p.Province, .district = p.District, .street = p.Address},
                                                  .point = New With {.x = F(p.Lng), .y = F(p.Lat)}},
                             .status = 0}
        Return New StandInResponse(Json(body))
    End Function

    ''' <summary>GET /geocoder?output=xml&amp;location=lat,lng&amp;key=</summary>
    Public Function BaiduGeocoderXml(req As StandInRequest) As StandInResponse
        Dim lng, lat As Double
        If Not TryPair(req.Query("location"), lat, lng) Then
            Return New StandInResponse("<?xml version=""1.0"" encoding=""utf-8"" ?><GeocoderSearchResponse><status>INVALID_PARAMETERS</status></GeocoderSearchResponse>", "text/xml")
        End If
        Dim p = Nearest(lng, lat)(0)
        Dim sb As New StringBuilder("<?xml version=""1.0"" encoding=""utf-8"" ?>")
        sb.Append("<GeocoderSearchResponse><status>OK</status><result>")
        sb.AppendFormat("<location><lng>{0}</lng><lat>{1}</lat></location>", F(lng), F(lat))
        sb.AppendFormat("<formatted_address>{0}</formatted_address><business>{1}</business>", Xml(p.FullAddress), Xml(p.Name))
        sb.AppendFormat("<addressComponent><streetNumber></streetNumber><street>{0}</street><district>{1}</district><city>{2}</city><province>{3}</province></addressComponent>",
                        Xml(p.Address), Xml(p.District), Xml(p.City), Xml(p.Province))
        sb.AppendFormat("<cityCode>{0}</cityCode></result></GeocoderSearchResponse>", Xml(p.Citycode))
        Return New StandInResponse(sb.ToString(), "text/xml")
    End Function

    ''' <summary>GET /place/v2/search?ak=&amp;output=json&amp;query=&amp;region=</summary>
    Public Function BaiduPlaceSearch(req As StandInRequest) As StandInResponse
        If NoKey(req.Query("ak")) Then Return New StandInResponse(Json(New With {.status = 101, .message = "AK参数不存在"}))
        If req.Query("query").Length = 0 Then Return New StandInResponse(Json(New With {.status = 2, .message = "Parameter Invalid"}))
        Dim found = Search(req.Query("query"), req.Query("region"))
        Dim results = found.Select(Function(x) New With {.name = x.Name, .location = New With {.lat = F(x.Lat), .lng = F(x.Lng)},
                                       .address = x.FullAddress, .street_id = x.Id, .telephone = "", .detail = "1", .uid = x.Id}).ToList()
        Return New StandInResponse(Json(New With {.status = 0, .message = "ok", .total = results.Count, .results = results}))
    End Function

    ''' <summary>GET /ws/geocoder/v1/?location=lat,lng&amp;key=&amp;get_poi=1</summary>
    Public Function QQGeocoder(req As StandInRequest) As StandInResponse
        Dim lng, lat As Double
        If NoKey(req.Query("key")) Then Return New StandInResponse(Json(New With {.status = 311, .message = "key格式错误"}))
        If Not TryPair(req.Query("location"), lat, lng) Then Return New StandInResponse(Json(New With {.status = 310, .message = "请求参数信息有误"}))
        Dim places = Nearest(lng, lat)
        Dim p = places(0)
        Dim dist = Distance(p.Lng, p.Lat, lng, lat)
        Dim pois As New List(Of Object)
        If req.Query("get_poi") = "1" Then
            For Each x In places.Where(Function(y) Distance(y.Lng, y.Lat, lng, lat) <= 1000)
                pois.Add(New With {.id = x.Id, .title = x.Name, .address = x.FullAddress, .category = "",
                                   .location = New With {.lat = x.Lat, .lng = x.Lng}, ._distance = Math.Round(Distance(x.Lng, x.Lat, lng, lat), 1)})
            Next
        End If
        Dim body = New With {
            .status = 0, .message = "query ok",
            .result = New With {
                .location = New With {.lat = lat, .lng = lng},
                .address = p.FullAddress,
                .formatted_addresses = New With {.recommend = p.Name, .rough = p.District & p.Name},
                .address_component = New With {.nation = "中国", .province = p.Province, .city = p.City, .district = p.District, .street = p.Address, .street_number = p.Address},
                .ad_info = New With {.nation = "中国", .province = p.Province, .city = p.City, .district = p.District, .adcode = p.Adcode,
                                     .name = "中国," & p.Province & "," & p.City & "," & p.District, .location = New With {.lat = p.Lat, .lng = p.Lng}},
                .address_reference = New With {
                    .town = New With {.title = p.District, .location = New With {.lat = p.Lat, .lng = p.Lng}, ._distance = 0, ._dir_desc = "内"},
                    .village = New With {.title = p.Name, .location = New With {.lat = p.Lat, .lng = p.Lng}, ._distance = Math.Round(dist, 1), ._dir_desc = Direction(p.Lng, p.Lat, lng, lat)}},
                .pois = pois}}
        Return New StandInResponse(Json(body))
    End Function

    ''' <summary>GET /engine/api/regeocoder/json?points=lng,lat&amp;type=1 ; answered in GBK, as the caller reads it.</summary>
    Public Function SogouRegeocoder(req As StandInRequest) As StandInResponse
        Dim lng, lat As Double
        Dim res As StandInResponse
        If Not TryPair(req.Query("points"), lng, lat) Then
            res = New StandInResponse(Json(New With {.status = "error", .response = New With {.data = New Object() {}}}))
        Else
            Dim p = Nearest(lng, lat)(0)
            res = New StandInResponse(Json(New With {.status = "ok", .response = New With {
                .data = {New With {.province = p.Province, .city = p.City, .district = p.District, .address = p.Address & p.Name, .pois = p.Name}}}}))
        End If
        res.Encoding = Encoding.GetEncoding("GBK")
        Return res
    End Function

    ''' <summary>GET /maps/api/geocode/xml?latlng=lat,lng or ?address=</summary>
    Public Function GoogleGeocodeXml(req As StandInRequest) As StandInResponse
        ' No API key is asked for here, whereas the real geocoding service refuses a request that
        ' carries none.
        Dim found As New List(Of Place)
        Dim lng, lat As Double
        If req.Query("latlng").Length > 0 Then
            If TryPair(req.Query("latlng"), lat, lng) Then found.Add(Nearest(lng, lat)(0))
        Else
            found = Search(req.Query("address"))
        End If
        Dim sb As New StringBuilder("<?xml version=""1.0"" encoding=""UTF-8""?><GeocodeResponse>")
        sb.AppendFormat("<status>{0}</status>", If(found.Count > 0, "OK", "ZERO_RESULTS"))
        For Each p In found
            sb.AppendFormat("<result><type>point_of_interest</type><formatted_address>{0}</formatted_address>", Xml("中国" & p.FullAddress & p.Name))
            sb.AppendFormat("<geometry><location><lat>{0}</lat><lng>{1}</lng></location><location_type>APPROXIMATE</location_type></geometry></result>", F(p.Lat), F(p.Lng))
        Next
        sb.Append("</GeocodeResponse>")
        Return New StandInResponse(sb.ToString(), "application/xml")
    End Function
End Module
