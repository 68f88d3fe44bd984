' Sends HTTP POST requests and turns JSON replies into objects of type T, in two forms.
' ClassMVCCallInterface builds a body from a serialized object, from an object's public
' properties, from key/value pairs or from raw text. Each form goes to the byte-array
' BatchMvcCall, which posts the body and returns at once. BatchMVCCallAsync later reads the reply
' and reports it through recData or recErrorData, so handlers must be attached before a call.
' ClassMVCCallSync builds bodies the same ways but blocks in GetMvcCallData and returns the parsed
' T, passing back the raw reply and a success flag by reference. The request methods log failures
' through CommonDll.ClassMyLog instead of throwing.
Imports System.IO
Imports System.Reflection
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.ServiceProcess
Imports System.Data.SQLite
Imports System.Web.Script.Serialization
Imports System.Net
Imports System.Text
Imports System.Web
Imports Newtonsoft.Json
Imports System.CodeDom.Compiler
Imports System.Data.Common

#Region "---------------MVC通讯框架------------"

''' <summary>
''' mvc通讯形式 支持 POst
''' </summary>
Public Class ClassMVCCallInterface(Of T)
    ''' <summary>
    ''' 复杂下可以用json格式
    ''' </summary>
    ''' <remarks></remarks>
    Public Event recData(ByVal o As Object, ByVal fdf As T, ByVal recStr As String, ByVal isSuccess As Boolean)
    ''' <summary>
    ''' The sender differs by path: recData passes Me, while recErrorData passes the caught
    ''' exception for failures before the request is sent and the IAsyncResult for failures in the
    ''' reply callback.
    ''' </summary>
    Public Event recErrorData(ByVal o As Object, ByVal recStr As String, ByVal isSuccess As Boolean)
    Dim jsHelper As New CommonDll.ClassJSONHelper
    Dim dataBaseStr As String = ""

    ''' <summary>
    ''' Default body type, kept unless the constructor receives a non-empty contentType.
    ''' </summary>
    Private contentType As String = "application/x-www-form-urlencoded"
    ''' <summary>
    ''' The constructor replaces this with its argument, which may be Nothing; BatchMvcCall checks
    ''' for that before adding headers.
    ''' </summary>
    Private headers As New Dictionary(Of String, String)

    ''' <summary>
    ''' Empty means BatchMvcCall sends its fixed browser-style User-Agent instead.
    ''' </summary>
    Private _UserAgent As String = ""
    Private _isWriteLog As Boolean
    ''' <summary>
    ''' Empty optional strings mean "keep the default", so only non-empty contentType and UserAgent
    ''' values override the fields.
    ''' </summary>
    Public Sub New(ByVal isWriteLog As Boolean, Optional ByVal contentType As String = "", Optional ByVal headers As Dictionary(Of String, String) = Nothing,
                   Optional ByVal UserAgent As String = "")
        _isWriteLog = isWriteLog
        If contentType.Length > 0 Then
            Me.contentType = contentType
        End If

        Me.headers = headers
        If UserAgent.Length > 0 Then
            _UserAgent = UserAgent
        End If
    End Sub

    ''' <summary>
    ''' 网络框架，通讯传输字符串 序列化成指定字符串
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="t"></param>
    ''' <param name="paraName"></param>
    ''' <remarks></remarks>
    Public Sub BatchMvcCallManualSerial(Of P)(ByVal url As String, ByVal t As P, ByVal paraName As String)
        Try
            Dim melList As New List(Of KeyValuePair(Of String, Byte()))
            Dim mel As New List(Of String)

            Dim str As String = jsHelper.JsSerialize(Of P)(t)
            ' If the serializer writes {"a":"x\"y"}, escaped quotes become %22 first and the
            ' remaining quotes are then dropped, giving {a:x%22y}; the bytes sent are this text
            ' alone.
            str = str.Replace("\""", "%22").Replace("""", "")
            mel.Add(String.Format("{0}={1}", paraName, str))
            Dim sendTxt = str
            Dim jsByte() As Byte = System.Text.Encoding.UTF8.GetBytes(sendTxt)

            BatchMvcCall(url, jsByte)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchMvcCall")
            RaiseEvent recErrorData(ex, ex.Message, False)
        End Try


    End Sub

    ''' <summary>
    ''' 网络框架，通讯传输字符串
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="t"></param>
    ''' <remarks></remarks>
    Public Sub BatchMvcCall(Of P)(ByVal url As String, ByVal t As P, ByVal paraName As String)
        Try
            Dim melList As New List(Of KeyValuePair(Of String, Byte()))
            Dim mel As New List(Of String)

            Dim str As String = jsHelper.JsSerialize(Of P)(t)
            ' The whole JSON goes into one form field; for paraName "data" and JSON {"id":1} the
            ' body is data=%7b%22id%22%3a1%7d.
            mel.Add(String.Format("{0}={1}", paraName, HttpUtility.UrlEncode(str)))
            Dim sendTxt = String.Join("&", mel)
            Dim jsByte() As Byte = System.Text.Encoding.UTF8.GetBytes(sendTxt)

            BatchMvcCall(url, jsByte)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchMvcCall")
            RaiseEvent recErrorData(ex, ex.Message, False)
        End Try


    End Sub

    ''' <summary>
    ''' 网络框架，通讯传输字符串
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="t"></param>
    ''' <remarks></remarks>
    Public Sub BatchMvcCall(Of P)(ByVal url As String, ByVal t As P)
        Try
            Dim melList As New List(Of KeyValuePair(Of String, Byte()))
            Dim mel As New List(Of String)

            ' Only public properties are visited, in reflection order, which sets the field order
            ' in the body. A String or Integer sent alone has no fields to send (its Chars and Length
            ' are skipped); any other type sends every property.
            For Each si In t.GetType().GetProperties
                If si.ReflectedType.Name.ToLower = "string" OrElse si.ReflectedType.Name.ToLower = "integer" OrElse
                   si.ReflectedType.Name.ToLower = "int32" Then
                    Continue For
                End If
                '任何类型 int/string/double等，都是初始化里面的值
                Dim o As Object = si.GetValue(t, Nothing)
                ' A property holding Nothing throws here, which ends the whole call in
                ' recErrorData. Arrays are passed to Convert.ToBase64String by late binding, so
                ' only Byte() arrays convert.
                If o.GetType.IsArray Then
                    Dim s As String = Convert.ToBase64String(o)
                    mel.Add(String.Format("{0}={1}", si.Name, HttpUtility.UrlEncode(s)))
                Else
                    ' String counts as a class, so string properties are JSON-serialized too.
                    ' Value types such as Integer, Double or DateTime take the plain branch, where
                    ' late binding turns them into text before URL-encoding.
                    If o.GetType.IsClass Then

                        mel.Add(String.Format("{0}={1}", si.Name, HttpUtility.UrlEncode(jsHelper.JsSerialize(Of Object)(o))))
                    Else
                        mel.Add(String.Format("{0}={1}", si.Name, HttpUtility.UrlEncode(o)))
                    End If

                End If

            Next
            Dim sendTxt = String.Join("&", mel)

            Dim jsByte() As Byte = System.Text.Encoding.UTF8.GetBytes(sendTxt)

            BatchMvcCall(url, jsByte)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchMvcCall")
            RaiseEvent recErrorData(ex, ex.Message, False)
        End Try


    End Sub

    ''' <summary>
    ''' 网络框架，通讯传输字符串
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="paraList">给参数内容，这样不用手动转换</param>
    ''' <remarks></remarks>
    Public Sub BatchMvcCall(ByVal url As String, ByVal paraList As List(Of KeyValuePair(Of String, String)))
        Try

            Dim mel As New List(Of String)

            ' Keys and values are joined as given, with no URL-encoding, so callers must encode
            ' them; ("id","a b") is sent as id=a b.
            For Each si In paraList
                '任何类型 int/string/double等，都是初始化里面的值

                mel.Add(String.Format("{0}={1}", si.Key, si.Value))

            Next
            Dim sendTxt = String.Join("&", mel)

            Dim jsByte() As Byte = System.Text.Encoding.UTF8.GetBytes(sendTxt)

            BatchMvcCall(url, jsByte)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchMvcCall")
            RaiseEvent recErrorData(ex, ex.Message, False)
        End Try


    End Sub

    ''' <summary>
    ''' 网络框架，通讯传输字符串
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="sendTxt"></param>
    ''' <remarks></remarks>
    Public Sub BatchMvcCall(ByVal url As String, ByVal sendTxt As String)
        Try

            Dim jsByte() As Byte = System.Text.Encoding.UTF8.GetBytes(sendTxt)

            BatchMvcCall(url, jsByte)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchMvcCall")
            RaiseEvent recErrorData(ex, ex.Message, False)
        End Try


    End Sub


    ''' <summary>
    ''' 网络框架，通讯传输字符串
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="postdata"></param>
    ''' <remarks></remarks>
    Public Sub BatchMvcCall(ByVal url As String, ByVal postdata() As Byte)
        '框架下调用，以post为主
        ' Mono's HttpWebRequest hands its own steps to the caller's SynchronizationContext: started on a
        ' window's thread, which ClassMVCCall then blocks waiting for the answer, the request stalled until
        ' that wait ran out (three minutes). It is started outside the window's context.
        Dim callerContext = System.Threading.SynchronizationContext.Current
        System.Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        Try
            url = url.Replace("//", "/").Replace(":/", "://")
            Dim s As Net.HttpWebRequest = HttpWebRequest.Create(url)

            If _isWriteLog Then
                CommonDll.ClassMyLog.WriteEntry(String.Format("mvc,向{0}发出请求,{1}", url, Encoding.UTF8.GetString(postdata)))
            End If

            s.Method = "post"
            s.KeepAlive = False
            s.AllowAutoRedirect = True
            s.ContentType = contentType
            If _UserAgent.Length > 0 Then
                s.UserAgent = _UserAgent
            Else
                s.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1; .NET CLR 2.0.50727; .NET CLR  3.0.04506.648; .NET CLR 3.5.21022; .NET CLR 3.0.4506.2152; .NET CLR 3.5.30729)"
            End If

            ' ContentLength and the headers must be set before GetRequestStream, because
            ' HttpWebRequest rejects changes once the request has started. The length must also
            ' equal the bytes written below.
            s.ContentLength = postdata.Length
            If headers IsNot Nothing Then
                For Each si As String In headers.Keys
                    s.Headers.Add(si, headers(si))
                Next
            End If

            ' The body is written synchronously and only the response wait is asynchronous. The
            ' Using closes the request stream after BeginGetResponse returns.
            Dim send As IO.Stream = s.GetRequestStream
            send.Write(postdata, 0, postdata.Length)
            Using send
                ' The state array order (request, url, body) must match the indexes read back in
                ' BatchMVCCallAsync.
                s.BeginGetResponse(AddressOf BatchMVCCallAsync, New Object() {s, url, postdata})

            End Using
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, String.Format("BatchMvcCall,{0}", url))
            RaiseEvent recErrorData(ex, ex.Message, False)
        Finally
            ' Restores the caller's context on every path, including failures, so later work on
            ' that thread is unaffected.
            System.Threading.SynchronizationContext.SetSynchronizationContext(callerContext)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on whichever thread completes the request, not the caller's, so recData and
    ''' recErrorData handlers that touch a window must marshal back to it themselves.
    ''' </summary>
    Private Sub BatchMVCCallAsync(ByVal ir As IAsyncResult)   '异步返回，传入一个包含所需参数的对象
        Dim s As Net.HttpWebRequest = ir.AsyncState(0)
        Dim url As String = ir.AsyncState(1)

        Dim postdata() As Byte = ir.AsyncState(2)

        Try

            Console.WriteLine(System.Text.Encoding.UTF8.GetString(postdata))
            Using MyStream As System.IO.StreamReader = New System.IO.StreamReader(s.EndGetResponse(ir).GetResponseStream())
                Dim jj As New JavaScriptSerializer
                Dim sCharSet As String = MyStream.ReadToEnd

                Try
                    If _isWriteLog Then
                        CommonDll.ClassMyLog.WriteEntry(String.Format("mvc,{0},{1},{2}", url, System.Text.Encoding.UTF8.GetString(postdata), sCharSet))
                    End If

                Catch ex As Exception
                    CommonDll.ClassMyLog.WriteException(ex, "BatchMVCCallAsync")
                End Try

                ' Keeps the text from the first { to the last }, so a wrapped reply such as
                ' cb({"a":1}); is reduced to {"a":1}. If either brace is missing, the whole reply
                ' is passed on unchanged.
                Dim dataI As Int32 = sCharSet.IndexOf("{", 0)
                Dim dataI2 As Int32 = sCharSet.LastIndexOf("}")
                If dataI <> -1 AndAlso dataI2 <> -1 Then
                    sCharSet = sCharSet.Substring(dataI, dataI2 - dataI + 1)
                End If

                ' JavaScriptSerializer matches JSON member names to T's properties. Malformed JSON
                ' throws, and that ends in the general handler below.
                Dim Result = jj.Deserialize(Of T)(sCharSet)

                '这个异步函数跑完后，触发这个事件
                RaiseEvent recData(Me, Result, sCharSet, True)
            End Using
        Catch ex As WebException
            ' The trailing 1, 2 or 3 tells which handler fired. Each message also carries the URL,
            ' the posted bytes in hex and the same bytes as text. A non-success HTTP status
            ' surfaces here as a WebException from EndGetResponse.
            RaiseEvent recErrorData(ir, ex.Message & String.Format("1 {0},{1},{2}", url, BitConverter.ToString(postdata), Encoding.UTF8.GetString(postdata)), False)
        Catch ex As Newtonsoft.Json.JsonSerializationException
            RaiseEvent recErrorData(ir, ex.Message & String.Format("2 {0},{1},{2}", url, BitConverter.ToString(postdata), Encoding.UTF8.GetString(postdata)), False)
        Catch ex As Exception
            RaiseEvent recErrorData(ir, ex.Message & String.Format("3 {0},{1},{2}", url, BitConverter.ToString(postdata), Encoding.UTF8.GetString(postdata)), False)
        End Try

    End Sub

End Class

''' <summary>
''' Blocking counterpart of ClassMVCCallInterface: each GetMvcCallData overload builds a body and
''' ends in the byte-array overload, which returns the parsed T or Nothing.
''' </summary>
Public Class ClassMVCCallSync(Of T)

    Private _ContentType As String = ""
    ''' <summary>
    ''' Replaced by the constructor argument, which may be Nothing; GetMvcCallData adds it only when
    ''' present.
    ''' </summary>
    Private _header As New Specialized.NameValueCollection
    Public Sub New(Optional ByVal ContentType As String = "application/x-www-form-urlencoded", Optional ByVal header As Specialized.NameValueCollection = Nothing)
        _ContentType = ContentType
        _header = header
    End Sub

    ''' <summary>
    ''' Values are joined without URL-encoding, as in the async key/value overload. On an exception
    ''' the result is Nothing and isSuccess is left as the caller passed it, so callers should pass
    ''' False.
    ''' </summary>
    Public Function GetMvcCallData(ByVal url As String, ByVal tList As List(Of KeyValuePair(Of String, String)), ByRef isSuccess As Boolean, ByRef recStr As String) As T

        Try
            Dim mel As New List(Of String)
            For Each kv In tList
                mel.Add(String.Format("{0}={1}", kv.Key, kv.Value))
            Next
            Dim sendTxt = String.Join("&", mel)
            Dim jsByte() As Byte = System.Text.Encoding.UTF8.GetBytes(sendTxt)

            Return GetMvcCallData(url, jsByte, isSuccess, recStr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMVCCall_ GetMvcCallData")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' 网络框架，通讯传输字符串
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="t"></param>
    ''' <remarks></remarks>
    Public Function GetMvcCallData(ByVal url As String, ByVal t As String, ByRef isSuccess As Boolean, ByRef recStr As String) As T

        Try
            Dim jsByte() As Byte = System.Text.Encoding.UTF8.GetBytes(t)

            Return GetMvcCallData(url, jsByte, isSuccess, recStr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMVCCall_ GetMvcCallData")
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Unlike the async version, no property is skipped and there is no JSON branch. Every
    ''' non-array value is URL-encoded from its late-bound string form, and a property holding
    ''' Nothing makes the function return Nothing.
    ''' </summary>
    Public Function GetMvcCallData(Of P)(ByVal url As String, ByVal t As P, ByRef isSuccess As Boolean, ByRef recStr As String) As T

        Try
            Dim melList As New List(Of KeyValuePair(Of String, Byte()))
            Dim mel As New List(Of String)

            For Each si In t.GetType().GetProperties
                '任何类型 int/string/double等，都是初始化里面的值
                Dim o As Object = si.GetValue(t, Nothing)
                If o.GetType.IsArray Then
                    Dim s As String = Convert.ToBase64String(o)
                    mel.Add(String.Format("{0}={1}", si.Name, HttpUtility.UrlEncode(s)))
                Else
                    mel.Add(String.Format("{0}={1}", si.Name, HttpUtility.UrlEncode(o)))
                End If

            Next
            Dim sendTxt = String.Join("&", mel)
            Dim jsByte() As Byte = System.Text.Encoding.UTF8.GetBytes(sendTxt)

            Return GetMvcCallData(url, jsByte, isSuccess, recStr)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMVCCall_ GetMvcCallData")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' 网络框架，通讯传输字符串
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="postdata"></param>
    ''' <remarks></remarks>
    Public Function GetMvcCallData(ByVal url As String, ByVal postdata() As Byte, ByRef isSuccess As Boolean, ByRef srcRecStr As String) As T


        Try

            Dim s As System.Net.HttpWebRequest = HttpWebRequest.Create(url)
            If _header IsNot Nothing Then
                ' Headers are added before Method and ContentType are set. HttpWebRequest refuses
                ' restricted names such as Content-Type in this collection, which ends the call
                ' with Nothing.
                s.Headers.Add(_header)
            End If
            s.Method = "POST"
            s.KeepAlive = False
            s.AllowAutoRedirect = True
            s.ContentType = _ContentType
            s.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1; .NET CLR 2.0.50727; .NET CLR  3.0.04506.648; .NET CLR 3.5.21022; .NET CLR 3.0.4506.2152; .NET CLR 3.5.30729)"
            s.ContentLength = postdata.Length
            Using send As IO.Stream = s.GetRequestStream
                send.Write(postdata, 0, postdata.Length)

                Using MyStream As System.IO.StreamReader = New System.IO.StreamReader(s.GetResponse().GetResponseStream())
                    Dim jj As New JavaScriptSerializer
                    Dim sCharSet As String = MyStream.ReadToEnd
                    srcRecStr = sCharSet
                    ' Strips one pair of outer quotes and one level of escaping, so a reply
                    ' serialized as a JSON string, "{\"a\":1}", becomes {"a":1}. srcRecStr still
                    ' gets the raw text.
                    If sCharSet.StartsWith("""") Then
                        sCharSet = Right(sCharSet, sCharSet.Length - 1)
                    End If
                    If sCharSet.EndsWith("""") Then
                        sCharSet = Left(sCharSet, sCharSet.Length - 1)
                    End If

                    sCharSet = sCharSet.Replace("\""", """")
                    '二次发送，不该包含返回代码的，仅仅编码中包含一次 已经判断返回结果时转换了一次 
                    If sCharSet.Contains("""isZip\"":0") Then
                        sCharSet = sCharSet.Replace("\\""", "\""")
                    End If
                    ' isSuccess only marks that the server answered. It is set before Deserialize,
                    ' so a reply that fails to parse leaves it True while the function returns
                    ' Nothing.
                    isSuccess = True
                    Return jj.Deserialize(Of T)(sCharSet)

                End Using
            End Using

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassMVCCall_ GetMvcCallData")
        End Try
        Return Nothing
    End Function


End Class
#End Region
