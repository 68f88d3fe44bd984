' Wraps HttpWebRequest to call a web API synchronously, turning key/value lists, ready-made query
' strings or an object's public properties into a URL query, and reading the reply as raw bytes,
' as text, or as JSON deserialized into T with JavaScriptSerializer. The GET-style and DELETE
' helpers share one pipeline: the GetWebApiCallData overloads build postdata and hand it to a
' GetWebApiCallDataDo or GetWebApiCallDataDoReturnStr method, which adds the constructor's
' headers, strips an outer quoted-string wrapper from the body and un-escapes its quotes. The two
' CreatePostHttpResponse methods instead post form data and hand the raw HttpWebResponse back to
' the caller. Failures are never thrown out: they end in Nothing, with the detail going to a ByRef
' errMsg, a caller's StringBuilder or CommonDll.ClassMyLog, tagged with the caller's src.
Imports CommonDll
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Text
Imports System.Web
Imports System.Web.Script.Serialization

''' <summary>
''' WebApi同步调用
''' </summary>
''' <typeparam name="T"></typeparam>
Public Class ClassWebApiCallSync(Of T)
    ''' <summary>
    ''' User-Agent sent only by the two CreatePostHttpResponse methods; every other request keeps
    ''' HttpWebRequest's default.
    ''' </summary>
    Private ReadOnly DefaultUserAgent As String = "Mozilla/4.0 (compatible MSIE 6.0 Windows NT 5.2 SV1 .NET CLR 1.1.4322 .NET CLR 2.0.50727)"
    ''' <summary>
    ''' Extra headers added to each request made by GetWebApiCallDataDo,
    ''' GetWebApiCallDataDoReturnStr and DeleteWebApiCallDataDo; starts empty so those loops do
    ''' nothing by default.
    ''' </summary>
    Private newHeader As New List(Of KeyValuePair(Of String, String))()
    ''' <summary>
    ''' Caller tag written as callSrc into every error message and log entry, so a failure can be
    ''' traced to the site that built this instance.
    ''' </summary>
    Private _src As String = ""
    ''' <summary>
    ''' 记录关键的调用，如会员注册、发行卡做卡
    ''' </summary>
    Private _isWriteLog As Boolean

    ''' <summary>
    ''' The header list is kept by reference, so entries the caller adds to it later are also sent;
    ''' passing Nothing keeps the empty default list.
    ''' </summary>
    Public Sub New(src As String, isWriteLog As Boolean, Optional header As List(Of KeyValuePair(Of String, String)) = Nothing)
        _src = src
        _isWriteLog = isWriteLog
        If header IsNot Nothing Then newHeader = header
    End Sub

    ''' <summary>
    ''' 会返回一个文件，
    ''' WEBAPI的通信，头文件不能改
    ''' 这里有问题，不能调用
    ''' </summary>
    Public Function CreatePostHttpRequest(url As String, fileName As String, ByRef errMsg As String, ByRef isSuccess As Boolean) As T
        ' Posts the raw bytes of a local file as the request body, with no Content-Type set, and
        ' deserializes the JSON reply into T. isSuccess is written on every path, while errMsg is
        ' written only when something fails.
        Try

            ' A missing file returns before any network call is made.
            If FileIO.FileSystem.FileExists(fileName) = False Then
                errMsg = String.Format("{0}不存在", fileName)
                isSuccess = False
                Return Nothing
            End If

            Dim buf() As Byte = FileIO.FileSystem.ReadAllBytes(fileName)
            Dim postRequest As HttpWebRequest = Nothing
            postRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
            postRequest.Method = "POST"
            With postRequest
                ' ContentLength has to be set before GetRequestStream is opened, and it matches
                ' exactly the bytes written below.
                .ContentLength = buf.Length
            End With
            Using reqStream As Stream = postRequest.GetRequestStream()
                reqStream.Write(buf, 0, buf.Length)
            End Using

            Using sr As New StreamReader(postRequest.GetResponse().GetResponseStream)
                Dim objJavaScript As JavaScriptSerializer = New JavaScriptSerializer()
                With objJavaScript
                    Dim mystr As String = sr.ReadToEnd()
                    ' Unwraps a body that arrives as a JSON string literal: "{\"a\":1}" loses its
                    ' first and last quote and then has each \" turned into ", which gives {"a":1}
                    ' for the serializer.
                    If mystr.StartsWith("""") Then
                        mystr = Right(mystr, mystr.Length - 1)
                    End If
                    If mystr.EndsWith("""") Then
                        mystr = Left(mystr, mystr.Length - 1)
                    End If
                    mystr = mystr.Replace("\""", """")

                    Try
                        Dim result As T = .Deserialize(Of T)(mystr)
                        isSuccess = True
                        Return result
                    Catch exp As Exception
                        errMsg = exp.Message
                    End Try
                End With
            End Using
            ' Reached only when deserialization failed; errMsg already holds the parser's message.
            isSuccess = False

        Catch exp As Exception
            ' The stack trace and callSrc go into errMsg itself, so the caller sees the full
            ' failure text.
            errMsg = "CreatePostHttpResponse" + exp.Message + exp.StackTrace + String.Format(" callSrc:{0}", _src)
            isSuccess = False
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Sends the parameters in the query string with an empty POST body and returns the live
    ''' response, which the caller must close. Nothing is returned on any exception, with the
    ''' details appended to sb.
    ''' </summary>
    Public Function CreatePostHttpResponseNoBody(url As String, parameters As Dictionary(Of String, String),
        charset As Encoding, sb As StringBuilder) As HttpWebResponse
        Try

            Dim request As HttpWebRequest = Nothing
            Dim sbParam As New StringBuilder()
            ' Builds key=value pairs joined by &, for example {a:1, b:2} gives url?a=1&b=2. Values
            ' are not URL-encoded, so they must already be URL-safe. An empty or Nothing
            ' dictionary sends the bare url.
            If Not (parameters Is Nothing OrElse parameters.Count = 0) Then
                Dim i As Integer = 0
                For Each key As String In parameters.Keys
                    If i > 0 Then
                        sbParam.AppendFormat("&{0}={1}", key, parameters(key))
                    Else
                        sbParam.AppendFormat("{0}={1}", key, parameters(key))
                    End If
                    i += 1
                Next
            End If
            If sbParam.Length > 0 Then
                request = DirectCast(WebRequest.Create(String.Format("{0}?{1}", url, sbParam.ToString())), HttpWebRequest)
            Else
                request = DirectCast(WebRequest.Create(String.Format("{0}", url)), HttpWebRequest)
            End If
            request.ProtocolVersion = HttpVersion.Version10
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.UserAgent = DefaultUserAgent
            ' A zero length lets GetResponse send the POST without a request stream ever being
            ' opened.
            request.ContentLength = 0
            ' GetResponse throws WebException for error status codes, so those also end in the
            ' Catch and return Nothing.
            Return DirectCast(request.GetResponse(), HttpWebResponse)
        Catch exp As Exception
            sb.Append("CreatePostHttpResponse" + exp.Message + exp.StackTrace + String.Format(" callSrc:{0},url:{1}", _src, url))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Posts the parameters as a form body encoded with charset and returns the live response for
    ''' the caller to close; sb collects error text.
    ''' </summary>
    Public Function CreatePostHttpResponse(url As String, parameters As Dictionary(Of String, String),
        charset As Encoding, sb As StringBuilder) As HttpWebResponse
        Try

            Dim request As HttpWebRequest = Nothing
            request = DirectCast(WebRequest.Create(url), HttpWebRequest)
            request.ProtocolVersion = HttpVersion.Version10
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.UserAgent = DefaultUserAgent


            ' Needs a non-Nothing dictionary, because And evaluates both sides and a Nothing one
            ' ends in the Catch below. An empty dictionary still posts an empty body.
            If Not (parameters Is Nothing And parameters.Count = 0) Then
                Dim sbParam As New StringBuilder()
                Dim i = 0
                For Each key As String In parameters.Keys
                    If i > 0 Then
                        sbParam.AppendFormat("&{0}={1}", key, parameters(key))
                    Else
                        sbParam.AppendFormat("{0}={1}", key, parameters(key))
                    End If
                    i += 1
                Next

                ' The body is encoded with the caller's charset, so the server must decode it with
                ' the same encoding.
                Dim data As Byte() = charset.GetBytes(sbParam.ToString())
                Using stream As Stream = request.GetRequestStream()
                    stream.Write(data, 0, data.Length)
                End Using
                ' This is the only success return; any path outside this branch falls through to
                ' Return Nothing.
                Return DirectCast(request.GetResponse(), HttpWebResponse)
            End If
        Catch exp As Exception
            sb.Append("CreatePostHttpResponse" + exp.Message + exp.StackTrace + String.Format(" callSrc:{0},url:{1}", _src, url))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Byte-array variant: values are URL-encoded, so ("q","a b") becomes q=a+b, and the reply body
    ''' is returned unparsed.
    ''' </summary>
    Public Function GetWebApiCallData(url As String, tList As List(Of KeyValuePair(Of String, String)), ByRef isSuccess As Boolean) As Byte()
        Try
            Dim newList As New List(Of String)()
            For Each it In tList
                newList.Add(String.Format("{0}={1}", it.Key, HttpUtility.UrlEncode(it.Value)))
            Next
            Dim postdata As String = String.Join("&", newList)

            Return GetWebApiCallDataDo(url, postdata, isSuccess)

        Catch exp As Exception
            CommonDll.ClassMyLog.WriteException(exp, TraceEventType.Critical, "ClassWebApiCall_ GetWebApiCallData" & String.Format(" callSrc:{0},url:{1}", _src, url))
            isSuccess = False
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Issues a GET, because Method is never set, for url?postdata and returns the whole response
    ''' body as bytes. The request URL is logged whatever _isWriteLog says.
    ''' </summary>
    Public Function GetWebApiCallDataDo(url As String, postdata As String, ByRef isSuccess As Boolean) As Byte()
        Try
            ' An empty postdata falls back to the bare url, so no trailing ? is sent.
            Dim requestURL As String = String.Format("{0}?{1}", url, postdata)
            If postdata.Length = 0 Then requestURL = url
            CommonDll.ClassMyLog.WriteEntry(requestURL)
            If postdata.Length = 0 Then requestURL = url
            Dim httpRequest = DirectCast(WebRequest.Create(requestURL), HttpWebRequest)
            With httpRequest
                If newHeader.Count > 0 Then
                    For Each it In newHeader
                        httpRequest.Headers.Add(it.Key, it.Value)
                    Next
                End If

                ' isSuccess is already True before the response is read, so a Nothing response
                ' stream returns Nothing while still reporting success. Exceptions reset it to
                ' False in the Catch.
                isSuccess = True
                Using ssss1 As Stream = httpRequest.GetResponse().GetResponseStream
                    If ssss1 Is Nothing Then Return Nothing
                    Using bimg As New MemoryStream()
                        ssss1.CopyTo(bimg)
                        isSuccess = True
                        Return bimg.ToArray()
                    End Using
                End Using
            End With
        Catch exp As Exception
            CommonDll.ClassMyLog.WriteException(exp, TraceEventType.Critical, "ClassWebApiCall_ GetWebApiCallData" & String.Format(" callSrc:{0},url:{1}", _src, url))
            isSuccess = False
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike the byte-array overload, values are appended without URL encoding, so they must
    ''' already be encoded. This Catch does not touch isSuccess, so callers should set it to False
    ''' before the call.
    ''' </summary>
    Public Function GetWebApiCallData(url As String, tList As List(Of KeyValuePair(Of String, String)), ByRef isSuccess As Boolean, ByRef recStr As String) As T
        Try
            Dim newList As New List(Of String)()
            For Each it In tList
                newList.Add(String.Format("{0}={1}", it.Key, it.Value))
            Next
            Dim postdata As String = String.Join("&", newList)

            Return GetWebApiCallDataDo(url, postdata, isSuccess, recStr)

        Catch exp As Exception
            CommonDll.ClassMyLog.WriteException(exp, TraceEventType.Critical, "ClassWebApiCall_ GetWebApiCallData" & String.Format(" callSrc:{0},url:{1}", _src, url))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' t is used as a ready-made query string, without the leading ?.
    ''' </summary>
    Public Function GetWebApiCallData(url As String, t As String, ByRef isSuccess As Boolean, ByRef recStr As String) As T
        Try
            Return GetWebApiCallDataDo(url, t, isSuccess, recStr)
        Catch exp As Exception
            CommonDll.ClassMyLog.WriteException(exp, TraceEventType.Critical, "ClassWebApiCall_ GetWebApiCallData" & String.Format(" callSrc:{0},url:{1}", _src, url))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Serializes every public property of t into the query string by reflection. A property that
    ''' is Nothing makes obj.GetType() throw, which lands in the Catch and returns Nothing without
    ''' setting isSuccess.
    ''' </summary>
    Public Function GetWebApiCallData(Of P)(url As String, t As P, ByRef isSuccess As Boolean, ByRef recStr As String) As T
        Try
            Dim newList11 As New List(Of KeyValuePair(Of String, Byte()))
            Dim newList As New List(Of String)()
            Dim postdata As String
            For Each pi As System.Reflection.PropertyInfo In t.GetType().GetProperties()
                '泛型得到实例的属性的方法
                Dim obj = pi.GetValue(t, Nothing)
                '得到这个实例的属性的类型

                If (obj.GetType().IsArray) Then
                    ' Arrays are sent as Base64 and then URL-encoded, for example bytes {255,255}
                    ' give "//8=", which becomes %2f%2f8%3d. Convert.ToBase64String binds at run
                    ' time, so this only works for byte arrays.
                    Dim s1 As String = Convert.ToBase64String(obj)
                    newList.Add(String.Format("{0}={1}", pi.Name, HttpUtility.UrlEncode(s1)))
                Else
                    ' Other values reach UrlEncode through late binding on their runtime type.
                    newList.Add(String.Format("{0}={1}", pi.Name, HttpUtility.UrlEncode(obj)))
                End If

            Next
            ' Pair order follows GetProperties, which the runtime does not promise to keep stable.
            postdata = String.Join("&", newList)
            Return GetWebApiCallDataDo(url, postdata, isSuccess, recStr)
        Catch exp As Exception
            CommonDll.ClassMyLog.WriteException(exp, TraceEventType.Critical, "ClassWebApiCall_ GetWebApiCallData" & String.Format(" callSrc:{0},url:{1}", _src, url))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' String-returning variant of the key/value overload; values are not URL-encoded here either.
    ''' </summary>
    Public Function GetWebApiCallDataDoReturnStr(url As String, tList As List(Of KeyValuePair(Of String, String)), ByRef isSuccess As Boolean, ByRef recStr As String) As String
        Try
            Dim newList As New List(Of String)()
            For Each it In tList
                newList.Add(String.Format("{0}={1}", it.Key, it.Value))
            Next
            Dim postdata As String = String.Join("&", newList)

            Return GetWebApiCallDataDoReturnStr(url, postdata, isSuccess, recStr)

        Catch exp As Exception
            CommonDll.ClassMyLog.WriteException(exp, TraceEventType.Critical, "ClassWebApiCall_ GetWebApiCallDataDoReturnStr" & String.Format(" callSrc:{0},url:{1}", _src, url))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' GET that returns the unwrapped reply text instead of deserializing it. srcStr receives the
    ''' body exactly as received, before any quote stripping. The URL is always logged.
    ''' </summary>
    Public Function GetWebApiCallDataDoReturnStr(url As String, postdata As String, ByRef isSuccess As Boolean, ByRef srcStr As String) As String
        Try

            Dim requestURL As String = String.Format("{0}?{1}", url, postdata)
            If postdata.Length = 0 Then requestURL = url
            CommonDll.ClassMyLog.WriteEntry(requestURL)
            Dim httpRequest = DirectCast(WebRequest.Create(requestURL), HttpWebRequest)
            With httpRequest
                If newHeader.Count > 0 Then
                    For Each it In newHeader
                        httpRequest.Headers.Add(it.Key, it.Value)
                    Next
                End If
                Using sr As New StreamReader(.GetResponse().GetResponseStream())
                    Dim objJavaScript As JavaScriptSerializer = New JavaScriptSerializer()
                    With objJavaScript
                        Dim string_recive As String = sr.ReadToEnd()
                        srcStr = string_recive
                        If string_recive.StartsWith("""") Then
                            string_recive = Right(string_recive, string_recive.Length - 1)
                        End If
                        If string_recive.EndsWith("""") Then
                            string_recive = Left(string_recive, string_recive.Length - 1)
                        End If
                        string_recive = string_recive.Replace("\""", """")

                        Try
                            isSuccess = True
                            Return string_recive
                        Catch exp As Exception
                            Console.WriteLine(exp.Message)
                        End Try
                    End With
                End Using
            End With
        Catch exp As Exception
            CommonDll.ClassMyLog.WriteException(exp, TraceEventType.Critical, "ClassWebApiCall_ GetWebApiCallDataDoReturnStr" & String.Format(" callSrc:{0},url:{1}", _src, url))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same pipeline as the typed GetWebApiCallDataDo, but it sends DELETE and tries
    ''' deserialization only once. On any failure it logs and returns Nothing without setting
    ''' isSuccess.
    ''' </summary>
    Public Function DeleteWebApiCallDataDo(url As String, postdata As String, ByRef isSuccess As Boolean, ByRef srcStr As String) As T
        Try
            url = url.Replace("//", "/")
            url = url.Replace(":/", "://")
            Dim requestURL As String = String.Format("{0}?{1}", url, postdata)
            If postdata.Length = 0 Then requestURL = url
            ' Request and reply logging here depends on _isWriteLog, unlike the byte and string
            ' GET helpers.
            If _isWriteLog Then
                CommonDll.ClassMyLog.WriteEntry(String.Format("向{0}发出请求,{1},{2},head:{3}", url, requestURL, postdata, CommonDll.ClassJSONHelper.JsSerializeShared(newHeader)))
            End If
            Dim httpRequest = DirectCast(WebRequest.Create(requestURL), HttpWebRequest)
            With httpRequest
                .Method = "DELETE"
                If newHeader.Count > 0 Then
                    For Each it In newHeader
                        httpRequest.Headers.Add(it.Key, it.Value)
                    Next
                End If
                Using sr As New StreamReader(.GetResponse().GetResponseStream())
                    Dim objJavaScript As JavaScriptSerializer = New JavaScriptSerializer()
                    With objJavaScript
                        Dim string_recive As String = sr.ReadToEnd()
                        srcStr = string_recive
                        If string_recive.StartsWith("""") Then
                            string_recive = Right(string_recive, string_recive.Length - 1)
                        End If
                        If string_recive.EndsWith("""") Then
                            string_recive = Left(string_recive, string_recive.Length - 1)
                        End If
                        string_recive = string_recive.Replace("\""", """")
                        ' The search text here is "isZip":0, as in GetWebApiCallDataDo.
                        If string_recive.Contains("""isZip"":0") Then
                            ' After the first un-escaping pass, a doubly escaped quote \\\" has
                            ' become \\", and this turns it back into \", which is a valid escape
                            ' inside a JSON string value.
                            string_recive = string_recive.Replace("\\""", "\""")
                        End If
                        If _isWriteLog Then
                            CommonDll.ClassMyLog.WriteEntry(String.Format("向{0}发出请求,{1},{2},head:{3},返回{4}", url, requestURL, postdata, CommonDll.ClassJSONHelper.JsSerializeShared(newHeader), string_recive))

                        End If
                        Try
                            Dim result As T = .Deserialize(Of T)(string_recive)
                            isSuccess = True
                            Return result
                        Catch exp As Exception
                            ' A parse failure is logged with its stack trace; execution then
                            ' reaches Return Nothing with isSuccess left as the caller set it.
                            CommonDll.ClassMyLog.WriteException(exp, TraceEventType.Critical, "ClassWebApiCall_ DeleteWebApiCallDataDo" & exp.StackTrace & String.Format(" callSrc:{0},url:{1}", _src, url))
                        End Try
                    End With
                End Using
            End With
        Catch exp As Exception
            CommonDll.ClassMyLog.WriteException(exp, TraceEventType.Critical, "ClassWebApiCall_ GetWebApiCallData" & String.Format(" callSrc:{0},url:{1}", _src, url))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Typed GET: normalizes the URL, optionally logs the request and reply, unwraps the body and
    ''' deserializes it into T. srcStr always receives the raw body whenever a response was read.
    ''' </summary>
    Public Function GetWebApiCallDataDo(url As String, postdata As String, ByRef isSuccess As Boolean, ByRef srcStr As String) As T
        Try
            ' Same slash normalization as DeleteWebApiCallDataDo, applied before the query string
            ' is appended, so postdata is never altered.
            url = url.Replace("//", "/")
            url = url.Replace(":/", "://")
            Dim requestURL As String = String.Format("{0}?{1}", url, postdata)
            If postdata.Length = 0 Then requestURL = url
            If _isWriteLog Then
                CommonDll.ClassMyLog.WriteEntry(String.Format("向{0}发出请求,{1},{2},head:{3}", url, requestURL, postdata, CommonDll.ClassJSONHelper.JsSerializeShared(newHeader)))
            End If
            Dim httpRequest = DirectCast(WebRequest.Create(requestURL), HttpWebRequest)
            With httpRequest
                If newHeader.Count > 0 Then
                    For Each it In newHeader
                        httpRequest.Headers.Add(it.Key, it.Value)
                    Next
                End If
                Using sr As New StreamReader(.GetResponse().GetResponseStream())
                    Dim objJavaScript As JavaScriptSerializer = New JavaScriptSerializer()
                    With objJavaScript
                        Dim string_recive As String = sr.ReadToEnd()
                        srcStr = string_recive

                        If string_recive.StartsWith("""") Then
                            string_recive = Right(string_recive, string_recive.Length - 1)
                        End If
                        If string_recive.EndsWith("""") Then
                            string_recive = Left(string_recive, string_recive.Length - 1)
                        End If
                        string_recive = string_recive.Replace("\""", """")
                        ' Only replies containing "isZip":0 get the extra pass that turns \\" back
                        ' into \".
                        If string_recive.Contains("""isZip"":0") Then
                            string_recive = string_recive.Replace("\\""", "\""")

                        End If
                        If _isWriteLog Then
                            CommonDll.ClassMyLog.WriteEntry(String.Format("向{0}发出请求,{1},{2},head:{3},返回{4}", url, requestURL, postdata, CommonDll.ClassJSONHelper.JsSerializeShared(newHeader), string_recive))

                        End If
                        Try
                            Dim result As T = .Deserialize(Of T)(string_recive)
                            isSuccess = True
                            Return result
                        Catch exp2 As Exception


                            ' Deserializes the same unchanged text a second time. If that also
                            ' fails, the first exception (exp2) is written to the log under two
                            ' different tags.
                            Try
                                Dim retryResult As T = .Deserialize(Of T)(string_recive)
                                isSuccess = True
                                Return retryResult
                            Catch exp As Exception
                                CommonDll.ClassMyLog.WriteException(exp2, TraceEventType.Critical, "ClassWebApiCall_ GetWebApiCallData11" & exp2.StackTrace & String.Format(" callSrc:{0},url:{1}", _src, url))
                            End Try

                            CommonDll.ClassMyLog.WriteException(exp2, TraceEventType.Critical, "ClassWebApiCall_ GetWebApiCallData1" & exp2.StackTrace & String.Format(" callSrc:{0},url:{1}", _src, url))
                        End Try
                    End With
                End Using
            End With
        Catch exp As Exception
            ' Network, URL and header errors end here, with the exception message appended after
            ' callSrc and url.
            CommonDll.ClassMyLog.WriteException(exp, TraceEventType.Critical, "ClassWebApiCall_ GetWebApiCallData" & String.Format(" callSrc:{0},url:{1},{2}", _src, url, exp.Message))
        End Try
        Return Nothing
    End Function
End Class
