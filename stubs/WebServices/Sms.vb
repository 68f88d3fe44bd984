' STAND-IN for the outside SMS gateways (Aliyun SendSms, the Soltetix sms.aspx gateway, the Mobset
' Sms_Send.asp gateway): checks the request, records the message (StandInServer.SentSms and the console)
' and answers in the shape the caller reads. Nothing is sent to any phone. Not the real services.
Imports System.Text.RegularExpressions

''' <summary>
''' Three handlers, picked by the server's router, check the query string and answer in each
''' gateway's reply format. They share the Mobiles check, which splits on commas or semicolons and
''' needs every entry to be 1 followed by ten digits. Only accepted messages reach RecordSms. One
''' counter numbers the Ali and Soltetix tasks, and only Soltetix sends draw down the points
''' balance.
''' </summary>
Public Module Sms
    Private remainPoints As Integer = 1000
    Private taskCounter As Integer = 0

    ''' <summary>The numbers of a comma-separated list, or Nothing when one isn't a mobile number.</summary>
    Private Function Mobiles(list As String) As String()
        Dim nums = list.Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim()).ToArray()
        If nums.Length = 0 OrElse nums.Any(Function(n) Not Regex.IsMatch(n, "^1\d{10}$")) Then Return Nothing
        Return nums
    End Function

    ''' <summary>GET /?Action=SendSms&amp;PhoneNumbers=&amp;SignName=&amp;TemplateCode=&amp;TemplateParam={"code":"..."}</summary>
    Public Function AliSendSms(req As StandInRequest) As StandInResponse
        Dim code = "OK", message = "OK"
        ' Aliyun's SendSms requires an AccessKeyId and a request signature, but this stub checks
        ' neither, so an unsigned request can still get OK.
        Dim nums = Mobiles(req.Query("PhoneNumbers"))
        Dim content = ""
        Try
            content = CStr(Newtonsoft.Json.Linq.JObject.Parse(req.Query("TemplateParam"))("code"))
        Catch ex As Exception
            code = "isv.INVALID_JSON_PARAM" : message = "JSON参数不合法"
        End Try
        If req.Query("SignName").Length = 0 Then code = "isv.SMS_SIGNATURE_ILLEGAL" : message = "签名不合法"
        If req.Query("TemplateCode").Length = 0 Then code = "isv.SMS_TEMPLATE_ILLEGAL" : message = "模板不合法"
        If nums Is Nothing Then code = "isv.MOBILE_NUMBER_ILLEGAL" : message = "非法手机号"
        Dim bizId = ""
        If code = "OK" Then
            bizId = Threading.Interlocked.Increment(taskCounter).ToString("D8")
            StandInServer.RecordSms(New SmsRecord With {.Gateway = "Ali", .Mobiles = String.Join(",", nums), .Content = content, .Account = req.Query("SignName")})
        End If
        Dim xmlText = String.Format("<?xml version=""1.0"" encoding=""UTF-8""?><Result><RequestId>{0}</RequestId><BizId>{1}</BizId><code>{2}</code><Message>{3}</Message></Result>",
                                    Guid.NewGuid().ToString().ToUpperInvariant(), bizId, Xml(code), Xml(message))
        Return New StandInResponse(xmlText, "text/xml")
    End Function

    ''' <summary>GET /sms.aspx?action=send&amp;userid=&amp;account=&amp;password=&amp;mobile=&amp;content=</summary>
    Public Function SoltetixSend(req As StandInRequest) As StandInResponse
        Dim status = "Success", message = "ok", task = "", count = 0
        Dim nums = Mobiles(req.Query("mobile"))
        If req.Query("action") <> "send" Then
            status = "Faild" : message = "action错误"
        ElseIf req.Query("account").Length = 0 OrElse req.Query("password").Length = 0 Then
            status = "Faild" : message = "用户名或密码不能为空"
        ElseIf nums Is Nothing Then
            status = "Faild" : message = "号码错误"
        ElseIf req.Query("content").Length = 0 Then
            status = "Faild" : message = "内容不能为空"
        ElseIf remainPoints < nums.Length Then
            status = "Faild" : message = "余额不足"
        Else
            count = nums.Length
            Threading.Interlocked.Add(remainPoints, -count)
            task = Threading.Interlocked.Increment(taskCounter).ToString()
            StandInServer.RecordSms(New SmsRecord With {.Gateway = "Soltetix", .Mobiles = String.Join(",", nums), .Content = req.Query("content"), .Account = req.Query("account")})
        End If
        Dim xmlText = String.Format("<?xml version=""1.0"" encoding=""utf-8"" ?><returnsms><returnstatus>{0}</returnstatus><message>{1}</message><remainpoint>{2}</remainpoint><taskID>{3}</taskID><successCounts>{4}</successCounts></returnsms>",
                                    status, Xml(message), remainPoints, task, count)
        Return New StandInResponse(xmlText, "text/xml")
    End Function

    ''' <summary>GET /SDK2/Sms_Send.asp?CorpID=&amp;LoginName=&amp;TimeStamp=&amp;Passwd=&amp;send_no=&amp;msg=(GB2312)&amp;LongSms=1 ;
    ''' answers the number of messages taken, or a negative code: -1 login data missing, -2 number wrong, -3 empty message.</summary>
    Public Function ObsetSend(req As StandInRequest) As StandInResponse
        Dim gb = Encoding.GetEncoding("GB2312")
        Dim content = req.Query("msg", gb)
        Dim nums = Mobiles(req.Query("send_no"))
        Dim answer As String
        If req.Query("CorpID").Length = 0 OrElse req.Query("LoginName").Length = 0 OrElse Not Regex.IsMatch(req.Query("Passwd"), "^[0-9A-Fa-f]{32}$") OrElse req.Query("TimeStamp").Length <> 10 Then
            answer = "-1"
        ElseIf nums Is Nothing Then
            answer = "-2"
        ElseIf content.Length = 0 Then
            answer = "-3"
        Else
            StandInServer.RecordSms(New SmsRecord With {.Gateway = "Obset", .Mobiles = String.Join(",", nums), .Content = content, .Account = req.Query("LoginName")})
            answer = nums.Length.ToString()
        End If
        Return New StandInResponse(answer, "text/plain") With {.Encoding = gb}
    End Function
End Module
