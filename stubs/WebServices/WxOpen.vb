' STAND-IN for the program's own Web API (appDomain + /ws/wxopen/...) that the taxi-call windows of 006 call
' through NetLibrary's ClassMVCCall: the phone black list, the denied vehicles, the call records with their
' acceptance report, and the calls' voice files. Not the real server. Each center's lists are kept in
' data\wxopen\<centersn>\ (blackphones.json, denied.json, calls.json, uploaded files under <fileType>\);
' every change is written back there; the service center stand-in adds to calls.json each call it is sent (cmdtmsg),
' given this folder. Answers are a WeixinOpenResult (ErrorCode 0 on success) whose GResult
' holds the list as the client's JsonDeserializerUzip reads it: the DataContract JSON, deflated behind its
' byte count, Base64, URL-encoded.
Imports System.IO.Compression
Imports System.Web
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Keeps each center's lists as JSON files that every request reloads from disk and, after a
''' change, saves back, so no list is held in memory between calls. Answer runs every named handler
''' inside one shared lock, which keeps each load, change and save from interleaving with another;
''' file downloads are served outside that lock. A new black-list or denied entry gets the highest
''' existing number plus one, or 1 when the list is empty. The call list, the voice-folder update
''' and the file lookup scan every center folder, because those requests name no center, while the
''' other handlers read only the folder their centersn names. Result wraps each answer, and list
''' payloads first go through Packed.
''' </summary>
Public Class BlackPhone
    Public Property id As Integer
    Public Property tel As String = ""
    Public Property createDate As Date
    Public Property oprUser As Integer
    Public Property reason As String = ""
End Class

Public Class DeniedVehicle
    Public Property sn As Integer
    Public Property vehicleNo As String = ""
    Public Property beginDate As Date
    Public Property endDate As Date
    Public Property createDate As Date
    Public Property oprUser As String = ""
    Public Property denyReason As String = ""
End Class

Public Class TaxiCall
    Public Property id As Integer
    Public Property TaxiMsgNo As String = ""
    Public Property Phone As String = ""
    Public Property CustomerName As String = ""
    Public Property StartPos As String = ""
    Public Property EndPos As String = ""
    Public Property SendDate As Date
    ''' <summary>The plates the call was sent to, separated by *.</summary>
    Public Property VnoList As String = ""
    ''' <summary>Their terminals, separated by *.</summary>
    Public Property TidList As String = ""
    Public Property AckTid As String = ""
    Public Property ackVno As String = ""
    Public Property ackDate As Date
    Public Property departLng As Decimal
    Public Property departLat As Decimal
    Public Property useCarNum As Integer = 1
    Public Property voiceFileDir As String = ""
End Class

Public Module WxOpen
    ''' <summary>The stand-in's data folder (set when the server starts).</summary>
    Public Property DataDir As String = ""
    Private ReadOnly storeLock As New Object
    Private Const Ok As Integer = 0
    Private Const Failed As Integer = 1

    ''' <summary>POST /ws/wxopen/{name}, and GET /ws/wxopen/files/{centersn}/{fileType}/{fileName} for an uploaded file.</summary>
    Public Function Answer(req As StandInRequest) As StandInResponse
        Dim name = req.Path.Substring("/ws/wxopen/".Length)
        If name.StartsWith("files/", StringComparison.OrdinalIgnoreCase) Then Return UploadedFile(name.Substring(6))
        SyncLock storeLock
            Select Case name.ToLowerInvariant()
                Case "taxiblackphoneadd" : Return BlackPhoneAdd(req)
                Case "taxiblackphonequery" : Return BlackPhoneQuery(req)
                Case "taxiblackphonedelete" : Return BlackPhoneDelete(req)
                Case "vehicledeniedadd" : Return DeniedAdd(req)
                Case "vehicledeniedquery" : Return DeniedQuery(req)
                Case "vehicledeniedmodify" : Return DeniedModify(req)
                Case "vehicledenieddelete" : Return DeniedDelete(req)
                Case "gettaximsglist" : Return TaxiMsgList(req)
                Case "taxiackreportquery" : Return AckReport(req)
                Case "saveimage" : Return SaveImage(req)
                Case "updatetaximsgvoicefiledir" : Return UpdateVoiceFileDir(req)
                Case "getsaveimage" : Return GetSaveImage(req)
            End Select
        End SyncLock
        Return New StandInResponse("no such service on the stand-in: " & req.Path, "text/plain") With {.Status = 404}
    End Function

#Region "black list"
    Private Function BlackPhoneAdd(req As StandInRequest) As StandInResponse
        Dim center = req.Form("centersn"), phone = req.Form("phone").Trim()
        If phone.Length = 0 Then Return Result(Failed, "电话为空")
        Dim list = Load(Of BlackPhone)(center, "blackphones.json")
        If list.Any(Function(b) b.tel = phone) Then Return Result(Failed, phone & "已在黑名单")
        list.Add(New BlackPhone With {.id = If(list.Count = 0, 1, list.Max(Function(b) b.id) + 1), .tel = phone, .createDate = Now,
                                      .oprUser = CenterNumber(center), .reason = req.Form("reason").Trim()})
        Save(center, "blackphones.json", list)
        Return Result(Ok, "")
    End Function

    Private Function BlackPhoneQuery(req As StandInRequest) As StandInResponse
        Dim phone = req.Form("phone").Trim()
        Dim list = Load(Of BlackPhone)(req.Form("centersn"), "blackphones.json").Where(Function(b) phone.Length = 0 OrElse b.tel = phone)
        Return Result(Ok, Packed(list.Select(Function(b) New JObject From {
            {"createDate", DateText(b.createDate)}, {"id", b.id}, {"oprUser", b.oprUser}, {"reason", b.reason}, {"tel", b.tel}})))
    End Function

    Private Function BlackPhoneDelete(req As StandInRequest) As StandInResponse
        Dim center = req.Form("centersn"), phone = req.Form("phone").Trim()
        Dim list = Load(Of BlackPhone)(center, "blackphones.json")
        If list.RemoveAll(Function(b) b.tel = phone) = 0 Then Return Result(Failed, "黑名单中无此电话" & phone)
        Save(center, "blackphones.json", list)
        Return Result(Ok, "")
    End Function
#End Region

#Region "denied vehicles"
    ''' <summary>The vehicleDeniedJson of the request (the client's Json.NET text, dates as yyyy-MM-dd HH:mm:ss).</summary>
    Private Function DeniedFromRequest(req As StandInRequest) As DeniedVehicle
        Dim j = JObject.Parse(req.Form("vehicleDeniedJson"))
        Return New DeniedVehicle With {.sn = CInt(j("sn")), .vehicleNo = CStr(j("vehicleNo")).Trim(), .beginDate = DateOf(j("beginDate")),
                                       .endDate = DateOf(j("endDate")), .createDate = DateOf(j("createDate")), .oprUser = CStr(j("oprUser")),
                                       .denyReason = CStr(j("denyReason"))}
    End Function

    ''' <summary>The entry the request names: by its sn, or by its plate when the sn is the client's new -1.</summary>
    Private Function FindDenied(list As List(Of DeniedVehicle), v As DeniedVehicle) As DeniedVehicle
        Return list.FirstOrDefault(Function(d) If(v.sn > 0, d.sn = v.sn, d.vehicleNo = v.vehicleNo))
    End Function

    Private Function DeniedAdd(req As StandInRequest) As StandInResponse
        Dim center = req.Form("centersn"), v = DeniedFromRequest(req)
        If v.vehicleNo.Length = 0 Then Return Result(Failed, "车牌号为空")
        Dim list = Load(Of DeniedVehicle)(center, "denied.json")
        If list.Any(Function(d) d.vehicleNo = v.vehicleNo) Then Return Result(Failed, v.vehicleNo & "已禁用")
        v.sn = If(list.Count = 0, 1, list.Max(Function(d) d.sn) + 1)
        list.Add(v)
        Save(center, "denied.json", list)
        Return Result(Ok, "")
    End Function

    Private Function DeniedQuery(req As StandInRequest) As StandInResponse
        Dim vno = req.Form("vehicleNo").Trim()
        Dim list = Load(Of DeniedVehicle)(req.Form("centersn"), "denied.json").Where(Function(d) vno.Length = 0 OrElse d.vehicleNo = vno)
        Return Result(Ok, Packed(list.Select(Function(d) New JObject From {
            {"beginDate", DateText(d.beginDate)}, {"createDate", DateText(d.createDate)}, {"denyReason", d.denyReason},
            {"endDate", DateText(d.endDate)}, {"oprUser", d.oprUser}, {"sn", d.sn}, {"vehicleNo", d.vehicleNo}})))
    End Function

    Private Function DeniedModify(req As StandInRequest) As StandInResponse
        Dim center = req.Form("centersn"), v = DeniedFromRequest(req)
        Dim list = Load(Of DeniedVehicle)(center, "denied.json")
        Dim d = FindDenied(list, v)
        If d Is Nothing Then Return Result(Failed, v.vehicleNo & "未禁用")
        If list.Any(Function(o) o IsNot d AndAlso o.vehicleNo = v.vehicleNo) Then Return Result(Failed, v.vehicleNo & "已禁用")
        v.sn = d.sn
        list(list.IndexOf(d)) = v
        Save(center, "denied.json", list)
        Return Result(Ok, "")
    End Function

    Private Function DeniedDelete(req As StandInRequest) As StandInResponse
        Dim center = req.Form("centersn"), v = DeniedFromRequest(req)
        Dim list = Load(Of DeniedVehicle)(center, "denied.json")
        Dim d = FindDenied(list, v)
        If d Is Nothing Then Return Result(Failed, v.vehicleNo & "未禁用")
        list.Remove(d)
        Save(center, "denied.json", list)
        Return Result(Ok, "")
    End Function
#End Region

#Region "calls"
    ''' <summary>Every center's calls (the request names no center), with the center each is kept under.</summary>
    Private Function AllCalls() As List(Of KeyValuePair(Of String, TaxiCall))
        Dim all As New List(Of KeyValuePair(Of String, TaxiCall))
        Dim root = Path.Combine(DataDir, "wxopen")
        If Directory.Exists(root) Then
            For Each folder In Directory.GetDirectories(root)
                Dim center = Path.GetFileName(folder)
                all.AddRange(Load(Of TaxiCall)(center, "calls.json").Select(Function(c) New KeyValuePair(Of String, TaxiCall)(center, c)))
            Next
        End If
        Return all
    End Function

    ''' <summary>The calls sent in the period, of the calling phone and of the accepting terminal where the request gives them.</summary>
    Private Function TaxiMsgList(req As StandInRequest) As StandInResponse
        Dim startDate = DateOf(req.Form("startDate")), endDate = DateOf(req.Form("endDate"))
        Dim phone = req.Form("callPhone").Trim(), ackTid = req.Form("ackTid").Trim()
        Dim found = AllCalls().Select(Function(p) p.Value).Where(Function(c) c.SendDate >= startDate AndAlso c.SendDate <= endDate AndAlso
                                          (phone.Length = 0 OrElse c.Phone = phone) AndAlso (ackTid.Length = 0 OrElse c.AckTid = ackTid))
        Return Result(Ok, Packed(found.OrderBy(Function(c) c.SendDate).Select(AddressOf TaxiMsgFields)))
    End Function

    ''' <summary>
    ''' A call as DataContract JSON writes 001's ClassTaxiMsg: a Serializable class, so by its fields (an auto
    ''' property's is _Name).
    ''' </summary>
    Private Function TaxiMsgFields(c As TaxiCall) As JObject
        Dim plates = c.VnoList.Split({"*"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim tids = c.TidList.Split({"*"c}, StringSplitOptions.RemoveEmptyEntries)
        Return New JObject From {
            {"TidListValue", c.TidList}, {"_AckTid", c.AckTid}, {"_Centersn", -1}, {"_CustomerName", c.CustomerName}, {"_EndPos", c.EndPos},
            {"_IsYuYue", False}, {"_Phone", c.Phone}, {"_SendDate", DateText(c.SendDate)}, {"_Sex", 1}, {"_StartPos", c.StartPos},
            {"_TaxiMsgNo", c.TaxiMsgNo}, {"_YuYueDate", DateText(c.SendDate)}, {"_ackDate", DateText(c.ackDate)}, {"_ackVno", c.ackVno},
            {"_callType", 2}, {"_companyID", ""}, {"_dstLat", 0}, {"_dstLng", 0}, {"_id", c.id}, {"_isAcked", c.AckTid.Length > 0},
            {"_recAckCount", If(c.AckTid.Length > 0, 1, 0)}, {"_rt", DateText(c.SendDate)}, {"_runState", If(c.AckTid.Length > 0, 1, 0)},
            {"_tList", New JArray(tids)}, {"_useCarNum", c.useCarNum}, {"_vList", New JArray(plates)}, {"_voiceFileDir", c.voiceFileDir},
            {"departLatValue", c.departLat}, {"departLngValue", c.departLng}, {"vnoListValue", c.VnoList}}
    End Function

    ''' <summary>The center's accepted calls of the period, counted per day and accepting vehicle.</summary>
    Private Function AckReport(req As StandInRequest) As StandInResponse
        Dim startDate = DateOf(req.Form("startDate")), endDate = DateOf(req.Form("endDate"))
        Dim rows = Load(Of TaxiCall)(req.Form("centersn"), "calls.json").
            Where(Function(c) c.AckTid.Length > 0 AndAlso c.ackDate >= startDate AndAlso c.ackDate <= endDate).
            GroupBy(Function(c) New With {Key .Day = c.ackDate.Date, Key .Vno = c.ackVno}).
            OrderBy(Function(g) g.Key.Day).ThenBy(Function(g) g.Key.Vno).ToList()
        Return Result(Ok, Packed(rows.Select(Function(g, i) New JObject From {
            {"ackCount", g.Count()}, {"ackVno", g.Key.Vno}, {"reportDate", DateText(g.Key.Day)}, {"sn", i + 1}})))
    End Function

    Private Function UpdateVoiceFileDir(req As StandInRequest) As StandInResponse
        Dim msgNo = req.Form("taxiMsgNo").Trim(), phone = req.Form("callPhone").Trim()
        For Each p In AllCalls().Where(Function(x) x.Value.TaxiMsgNo = msgNo AndAlso x.Value.Phone = phone).ToList()
            Dim list = Load(Of TaxiCall)(p.Key, "calls.json")
            list.First(Function(c) c.id = p.Value.id).voiceFileDir = req.Form("voiceFileDir").Trim()
            Save(p.Key, "calls.json", list)
            Return Result(Ok, "")
        Next
        Return Result(Failed, String.Format("无电话{0}叫车编号{1}的记录", phone, msgNo))
    End Function
#End Region

#Region "voice files"
    ''' <summary>
    ''' The upload's text fields come as the client's JSON of each value (a string in quotes); the file as Base64.
    ''' </summary>
    Private Function FormText(req As StandInRequest, name As String) As String
        Dim v = req.Form(name).Trim()
        If v.StartsWith("""") Then v = JsonConvert.DeserializeObject(Of String)(v)
        Return v
    End Function

    Private Function SaveImage(req As StandInRequest) As StandInResponse
        Dim center = FormText(req, "centersn"), fileType = Path.GetFileName(FormText(req, "fileType")), fileName = Path.GetFileName(FormText(req, "fileName"))
        Dim content = req.Form("imgBase64")
        If center.Length = 0 OrElse fileType.Length = 0 OrElse fileName.Length = 0 OrElse content.Length = 0 Then Return Result(Failed, "上传内容不全")
        Dim dir = Path.Combine(DataDir, "wxopen", center, fileType)
        Directory.CreateDirectory(dir)
        File.WriteAllBytes(Path.Combine(dir, fileName), Convert.FromBase64String(content))
        Return Result(Ok, UrlResult(req, center, fileType, fileName))
    End Function

    Private Function GetSaveImage(req As StandInRequest) As StandInResponse
        Dim fileType = Path.GetFileName(req.Form("fileType").Trim()), fileName = Path.GetFileName(req.Form("fileName").Trim())
        Dim root = Path.Combine(DataDir, "wxopen")
        If fileType.Length > 0 AndAlso fileName.Length > 0 AndAlso Directory.Exists(root) Then
            For Each folder In Directory.GetDirectories(root)
                If File.Exists(Path.Combine(folder, fileType, fileName)) Then Return Result(Ok, UrlResult(req, Path.GetFileName(folder), fileType, fileName))
            Next
        End If
        Return Result(Failed, "无此文件" & fileName)
    End Function

    ''' <summary>The file's address on this stand-in, as the client's ClassUrlResult reads it.</summary>
    Private Function UrlResult(req As StandInRequest, center As String, fileType As String, fileName As String) As String
        Dim url = String.Format("http://{0}/ws/wxopen/files/{1}/{2}/{3}", req.Headers("Host"), center, fileType, Uri.EscapeDataString(fileName))
        Return New JObject From {{"url", url}, {"url2", ""}}.ToString(Formatting.None)
    End Function

    ''' <summary>The bytes of an uploaded file (centersn/fileType/fileName), sent as Latin-1 text, which keeps each byte.</summary>
    Private Function UploadedFile(rest As String) As StandInResponse
        Dim parts = rest.Split("/"c).Select(Function(s) Path.GetFileName(Uri.UnescapeDataString(s))).ToArray()
        Dim file = If(parts.Length = 3, Path.Combine(DataDir, "wxopen", parts(0), parts(1), parts(2)), "")
        If Not IO.File.Exists(file) Then Return New StandInResponse("no such file", "text/plain") With {.Status = 404}
        Dim latin1 = Encoding.GetEncoding(28591)
        Return New StandInResponse(latin1.GetString(IO.File.ReadAllBytes(file)), "application/octet-stream") With {.Encoding = latin1}
    End Function
#End Region

#Region "store and answer"
    Private Function CenterFile(center As String, name As String) As String
        Return Path.Combine(DataDir, "wxopen", Path.GetFileName(center.Trim()), name)
    End Function

    Private Function Load(Of T)(center As String, name As String) As List(Of T)
        Dim file = CenterFile(center, name)
        If center.Trim().Length = 0 OrElse Not IO.File.Exists(file) Then Return New List(Of T)
        Return If(JsonConvert.DeserializeObject(Of List(Of T))(IO.File.ReadAllText(file, Encoding.UTF8)), New List(Of T))
    End Function

    Private Sub Save(Of T)(center As String, name As String, list As List(Of T))
        Dim file = CenterFile(center, name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, JsonConvert.SerializeObject(list, Formatting.Indented, New Converters.IsoDateTimeConverter With {.DateTimeFormat = "yyyy-MM-dd HH:mm:ss"}), New UTF8Encoding(False))
    End Sub

    Private Function CenterNumber(center As String) As Integer
        Dim n As Integer
        Integer.TryParse(center, n)
        Return n
    End Function

    Private Function DateOf(v As Object) As Date
        If TypeOf v Is JValue AndAlso CType(v, JValue).Type = JTokenType.Date Then Return CType(v, JValue).Value(Of Date)()
        Dim d As Date
        Date.TryParse(If(v, "").ToString(), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, d)
        Return d
    End Function

    ''' <summary>A date as DataContract JSON writes a local time: \/Date(ms since 1970 UTC+offset)\/ (the \/ is put in by Packed).</summary>
    Private Function DateText(d As Date) As String
        Dim local = DateTime.SpecifyKind(d, DateTimeKind.Local)
        Dim ms = CLng((local.ToUniversalTime() - New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalMilliseconds)
        Dim offset = TimeZoneInfo.Local.GetUtcOffset(local)
        Return String.Format("/Date({0}{1}{2:hhmm})/", ms, If(offset < TimeSpan.Zero, "-", "+"), offset)
    End Function

    ''' <summary>The list as JsonDeserializerUzip takes it: JSON, deflated after a 4-byte big-endian byte count, Base64, URL-encoded.</summary>
    Private Function Packed(items As IEnumerable(Of JObject)) As String
        Dim text = New JArray(items).ToString(Formatting.None).Replace("""/Date(", """\/Date(").Replace(")/""", ")\/""")
        Dim raw = Encoding.UTF8.GetBytes(text)
        Using ms As New MemoryStream
            ms.Write({CByte((raw.Length >> 24) And 255), CByte((raw.Length >> 16) And 255), CByte((raw.Length >> 8) And 255), CByte(raw.Length And 255)}, 0, 4)
            Using z As New DeflateStream(ms, CompressionMode.Compress, True)
                z.Write(raw, 0, raw.Length)
            End Using
            Return HttpUtility.UrlEncode(Convert.ToBase64String(ms.ToArray()))
        End Using
    End Function

    ''' <summary>The WeixinOpenResult the client's reader takes: ErrorCode (0 success, 1 服务失败) and GResult.</summary>
    Private Function Result(errorCode As Integer, gResult As String) As StandInResponse
        Return New StandInResponse(New JObject From {{"openID", ""}, {"WsHead", 0}, {"ErrorCode", errorCode}, {"GResult", gResult}, {"tag", ""}}.ToString(Formatting.None))
    End Function
#End Region
End Module
