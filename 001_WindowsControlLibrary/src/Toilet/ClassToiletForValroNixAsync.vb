' Posts a ClassToiletVELVAVIK as JSON to the given server address and reports the outcome through
' the GetToken event rather than a return value. GetAccessToken stamps the object, serializes it,
' rewrites the text with BatchJson, writes the body synchronously and then starts the response
' asynchronously. PostPhotoResultAsync finishes on the completion thread and raises GetToken once,
' whether reading the response succeeds or throws.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Net
Imports System.Text
Imports CommonDll

Namespace Toilet
    Public Class ClassToiletForValroNixAsync
        Dim jsonHelper As New ClassJSONHelper
        Public Event GetToken(o As Object, tokenResult As ClassToiletResult, toiletName As String, devID As String, serverIP As String,
                              contentBody As String, requestStr As String, recStr As String, reqDate As Date)
        Private ReadOnly DefaultUserAgent As String = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; SV1; .NET CLR 1.1.4322; .NET CLR 2.0.50727)"
        Public Sub GetAccessToken(ByVal toiletName As String, devID As String, toilet As ClassToiletVELVAVIK, serverIP As String,
                                  reqDate As Date, ByRef content As String)
            Dim current As Date = Date.Now
            current = current.ToUniversalTime
            ' Ticks are 100 ns units from year 1, so subtracting the Unix epoch's tick count and
            ' dividing by 10^7 gives Unix seconds; the / yields a Double that is rounded back to
            ' Int64.
            Dim timestamp As Int64 = (current.Ticks - 621355968000000000) / 10000000
            toilet.time = timestamp
            toilet.id = devID
            toilet.name = toiletName
            '时间戳;
            Dim timestamp32 = CInt(timestamp)

            Dim ServerAddress As String = String.Format(serverIP)
            Dim tokenReqObj As String = jsonHelper.JsonSerializer(toilet, "")

            '替换extensionStr
            tokenReqObj = BatchJson(tokenReqObj)
            ' The body is handed back through the ByRef parameter before any network call, so the
            ' caller has it even if the request fails.
            content = tokenReqObj

            Dim request As HttpWebRequest = WebRequest.Create(ServerAddress)
            With request
                .Method = "post"
                .ContentType = "application/json"
                .UserAgent = DefaultUserAgent
                .Accept = "*/*"
                Dim byteArr() As Byte = UTF8Encoding.UTF8.GetBytes(tokenReqObj)
                ' ContentLength must be the UTF-8 byte count, not the string length, and must be
                ' set before GetRequestStream.
                .ContentLength = byteArr.Length

                Using stream As Stream = .GetRequestStream
                    stream.Write(byteArr, 0, byteArr.Length)
                End Using

                ' PostPhotoResultAsync reads this array back by index, so its order must not
                ' change.
                .BeginGetResponse(AddressOf PostPhotoResultAsync, {request, ServerAddress, toiletName, devID, serverIP, tokenReqObj, reqDate})
            End With
        End Sub

        ''' <summary>
        ''' Inlines each "extensionStr" string value into the surrounding JSON. Mid is 1-based while
        ''' IndexOf is 0-based, so the slice starts at the quote before the name and stops before
        ''' "}". For the slice "extensionStr":"abc", which has 20 characters, Mid from position 17
        ''' with length 3 keeps abc.
        ''' </summary>
        Public Function BatchJson(ByVal fs As String) As String
            Dim a As Integer = 0

            While True
                a = fs.IndexOf("extensionStr", a)
                If a = -1 Then
                    Exit While
                End If
                Dim b As Integer = fs.IndexOf("}", a)
                If b = -1 Then
                    Exit While
                End If
                Dim child As String = Mid(fs, a, b - a + 1)
                Dim parentStr As String = Mid(child, 5 * 3 + 2, child.Length - (5 * 3 + 2))
                fs = fs.Replace(child, parentStr)
                ' The replacement removed 17 characters, so the search resumes from b shifted back
                ' by that amount.
                a = b - 5 * 3 - 2

            End While
            ' Unescapes quotes left inside the inlined values, then drops an empty extension
            ' object and its comma.
            fs = fs.Replace("\""", """")
            fs = fs.Replace("""extension"":{},", "")
            Return fs
        End Function
        Private Sub PostPhotoResultAsync(ir As IAsyncResult)
            Dim request = CType(ir.AsyncState(0), HttpWebRequest)
            Dim ServerAddress = CStr(ir.AsyncState(1))
            Dim toiletName = CStr(ir.AsyncState(2))
            Dim devID = CStr(ir.AsyncState(3))
            Dim IP = CStr(ir.AsyncState(4))
            Dim contentBody = CStr(ir.AsyncState(5))
            Dim reqDate = CDate(ir.AsyncState(6))
            Try
                With request
                    ' EndGetResponse throws for failed requests, including HTTP error statuses, so
                    ' those reach the Catch branch.
                    Using reader = New StreamReader(.EndGetResponse(ir).GetResponseStream())
                        Dim serializerSettings As New JsonSerializerSettings
                        serializerSettings.NullValueHandling = NullValueHandling.Ignore
                        Dim recStr = reader.ReadToEnd
                        Dim Result As New ClassToiletResult()
                        ' Success only means a body was read. The event's requestStr slot receives
                        ' the server address, and recStr is "" on failure.
                        Result.success = True
                        RaiseEvent GetToken(Me, Result, toiletName, devID, IP, contentBody, ServerAddress, recStr, reqDate)
                    End Using
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, NameOf(ClassToiletForValroNixAsync))
                Dim Result As New ClassToiletResult()
                Result.success = False
                RaiseEvent GetToken(Me, Result, toiletName, devID, IP, contentBody, ServerAddress, "", reqDate)
            End Try

        End Sub

    End Class
End Namespace
