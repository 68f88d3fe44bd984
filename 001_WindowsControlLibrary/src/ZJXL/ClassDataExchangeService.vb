Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports Newtonsoft.Json
Imports CommonDll

Namespace ZJXL
Public Class ClassDataExchangeService
    ''' <summary>
    ''' 连接超时时间
    ''' </summary>
    ''' <remarks></remarks>
    Private CONNECT_TIMEOUT As Integer = 120000
    ''' <summary>
    ''' 读取超时时间
    ''' </summary>
    ''' <remarks></remarks>
    Private READ_TIMEOUT As Integer = 120000
    ''' <summary>
    ''' 有问题可以用UserAgent
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly DefaultUserAgent As String = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; SV1; .NET CLR 1.1.4322; .NET CLR 2.0.50727)"
    ''' <summary>
    ''' A value of zero or less keeps the 120000 ms default. For example, New(5000, 0) gives a 5000
    ''' ms connect limit and a 120000 ms read limit.
    ''' </summary>
    Public Sub New(ByVal conenctTimeOut As Integer, ByVal readTimeOut As Integer)
        If conenctTimeOut > 0 Then
            CONNECT_TIMEOUT = conenctTimeOut
        End If
        If readTimeOut > 0 Then
            READ_TIMEOUT = readTimeOut
        End If
    End Sub
    ''' <summary>
    ''' Has the shape of a certificate validation callback, and accepts a server certificate only
    ''' when no SSL policy error was reported.
    ''' </summary>
    Public Function CheckValidationResult(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal errors As SslPolicyErrors) As Boolean
        Return errors = SslPolicyErrors.None
    End Function
    Public Function GetResult(ByVal basUrl As String) As String
        Dim HttpWRQ As HttpWebRequest = HttpWebRequest.Create(basUrl)
        HttpWRQ.Method = "post".ToUpper()
        HttpWRQ.ContentType = "text/html".ToUpper()
        HttpWRQ.KeepAlive = True
        HttpWRQ.UserAgent = DefaultUserAgent
        HttpWRQ.Accept = "*/*"
        HttpWRQ.Timeout = CONNECT_TIMEOUT
        HttpWRQ.ReadWriteTimeout = READ_TIMEOUT
        ' The POST has an empty body, so no request stream has to be written before
        ' BeginGetResponse. Every parameter travels in the URL.
        HttpWRQ.ContentLength = 0

        ' Each call has its own signal and result: {request, url, signal, text read, error}.
        Dim state As Object() = {HttpWRQ, basUrl, New System.Threading.ManualResetEvent(False), Nothing, Nothing}
        HttpWRQ.BeginGetResponse(AddressOf PostDataExchangeResultAsync, state)
        ' The Timeout property does not apply to asynchronous requests, so this wait enforces
        ' CONNECT_TIMEOUT. When it expires, the request is aborted and a timeout WebException is
        ' raised.
        If Not CType(state(2), System.Threading.ManualResetEvent).WaitOne(CONNECT_TIMEOUT) Then
            HttpWRQ.Abort()
            Throw New WebException("Request timed out", WebExceptionStatus.Timeout)
        End If
        ' An error caught in the callback is rethrown here on the calling thread, wrapped with the
        ' original as the inner exception.
        If state(4) IsNot Nothing Then Throw New WebException(CType(state(4), Exception).Message, CType(state(4), Exception))
        Return CStr(state(3))
    End Function
    Private Sub PostDataExchangeResultAsync(ByVal ir As IAsyncResult)
        Dim state As Object() = CType(ir.AsyncState, Object())
        Try
            Dim HttpWRQ As HttpWebRequest = CType(ir.AsyncState(0), HttpWebRequest)
            Dim str As String = CType(ir.AsyncState(1), String)
            With HttpWRQ
                Using sw As StreamReader = New StreamReader(.EndGetResponse(ir).GetResponseStream())
                    Dim setting As New JsonSerializerSettings
                    setting.NullValueHandling = NullValueHandling.Ignore
                    ' The whole body is read as text. Decoding and JSON parsing are left to the
                    ' caller.
                    state(3) = sw.ReadToEnd()
                End Using
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "PostDataExchangeResultAsync")
            state(4) = ex
        Finally
            ' Signalling in Finally wakes GetResult on both success and failure, so after an error
            ' it does not sit out the full timeout.
            CType(state(2), System.Threading.ManualResetEvent).Set()
        End Try
    End Sub
End Class
End Namespace
