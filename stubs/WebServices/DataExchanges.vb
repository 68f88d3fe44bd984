' STAND-IN for the outside data services: express tracking (kuaidi100 style), highway road blocks,
' the ZenriRen five-sheet documents, the ZJXL vehicle data exchange, the ChinaMobile talk platform, the
' weighbridge card balance (Ykt) and the weather widget. Answers come from the tables in data\.
' Sign-in (ZJXL login, talk platform auth, weighbridge auth) is refused unless StandInServer.SignInAccepted.
' Not the real services.
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq

Public Module DataExchanges
    Private ReadOnly tokens As New HashSet(Of String)
    Private ackedStateId As Integer = 0

    Private Function NewToken() As String
        Dim t = Guid.NewGuid().ToString("N")
        SyncLock tokens
            tokens.Add(t)
        End SyncLock
        Return t
    End Function

    Private Function KnownToken(t As String) As Boolean
        SyncLock tokens
            Return t IsNot Nothing AndAlso tokens.Contains(t)
        End SyncLock
    End Function

#Region "express tracking"
    ''' <summary>POST /poll/query.do form param={"com","num"}, customer, sign (32 hex).</summary>
    Public Function KuaiDiPollQuery(req As StandInRequest) As StandInResponse
        Dim failed = Function(code As String, msg As String) New StandInResponse(Json(New With {.result = False, .returnCode = code, .message = msg}))
        ' Only the form of the sign is checked here: it must be 32 uppercase hex digits. The real
        ' tracking service compares it with an MD5 digest it computes from the param, key and
        ' customer values. A wrong sign of the right shape therefore passes in this stub but is
        ' refused there.
        If req.Form("customer").Length = 0 OrElse Not Text.RegularExpressions.Regex.IsMatch(req.Form("sign"), "^[0-9A-F]{32}$") Then Return failed("601", "验证签名失败")
        Dim com = "", num = ""
        Try
            Dim p = JObject.Parse(req.Form("param"))
            com = CStr(p("com")) : num = CStr(p("num"))
        Catch ex As Exception
            Return failed("400", "参数不正确")
        End Try
        Dim rows = Parcels.Where(Function(r) r(0) = com AndAlso r(1) = num).OrderByDescending(Function(r) r(3)).ToList()
        If rows.Count = 0 Then Return failed("500", "查询无结果，请隔段时间再查")
        Dim state = rows(0)(2)
        Dim events = rows.Select(Function(r) New With {.time = r(3), .ftime = r(3), .context = r(4)}).ToList()
        Return New StandInResponse(Json(New With {.message = "ok", .nu = num, .ischeck = If(state = "3", "1", "0"), .condition = "F00",
                                                  .com = com, .status = "200", .state = state, .data = events}))
    End Function

    ''' <summary>GET /autonumber/auto?num=&amp;key= : the companies that hold the number.</summary>
    Public Function KuaiDiAutoNumber(req As StandInRequest) As StandInResponse
        Dim num = req.Query("num")
        Dim coms = Parcels.Where(Function(r) r(1) = num).Select(Function(r) r(0)).Distinct().
            Select(Function(c) New With {.comCode = c, .lengthPre = num.Length, .noCount = 1, .noPre = Left(num, 4)}).ToList()
        Return New StandInResponse(Json(coms))
    End Function
#End Region

#Region "road blocks"
    ''' <summary>GET /chinahighway/newMsg.do?callback=name : name([{block_id, str, center_coord, start_time}]).</summary>
    Public Function HighWayBlocks(req As StandInRequest) As StandInResponse
        Dim list = RoadBlocks.Select(Function(r) New With {.block_id = r(0), .str = r(2) & " " & r(3), .center_coord = r(6) & " " & r(7), .start_time = r(8)}).ToList()
        Return New StandInResponse(req.Query("callback") & "(" & Json(list) & ")", "application/javascript")
    End Function

    ''' <summary>GET /chinahighway/idLinker.do?onePageCount=&amp;currentPage=&amp;id= : ([detail of the block]).</summary>
    Public Function HighWayBlockDetail(req As StandInRequest) As StandInResponse
        Dim list = RoadBlocks.Where(Function(r) r(0) = req.Query("id")).Select(Function(r) New With {
            .id = r(0), .road_code = r(1), .road_name = r(2), .block_reason = r(3), .start_stake = r(4), .end_stake = r(5),
            .center_coord = r(6) & " " & r(7), .start_time = r(8), .description = r(9), .province_id = r(10), .block_way = 1, .block_way_type = 1,
            .block_type = "", .unit_name = "", .recover_mark = 0, .str = r(2) & " " & r(3)}).ToList()
        Return New StandInResponse("(" & Json(list) & ")", "application/javascript")
    End Function
#End Region

#Region "five-sheet documents"
    ''' <summary>GET /logi/five_sheet/{Doc_Number}</summary>
    Public Function FiveSheet(req As StandInRequest) As StandInResponse
        Dim doc = Uri.UnescapeDataString(req.Path.Substring("/logi/five_sheet/".Length))
        Dim row = Documents.FirstOrDefault(Function(r) r(0) = doc)
        If row Is Nothing Then Return New StandInResponse(Json(New With {.success = False, .message = "单据不存在"}))
        Dim lines = DocumentLines.Where(Function(r) r(0) = doc).Select(Function(r) New With {
            .Line_Number = r(1), .item_num = r(2), .item_desc = r(3), .Require_Quantity = CInt(r(4)), .Load_Amount = CInt(r(5)), .Unit_Of_Measure = r(6)}).ToList()
        Return New StandInResponse(Json(New With {.success = True,
            .five_sheet = New With {.Doc_Number = row(0), .Send_Name = row(1), .Send_Site_Name = row(2), .Rcv_Name = row(3), .Carrier_Name = row(4)},
            .five_sheets_details = lines}))
    End Function
#End Region

#Region "ZJXL data exchange"
    Private Const zjxlKey As String = "CTFOTRV1"

    Private Function Des() As DES
        Return DES.Create()
    End Function

    Private Function ZEncode(text As String) As String
        Dim k = Encoding.UTF8.GetBytes(zjxlKey)
        Dim data = Encoding.UTF8.GetBytes(text)
        Dim enc = Des().CreateEncryptor(k, k).TransformFinalBlock(data, 0, data.Length)
        Return BitConverter.ToString(enc).Replace("-", "")
    End Function

    Private Function ZDecode(hex As String) As String
        Dim k = Encoding.UTF8.GetBytes(zjxlKey)
        Dim data = Enumerable.Range(0, hex.Length \ 2).Select(Function(i) Convert.ToByte(hex.Substring(i * 2, 2), 16)).ToArray()
        Dim dec = Des().CreateDecryptor(k, k).TransformFinalBlock(data, 0, data.Length)
        Return Encoding.UTF8.GetString(dec)
    End Function

    Private Function Position(r As String()) As Object
        Dim t = Now.AddMinutes(-CDbl(r(1)))
        Dim utcMs = CLng((t.ToUniversalTime() - New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalMilliseconds)
        Dim p = Nearest(D(r(2)), D(r(3)))(0)
        Return New With {.Vno = r(0), .lon = CLng(D(r(2)) * 600000), .lat = CLng(D(r(3)) * 600000), .spd = D(r(4)), .agl = CInt(r(5)), .drc = CInt(r(5)),
                         .hgt = 0, .utc = utcMs.ToString(), .adr = p.FullAddress & p.Name & "附近"}
    End Function

    Private Function TrackTime(r As String()) As Date
        Return Now.AddMinutes(-CDbl(r(1)))
    End Function

    ''' <summary>POST /apis/{login|checkVehicleExist|opGpVclPos|opGpVclPosBat|queryHisTrackInfo}/{DES hex}?client_id={DES hex}</summary>
    Public Function ZJXL(req As StandInRequest) As StandInResponse
        Dim parts = req.Path.Split("/"c)
        If parts.Length < 4 Then Return New StandInResponse("", "text/plain") With {.Status = 404}
        Dim op = parts(2)
        Dim args As Specialized.NameValueCollection
        Try
            args = Web.HttpUtility.ParseQueryString(ZDecode(parts(3)))
            If ZDecode(req.Query("client_id")).Length = 0 Then Throw New ArgumentException("client_id")
        Catch ex As Exception
            Return New StandInResponse(ZEncode(Json(New With {.status = 1002})), "text/plain")
        End Try
        Dim answer As Object
        If op = "login" Then
            If StandInServer.SignInAccepted AndAlso If(args("user"), "").Length > 0 AndAlso If(args("pwd"), "").Length > 0 Then
                answer = New With {.status = 1001, .result = NewToken()}
            Else
                answer = New With {.status = 1010, .result = "用户名或密码不正确"}
            End If
        ElseIf Not KnownToken(args("token")) Then
            answer = New With {.status = 1016}
        Else
            Dim nearby = If(args("timeNearby") Is Nothing, Double.MaxValue, CDbl(args("timeNearby")))
            Select Case op
                Case "checkVehicleExist"
                    Dim has = VehicleTracks.Any(Function(r) r(0) = args("vclN"))
                    answer = If(has, CObj(New With {.status = 1001, .result = "yes"}), New With {.status = 1006, .result = "no"})
                Case "opGpVclPos"
                    Dim last = VehicleTracks.Where(Function(r) r(0) = args("vclN") AndAlso CDbl(r(1)) <= nearby).OrderBy(Function(r) CDbl(r(1))).FirstOrDefault()
                    answer = If(last Is Nothing, CObj(New With {.status = 1006}), New With {.status = 1001, .result = Position(last)})
                Case "opGpVclPosBat"
                    Dim wanted = If(args("vclNs"), "").Split(","c)
                    Dim list = wanted.Select(Function(v) VehicleTracks.Where(Function(r) r(0) = v AndAlso CDbl(r(1)) <= nearby).OrderBy(Function(r) CDbl(r(1))).FirstOrDefault()).
                        Where(Function(r) r IsNot Nothing).Select(Function(r) Position(r)).ToList()
                    answer = If(list.Count = 0, CObj(New With {.status = 1006}), New With {.status = 1001, .result = list})
                Case "queryHisTrackInfo"
                    Dim b = Date.Parse(args("qryBtm")), e = Date.Parse(args("qryEtm"))
                    If e < b Then
                        answer = New With {.status = 1002}
                    Else
                        Dim list = VehicleTracks.Where(Function(r) r(0) = args("vclN") AndAlso TrackTime(r) >= b AndAlso TrackTime(r) <= e).
                            OrderByDescending(Function(r) CDbl(r(1))).Select(Function(r) Position(r)).ToList()
                        answer = If(list.Count = 0, CObj(New With {.status = 1006}), New With {.status = 1001, .result = list})
                    End If
                Case Else
                    answer = New With {.status = 1014}
            End Select
        End If
        Return New StandInResponse(ZEncode(Json(answer)), "text/plain")
    End Function
#End Region

#Region "talk platform"
    Private serviceCodes As New HashSet(Of String)

    ''' <summary>POST /station/mobile/serverapi.action {"Code":n,"Body":{...}}</summary>
    Public Function ChinaMobileAndTalk(req As StandInRequest) As StandInResponse
        Dim o As JObject
        Try
            o = JObject.Parse(req.Body)
        Catch ex As Exception
            Return New StandInResponse(Json(New With {.Result = 400}))
        End Try
        Dim body = If(TryCast(o("Body"), JObject), New JObject)
        Dim s = Function(name As String) If(CStr(body(name)), "")
        Select Case CInt(o("Code"))
            Case 10000
                If Not StandInServer.SignInAccepted OrElse s("CustomId").Length = 0 OrElse s("CustomPwd").Length <> 32 Then Return New StandInResponse(Json(New With {.Result = 411}))
                Dim code = Guid.NewGuid().ToString("N")
                SyncLock serviceCodes
                    serviceCodes.Add(code)
                End SyncLock
                Return New StandInResponse(Json(New With {.Result = 200, .ServiceCode = code}))
            Case 10010
                SyncLock serviceCodes
                    If Not serviceCodes.Contains(s("ServiceCode")) Then Return New StandInResponse(Json(New With {.Result = 403}))
                End SyncLock
                If s("DispatcherId").Length = 0 OrElse s("DispatcherPwd").Length <> 32 Then Return New StandInResponse(Json(New With {.Result = 401}))
                Return New StandInResponse(Json(New With {.Result = 200, .SessionId = NewToken(), .GroupId = "1", .GroupName = "调度组", .Name = s("DispatcherId"), .Type = 1, .PasswordValid = 1}))
            Case 10115, 10200, 10107
                If Not KnownToken(s("SessionId")) Then Return New StandInResponse(Json(New With {.Result = 403}))
                Select Case CInt(o("Code"))
                    Case 10115
                        Return New StandInResponse(Json(New With {.Result = 200, .users = TalkUsers.Select(Function(r) New With {.Uid = r(0), .Name = r(1), .Phone = r(2), .Role = 0, .OrgName = "调度组"}).ToList()}))
                    Case 10200
                        Dim uids = If(TryCast(body("Uids"), JArray), New JArray).Select(Function(t) CStr(t)).ToList()
                        Dim locs = TalkUsers.Where(Function(r) uids.Contains(r(0))).Select(Function(r) New With {.Uid = r(0), .GpsLongitude = r(3), .GpsLatitude = r(4),
                            .BaiduLongitude = r(3), .BaiduLatitude = r(4), .Time = Now.ToString("yyyy-MM-dd HH:mm:ss"), .Type = 2}).ToList()
                        Return New StandInResponse(Json(New With {.Result = 200, .Locations = locs}))
                    Case Else
                        Return New StandInResponse(Json(New With {.Result = If(s("Pwd").Length >= 6, 200, 400)}))
                End Select
        End Select
        Return New StandInResponse(Json(New With {.Result = 503}))
    End Function
#End Region

#Region "weighbridge card balance"
    ''' <summary>/api/Auth (POST), /api/Metage, /api/Consign/{no}, /api/Consign/?taskno=, /api/YktVehState[/{id}]</summary>
    Public Function YktBalance(req As StandInRequest) As StandInResponse
        Dim ts = CInt((Date.UtcNow - New Date(1970, 1, 1)).TotalSeconds)
        Dim p = req.Path.TrimEnd("/"c)
        If p.Equals("/api/Auth", StringComparison.OrdinalIgnoreCase) Then
            Dim o As JObject = Nothing
            Try
                o = JObject.Parse(req.Body)
            Catch ex As Exception
            End Try
            If Not StandInServer.SignInAccepted OrElse o Is Nothing OrElse CStr(o("appId")) = "" OrElse CStr(o("appSecret")) = "" Then
                Return New StandInResponse(Json(New With {.code = 500, .msg = "appId或appSecret错误", .timestamp = ts}))
            End If
            Return New StandInResponse(Json(New With {.code = 0, .msg = "", .timestamp = ts, .data = New With {.accessToken = NewToken(), .expires = 3600}}))
        End If
        Dim auth = If(req.Headers("Authorization"), "")
        If Not auth.StartsWith("Bearer ") OrElse Not KnownToken(auth.Substring(7)) Then
            Return New StandInResponse(Json(New With {.code = 500, .msg = "未授权", .timestamp = ts})) With {.Status = 401}
        End If
        Dim ok = Function(data As Object) New StandInResponse(Json(New With {.code = 0, .msg = "", .timestamp = ts, .data = data}))
        Dim lower = p.ToLowerInvariant()
        If lower = "/api/metage" Then
            Dim vehicle = req.Query("Vehicle").TrimEnd("黄"c, "蓝"c)
            Dim endTime As Date = Date.MaxValue
            Date.TryParse(req.Query("EndTime"), endTime)
            Return ok(Weighings.Where(Function(r) r(0) = vehicle AndAlso r(1) = req.Query("TaskNo") AndAlso Date.Parse(r(5)) <= endTime).
                Select(Function(r) New With {.fullWeight = CLng(r(2)), .emptyWeight = CLng(r(3)), .cargoWeight = CLng(r(2)) - CLng(r(3)), .record1 = r(4), .record2 = r(5)}).ToList())
        ElseIf lower = "/api/consign" Then
            Dim c = Consigns.FirstOrDefault(Function(r) r(0) = req.Query("taskno"))
            If c Is Nothing Then Return New StandInResponse(Json(New With {.code = 500, .msg = "委托不存在", .timestamp = ts}))
            Return ok(New With {.consignNo = c(0), .company = c(1), .client = c(2), .ship = c(3), .type = c(4), .billNumber = c(5), .cargo = c(6), .createTime = c(7)})
        ElseIf lower.StartsWith("/api/consign/") Then
            Dim no = Uri.UnescapeDataString(p.Substring("/api/Consign/".Length))
            Dim c = Consigns.FirstOrDefault(Function(r) r(0) = no)
            If c Is Nothing Then Return New StandInResponse(Json(New With {.code = 500, .msg = "委托不存在", .timestamp = ts}))
            Dim finish = Weighings.Where(Function(r) r(1) = no).Sum(Function(r) CLng(r(2)) - CLng(r(3)))
            Return ok(New With {.planWeight = CLng(c(8)), .finishWeight = finish, .remainWeight = CLng(c(8)) - finish})
        ElseIf lower = "/api/yktvehstate" Then
            Return ok(VehicleStates.Where(Function(r) CInt(r(0)) > ackedStateId).
                Select(Function(r) New With {.id = CInt(r(0)), .vehicle = r(1), .state = CInt(r(2)), .state_name = r(3), .state_time = r(4)}).ToList())
        ElseIf lower.StartsWith("/api/yktvehstate/") Then
            ackedStateId = Math.Max(ackedStateId, CInt(p.Substring("/api/YktVehState/".Length)))
            Return ok(Nothing)
        End If
        Return New StandInResponse(Json(New With {.code = 500, .msg = "no such api", .timestamp = ts})) With {.Status = 404}
    End Function
#End Region

    ''' <summary>GET /m/pn12/weather.htm : the forecast widget, one row of data\weather.csv per day of the year.</summary>
    Public Function Weather(req As StandInRequest) As StandInResponse
        If WeatherDays.Count = 0 Then Return New StandInResponse("<html><body>无天气数据</body></html>", "text/html")
        Dim r = WeatherDays(Now.DayOfYear Mod WeatherDays.Count)
        Dim html = String.Format("<html><head><meta charset=""utf-8""></head><body style=""font-size:12px;margin:0"">{0} {1}<br/>{2} {3}℃~{4}℃ {5}<br/>(stand-in)</body></html>",
                                 Xml(r(0)), Now.ToString("yyyy-MM-dd"), Xml(r(1)), r(2), r(3), Xml(r(4)))
        Return New StandInResponse(html, "text/html")
    End Function
End Module
