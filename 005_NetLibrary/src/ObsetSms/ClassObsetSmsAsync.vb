' Sends an SMS through an HTTP GET to a gateway whose base address comes from application
' settings. The gateway's reply is reported asynchronously. Send builds a signed query string and
' starts BeginGetResponse, passing the request and the caller's object in a two-element array.
' BatchGetSms unpacks that array, reads the reply body as GBK and raises sendOver with the text
' and the caller's object. ClassObsetSmsManager waits on this event to make the call synchronous.
Imports System.Net
Imports System.IO
Imports System.Web
Imports CommonDll
Namespace ObsetSms
<Serializable()>
Public Class ClassObsetSmsAsync
    Public Event sendOver(sender As Object, sendResult As String, sendObj As Object)

    ''' <summary>
    ''' Always returns Nothing. The reply arrives through sendOver on a pool thread. If the request
    ''' cannot be started, sendOver is raised at once with the exception message.
    ''' </summary>
    Public Function Send(userID As String, account As String, password As String, mobileList As String, content As String, o As Object) As String
        Try
            ' Ten digits of month, day, hour, minute and second. The value is sent as TimeStamp
            ' and also salted into the hash, so the signature changes every second.
            Dim dateStr = Now.ToString("MMddHHmmss")
            ' Hashes userID, password and timestamp concatenated in that order, using the system
            ' default encoding.
            Dim bp() As Byte = System.Security.Cryptography.MD5.Create.ComputeHash(System.Text.Encoding.Default.GetBytes(userID & password & dateStr))
            ' Gives 32 uppercase hex characters with the hyphens removed.
            Dim strMD5Password As String = System.BitConverter.ToString(bp).Replace("-", "")
            Dim strUrl As String = My.Settings.appObsetSmsAddr & "/SDK2/Sms_Send.asp?CorpID={0}&LoginName={1}&TimeStamp={2}&Passwd={3}&send_no={4}&msg={5}&LongSms=1"

            ' Message text is URL-encoded from its GB2312 bytes. mobileList is inserted unencoded.
            strUrl = String.Format(strUrl, userID, account, dateStr, strMD5Password, mobileList, HttpUtility.UrlEncode(content, System.Text.Encoding.GetEncoding("GB2312")))
            Try
                Dim request As HttpWebRequest = CType(HttpWebRequest.Create(strUrl), HttpWebRequest)
                With request
                    ' The array order is a contract: BatchGetSms reads index 0 as the request and
                    ' index 1 as the caller's object.
                    Dim ir As IAsyncResult = .BeginGetResponse(AddressOf BatchGetSms, {request, o})
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(ClassObsetSmsAsync) & "_send")
                RaiseEvent sendOver(Me, ex.Message, o)
            End Try

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(ClassObsetSmsAsync) & "_" & NameOf(Send) & "1")
        End Try
        Return Nothing
    End Function
    Private Sub BatchGetSms(ir As IAsyncResult)
        Try
            Dim request As HttpWebRequest = ir.AsyncState(0)
            Dim useObj As Object = ir.AsyncState(1)
            With request
                Using sr As StreamReader = New StreamReader(.EndGetResponse(ir).GetResponseStream(), System.Text.Encoding.GetEncoding("gbk"))

                    ' The body is decoded as GBK, re-encoded to bytes only to log them as hex, and
                    ' then decoded again for the event.
                    Dim recBytes() As Byte = sr.CurrentEncoding.GetBytes(sr.ReadToEnd())
                    ClassMyLog.WriteEntry($"EncodingName:{sr.CurrentEncoding.EncodingName},recBytes():{ System.BitConverter.ToString(recBytes)}")

                    RaiseEvent sendOver(Me, System.Text.Encoding.GetEncoding("gbk").GetString(recBytes), useObj)
                End Using
            End With
        Catch ex As Exception
            ' Exceptions here are only logged and sendOver is not raised, so a waiting
            ' ClassObsetSmsManager runs to its full timeout.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(BatchGetSms))
        End Try

    End Sub
End Class
End Namespace
