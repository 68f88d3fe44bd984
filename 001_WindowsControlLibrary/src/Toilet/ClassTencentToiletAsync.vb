' Sends HMAC-signed HTTP POST requests to a toilet status service and hands each reply to
' listeners through events. GetReset posts a reset with an empty body, while GetAccessToken
' serializes a ClassToilet, reshapes the JSON with BatchJson and posts it as a status report. Both
' put a Unix-seconds timestamp, reused as the nonce, into the query. They sign the path and query
' (plus the body for reports) with the device secret and append the Base64 signature as the last
' parameter. Each reply is read in a callback that unpacks an eight-element state array by
' position and raises GetResetEvent or GetToken, failures included.
Imports System.Net
Imports System.Net.Security
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates

Imports Newtonsoft.Json

Imports ClosedXML.Excel
Imports System.Text
Imports System.Web

Imports CommonDll
Imports CommonDll.ClassFunctions


Namespace Toilet
    Public Class ClassTencentToiletAsync
        Dim jsonHelper As New CommonDll.ClassJSONHelper

        ''' <summary>
        ''' Raised from the reset callback: requestOk is False after any exception, and recStr is
        ''' then empty; requestStr carries the full signed URL and queryConent the text that was
        ''' signed.
        ''' </summary>
        Public Event GetResetEvent(o As Object, requestOk As Boolean, tioletID As String, devID As String, serverIP As String, requestStr As String, recStr As String, devSecret As String, queryConent As String)

        ''' <summary>
        ''' Raised for each status report; contentBody carries the JSON sent, requestStr the full
        ''' signed URL, queryConent the signed text of path, query and JSON, and recStr is empty
        ''' when the request failed.
        ''' </summary>
        Public Event GetToken(o As Object, tokenResult As ClassToiletResult, tioletID As String, devID As String, serverIP As String, contentBody As String,
                             requestStr As String, recStr As String, devSecret As String, queryConent As String)

        Private ReadOnly DefaultUserAgent As String = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; SV1; .NET CLR 1.1.4322; .NET CLR 2.0.50727)"

        ''' <summary>
        ''' Has the shape of a certificate validation callback and accepts a server certificate only
        ''' when no SSL policy error was reported.
        ''' </summary>
        Public Function CheckValidationResult(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal errors As SslPolicyErrors) As Boolean
            Return errors = SslPolicyErrors.None
        End Function

        ''' <summary>
        ''' Writing through the CryptoStream feeds the UTF-8 content into the HMAC keyed by the
        ''' UTF-8 secret, and FlushFinalBlock completes it so Hash is filled. The 20-byte digest
        ''' comes back as 28 Base64 characters.
        ''' </summary>
        Public Function hmacSha1Encrypt(ByVal secret As String, ByVal content As String) As String
            Dim keyByte() As Byte = Encoding.UTF8.GetBytes(secret)
            Dim contentByte() As Byte = Encoding.UTF8.GetBytes(content)
            Dim hmacSha As New System.Security.Cryptography.HMACSHA1(keyByte)

            Using memStream As New MemoryStream()
                Using cryptoStm As New CryptoStream(memStream, hmacSha, CryptoStreamMode.Write)
                    cryptoStm.Write(contentByte, 0, contentByte.Length)
                    cryptoStm.FlushFinalBlock()
                    Return Convert.ToBase64String(hmacSha.Hash, Base64FormattingOptions.None)
                End Using
            End Using
        End Function

        Public Function hmacSha1Decrypt(ByVal secret As String, ByVal content() As Byte) As String
            Dim keyByte() As Byte = Encoding.UTF8.GetBytes(secret)
            Dim hmacSha As New System.Security.Cryptography.HMACSHA1(keyByte)

            Using memStream As New MemoryStream()
                Using cryptoStm As New CryptoStream(memStream, hmacSha, CryptoStreamMode.Read)
                    Return Encoding.UTF8.GetString(memStream.ToArray())
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Builds and signs a reset request, writes an empty body and starts the response
        ''' asynchronously, returning before the reply arrives; any exception while building or
        ''' sending is logged, not thrown.
        ''' </summary>
        Public Sub GetReset(tioletID As String, devID As String, devSecret As String, serverIP As String)
            Try
                Dim mode As Integer = 2


                Dim tNow As Date = Now
                tNow = tNow.ToUniversalTime
                ' Seconds since 1970-01-01 UTC: 621355968000000000 is the tick count of that
                ' instant and one second is 10,000,000 ticks. The division is floating point and
                ' the Long assignment rounds, so 1.6 s past a whole second yields the next second.
                Dim timestamp As Long = (tNow.Ticks - 621355968000000000) / 10000000

                ' The nonce equals the timestamp, so two requests in the same second carry the
                ' same nonce.
                Dim nonce As Integer = timestamp


                Dim url As String

                ' The query order written here is exactly what gets signed, so reordering
                ' parameters changes the signature; argument 1 fills id and argument 2 fills
                ' devid.
                url = String.Format("/toilet/status/reset?id={1}&devid={2}&mode={0}&nonce={3}&timestamp={4}",
                                    mode, HttpUtility.UrlEncode(tioletID), HttpUtility.UrlEncode(devID), HttpUtility.UrlEncode(nonce), HttpUtility.UrlEncode(timestamp))


                Dim serviceUrl As String = String.Format(serverIP + url)

                ' Only the path and query are signed, without the server prefix and without the
                ' sign parameter itself.
                Dim contentBody As String = url
                Dim sign As String = hmacSha1Encrypt(devSecret, contentBody)

                ' Base64 can contain +, / and =, hence the URL encoding; sign goes last so
                ' everything after the server prefix and before it is exactly the signed text.
                serviceUrl = String.Format("{0}&sign={1}", serviceUrl, HttpUtility.UrlEncode(sign))


                Dim req As HttpWebRequest = WebRequest.Create(serviceUrl)
                With req
                    .Method = "post"
                    .ContentType = "multipart/form-data"
                    .UserAgent = DefaultUserAgent
                    .Accept = "*/*"

                    ' A reset carries no body, so the request goes out with ContentLength 0.
                    Dim outBuf As Byte() = New Byte() {}
                    Dim sLength As Integer = outBuf.Length
                    .ContentLength = sLength
                    Using reqStream As Stream = .GetRequestStream
                        reqStream.Write(outBuf, 0, sLength)
                    End Using

                    ' PostResetResultAsync reads this array by index, so positions 0 to 7 must
                    ' keep this order; index 5 is the empty body and index 7 the signed text.
                    .BeginGetResponse(AddressOf PostResetResultAsync, New Object() {req, serviceUrl, tioletID, devID, serverIP, outBuf, devSecret, contentBody})
                End With

            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetReset")
            End Try
        End Sub
        ''' <summary>
        ''' Ends the reset request and raises GetResetEvent with the raw reply text, which is not
        ''' parsed here.
        ''' </summary>
        Private Sub PostResetResultAsync(ByVal ir As IAsyncResult)

            Dim req As HttpWebRequest = CType(ir.AsyncState(0), HttpWebRequest)
            Dim requestStr As String = CType(ir.AsyncState(1), String)
            Dim tioletID As String = CType(ir.AsyncState(2), String)
            Dim devID As String = CType(ir.AsyncState(3), String)
            Dim serverIP As String = CType(ir.AsyncState(4), String)
            Dim outBuf As Byte() = CType(ir.AsyncState(5), Byte())
            Dim devSecret As String = CType(ir.AsyncState(6), String)
            Dim queryConent As String = CType(ir.AsyncState(7), String)

            Try
                With req
                    ' EndGetResponse throws a WebException for failed connections and non-success
                    ' HTTP statuses, which lands in the Catch below.
                    Using reader As System.IO.StreamReader = New IO.StreamReader(.EndGetResponse(ir).GetResponseStream)

                        Dim settings As New JsonSerializerSettings() With {.NullValueHandling = NullValueHandling.Ignore}

                        Dim recStr As String = reader.ReadToEnd
                        RaiseEvent GetResetEvent(Me, True, tioletID, devID, serverIP, requestStr, recStr, devSecret, queryConent)
                    End Using
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "PostResetResultAsync")
                ' A failure still reaches listeners, with requestOk False and an empty reply.
                RaiseEvent GetResetEvent(Me, False, tioletID, devID, serverIP, requestStr, "", devSecret, queryConent)
            End Try


        End Sub


        ''' <summary>
        ''' Stamps the toilet with the current time, turns it into the report body, signs path,
        ''' query and body together and posts asynchronously. With no Try here, exceptions before
        ''' BeginGetResponse reach the caller.
        ''' </summary>
        Public Sub GetAccessToken(tioletID As String, devID As String, devSecret As String, toilet As ClassToilet, serverIP As String)

            Dim mode As Integer = 2


            Dim tNow As Date = Now
            tNow = tNow.ToUniversalTime
            Dim timestamp As Long = (tNow.Ticks - 621355968000000000) / 10000000

            ' Set before serializing so the time in the body equals the timestamp in the query and
            ' in the signature.
            toilet.time = timestamp


            Dim nonce As Integer = timestamp


            Dim url As String

            url = String.Format("/toilet/status/report?devid={2}&id={1}&mode={0}&nonce={3}&timestamp={4}",
                                mode, HttpUtility.UrlEncode(tioletID), HttpUtility.UrlEncode(devID), HttpUtility.UrlEncode(nonce), HttpUtility.UrlEncode(timestamp))

            Dim serviceUrl As String = String.Format(serverIP + url)

            Dim jsonStr As String = jsonHelper.JsonSerializer(toilet, "")
            jsonStr = BatchJson(jsonStr)
            ' After BatchJson an extension can still sit in quotes, as in
            ' "extension":"{"pit_1":"2"}"; dropping the quote beside each brace makes it a nested
            ' object.
            jsonStr = jsonStr.Replace("""{", "{").Replace("}""", "}")

            ' The signed text is path, query and JSON joined, and the body bytes below are that
            ' same JSON, so any change to jsonStr after this line breaks the signature check.
            Dim contentBody As String = url + jsonStr
            Dim sign As String = hmacSha1Encrypt(devSecret, contentBody)

            serviceUrl = String.Format("{0}&sign={1}", serviceUrl, HttpUtility.UrlEncode(sign))


            Dim req As HttpWebRequest = WebRequest.Create(serviceUrl)
            With req
                .Method = "post"
                .ContentType = "multipart/form-data"
                .UserAgent = DefaultUserAgent
                .Accept = "*/*"

                Dim outBuf As Byte() = System.Text.Encoding.UTF8.GetBytes(jsonStr)
                Dim sLength As Integer = outBuf.Length
                .ContentLength = sLength
                Using reqStream As Stream = .GetRequestStream
                    reqStream.Write(outBuf, 0, sLength)
                End Using

                ' Index 5 here is the JSON text and index 7 the signed text; PostPhotoResultAsync
                ' passes them on as contentBody and queryConent.
                .BeginGetResponse(AddressOf PostPhotoResultAsync, New Object() {req, serviceUrl, tioletID, devID, serverIP, jsonStr, devSecret, contentBody})
            End With

        End Sub

        ''' <summary>
        ''' Rewrites serialized JSON by string search. Example: "extensionStr":"abc"} becomes abc}.
        ''' Then each "hs" entry is removed with one comma beside it, escaping is undone, and an empty
        ''' extension followed by a comma is dropped.
        ''' </summary>
        Public Function BatchJson(fs As String) As String
            Dim findStr As String

            Dim matchIdx As Integer = 0
            Dim idx As Integer = 0
            While idx <> -1
                idx = fs.IndexOf("extensionStr", matchIdx)

                If idx <> -1 Then

                    Dim idx1 As Integer = fs.IndexOf("}", idx)
                    If idx1 <> -1 Then
                        ' IndexOf is 0-based but Mid is 1-based, so starting Mid at idx takes in
                        ' the quote just before extensionStr, and the span ends one character
                        ' before the brace.
                        findStr = Mid(fs, idx, idx1 - idx + 1)


                        ' Quote, key, quote, colon and quote take 16 characters, so position 17 is
                        ' the first value character, and Length - 17 also leaves out the closing
                        ' quote.
                        Dim newStr As String = Mid(findStr, 17, findStr.Length - 17)

                        ' Replace changes every equal occurrence at once, not only the one found.
                        fs = fs.Replace(findStr, newStr)

                        ' Each cut shortens the text by 17 characters, so the brace moves back by
                        ' 17; in the summary's example it sits at 20 before and at 3 after, where
                        ' the next search starts.
                        matchIdx = idx1 - 17

                    Else
                        Exit While
                    End If
                End If
            End While

            idx = 0
            ' Each pass resumes at idx, which after a cut is where the removed text began.
            While idx <> -1
                ' Matches the hs key as the serializer escapes it inside extension, not "hs" within
                ' other keys or values.
                idx = fs.IndexOf("""hs\"":", idx)

                If idx <> -1 Then

                    ' Steps back onto the backslash before the key so it is removed with the
                    ' entry.
                    idx = idx - 1
                    Dim idx1 As Integer = fs.IndexOf(",", idx)
                    ' The last entry ends at the extension's brace, so the comma before it goes
                    ' instead, if there is one.
                    If fs.IndexOf("}", idx) < idx1 Then
                        ' Example: in \"a\":\"1\",\"hs\":\"2\"} with a comma somewhere after it,
                        ' idx1 becomes the quote before the brace and idx the comma, so
                        ' ,\"hs\":\"2\" is cut and \"a\":\"1\"} remains.
                        idx1 = fs.IndexOf("}", idx) - 1
                        If fs(idx - 1) = ","c Then idx -= 1
                    End If
                    If idx1 <> -1 Then
                        ' Spans from the backslash before the key through the next comma, so the
                        ' pair and one separator go together. An hs entry with no later comma stays.
                        findStr = Mid(fs, idx + 1, idx1 - idx + 1)


                        Dim newStr As String = ""

                        ' Cuts this place only, as an equal text elsewhere may sit beside other commas.
                        fs = Left(fs, idx) + newStr + Mid(fs, idx + findStr.Length + 1)

                    Else
                        Exit While
                    End If
                End If
            End While
            ' Quote escapes are undone first, then every remaining backslash is deleted wherever
            ' it stands.
            fs = fs.Replace("\""", """")
            fs = fs.Replace("\", "")
            ' Matches only an extension already written as an empty object and followed by a
            ' comma; the text "{}" from InitExtension still has its quotes here, which
            ' GetAccessToken removes only after this returns.
            fs = fs.Replace("""extension"":{},", "")
            Return fs
        End Function

        ''' <summary>
        ''' Ends the report request, parses the reply into a ClassToiletResult and raises GetToken
        ''' on every path: parsed reply, unusable body or exception.
        ''' </summary>
        Private Sub PostPhotoResultAsync(ByVal ir As IAsyncResult)

            Dim req As HttpWebRequest = CType(ir.AsyncState(0), HttpWebRequest)
            Dim requestStr As String = CType(ir.AsyncState(1), String)
            Dim tioletID As String = CType(ir.AsyncState(2), String)
            Dim devID As String = CType(ir.AsyncState(3), String)
            Dim serverIP As String = CType(ir.AsyncState(4), String)
            Dim contentBody As String = CType(ir.AsyncState(5), String)
            Dim devSecret As String = CType(ir.AsyncState(6), String)
            Dim queryConent As String = CType(ir.AsyncState(7), String)

            Try

                With req
                    Using reader As System.IO.StreamReader = New IO.StreamReader(.EndGetResponse(ir).GetResponseStream)

                        Dim settings As New JsonSerializerSettings() With {.NullValueHandling = NullValueHandling.Ignore}

                        Dim recStr As String = reader.ReadToEnd
                        ' With NullValueHandling.Ignore a null in the reply keeps the default, so
                        ' "data":null leaves the new ClassToiletResultData with zero counts.
                        Dim result As ClassToiletResult = JsonConvert.DeserializeObject(Of ClassToiletResult)(recStr, settings)

                        ' A body of null or empty text deserializes to Nothing, and then the event
                        ' is raised with success False.
                        If result IsNot Nothing Then
                            ' success marks a reply that arrived and parsed; it is set True
                            ' whatever code and msg the server sent.
                            result.success = True
                            RaiseEvent GetToken(Me, result, tioletID, devID, serverIP, contentBody, requestStr, recStr, devSecret, queryConent)
                        Else
                            Dim emptyResult As New ClassToiletResult
                            emptyResult.success = False
                            RaiseEvent GetToken(Me, emptyResult, tioletID, devID, serverIP, contentBody, requestStr, recStr, devSecret, queryConent)
                        End If
                    End Using
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTencentTioletGetTokenAsync")

                Dim result As New ClassToiletResult
                result.success = False

                ' Failures reach listeners as a result with success False and an empty reply.
                RaiseEvent GetToken(Me, result, tioletID, devID, serverIP, contentBody, requestStr, "", devSecret, queryConent)
            End Try


        End Sub


    End Class
End Namespace
