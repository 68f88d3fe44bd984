' Sends an SMS through an HTTP gateway whose base address comes from My.Settings.appObsetSmsAddr.
' ClassObsetSmsAsync builds a signed request URL, starts it asynchronously, and raises sendOver
' with the gateway's reply or an error message. ClassObsetSmsManager turns this into a blocking
' SendSms call: its sendOver handler stores the reply and sets an AutoResetEvent that SendSms
' waits on.
Imports System.Net
Imports System.Text
Imports System.Threading
Imports CommonDll
Imports System.Web
Imports System.IO

Namespace ObsetSms
<Serializable()> Public Class ClassObsetSmsManager
    Private WithEvents smsAsync As New ClassObsetSmsAsync
    Private sp As New AutoResetEvent(False)
    Private result As String = ""

    ''' <summary>
    ''' result and sp are instance fields, so calls on one instance have to run one at a time.
    ''' Returns the reply text, an exception message, or '' after a timeout.
    ''' </summary>
    Public Function SendSms(userID As String, account As String, password As String, mobileList As String, content As String, o As Object) As String

        result = ""
        sp.Reset()
        smsAsync.Send(userID, account, password, mobileList, content, o)
        ' Waits at most 180000 ms (3 minutes). The wait's outcome is not checked, so on timeout
        ' an empty result is returned.
        sp.WaitOne(180000)
        Return result
    End Function

    Private Sub smsAsync_sendOver(sender As Object, sendResult As String, sendObj As Object) Handles smsAsync.sendOver
        result = sendResult
        sp.Set()
    End Sub
End Class
<Serializable()> Public Class ClassObsetSmsAsync
    Public Event sendOver(sender As Object, sendResult As String, sendObj As Object)

    Public Function Send(userID As String, account As String, password As String, mobileList As String, content As String, o As Object) As String
        Try
            Dim today As String = Now.ToString("MMddHHmmss")
            ' The password is sent as the uppercase hex MD5 of userID, password and the 10-digit
            ' timestamp joined together, encoded with the system default code page.
            Dim strMD5Pwd As String = BitConverter.ToString(System.Security.Cryptography.MD5.Create.ComputeHash(System.Text.Encoding.Default.GetBytes(userID & password & today))).Replace("-", "")
            ' Only msg is URL-encoded, using GB2312; the other values, including mobileList, are
            ' inserted as given.
            Dim postUri As String = String.Format(My.Settings.appObsetSmsAddr & "/SDK2/Sms_Send.asp?CorpID={0}&LoginName={1}&TimeStamp={2}&Passwd={3}&send_no={4}&msg={5}&LongSms=1", userID, account, today, strMD5Pwd, mobileList, HttpUtility.UrlEncode(content, System.Text.Encoding.GetEncoding("GB2312")))
            Try
                Dim request1 As HttpWebRequest = HttpWebRequest.Create(postUri)
                ' Returns at once. The request and o reach BatchGetSms as a two-element state
                ' array.
                request1.BeginGetResponse(AddressOf BatchGetSms, {request1, o})

            Catch ex As System.Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassObsetSmsAsync_send")
                RaiseEvent sendOver(Me, ex.Message, o)
            End Try
        Catch ex As System.Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassObsetSmsAsync_Send1")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs on a callback thread. If anything here throws, sendOver is never raised, so a waiting
    ''' SendSms returns '' only after its timeout.
    ''' </summary>
    Private Sub BatchGetSms(ir As IAsyncResult)
        Try
            Dim OriginaRequest As HttpWebRequest = DirectCast(ir.AsyncState(0), HttpWebRequest)
            Dim o As Object = ir.AsyncState(1)
            Dim request As HttpWebRequest = OriginaRequest
            Using work = New StreamReader(request.GetResponse.GetResponseStream, System.Text.Encoding.GetEncoding("gbk"))
                Dim RecBytes As Byte() = work.CurrentEncoding.GetBytes(work.ReadToEnd())
                ClassMyLog.WriteEntry(String.Format("EncodingName:{0},recBytes():{1}", work.CurrentEncoding.EncodingName, BitConverter.ToString(RecBytes)))
                RaiseEvent sendOver(Me, System.Text.Encoding.GetEncoding("gbk").GetString(RecBytes), o)
            End Using
            request = Nothing
        Catch ex As System.Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchGetSms")
        End Try
    End Sub

End Class
End Namespace
