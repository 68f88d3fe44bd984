' Converts objects to and from JSON text in several wire forms: DataContractJsonSerializer output
' that may be compressed with ZipNs and URL-encoded, Newtonsoft.Json output with DateTime values
' written as "yyyy-MM-dd HH:mm:ss", and that same output packed with ZipNoHeadToBase64 or with
' GZip plus Base64. Each writer has a reader that undoes its steps in reverse order: URL-decode,
' decompress, rewrite date literals, then parse. A payload must therefore be read by the
' counterpart of the method that wrote it. The DataContract-based methods catch exceptions and
' return String.Empty or Nothing, logging through ClassMyLog in some cases and staying silent in
' others. Several Js methods exist as an instance method and as a Shared method with the same
' body.
Imports Newtonsoft.Json
Imports System.Runtime.Serialization.Json
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Web

''' <summary>
''' The class has no fields, and every member works only on its arguments, so one instance can serve
''' any number of callers.
''' </summary>
Public Class ClassJSONHelper


    ''' <summary>
    ''' Serializes one object and wraps it in [ ] so the text is a one-element JSON array. It then
    ''' compresses the text with ZipNs and URL-encodes the result, or logs and returns String.Empty
    ''' on failure. Because the payload is an array, reading it back with JsonDeserializerUzip needs
    ''' a collection type as T.
    ''' </summary>
    Public Function JsonSerializerZip(Of T)(ByVal t1 As T) As String
        Try
            Dim ser As DataContractJsonSerializer = New DataContractJsonSerializer(GetType(T))
            Using msObj As New MemoryStream()
                ser.WriteObject(msObj, t1)
                Dim sbJson As System.Text.StringBuilder = New System.Text.StringBuilder()
                sbJson.Append("[" + System.Text.Encoding.UTF8.GetString(msObj.ToArray()) + "]")
                Dim zipped As String = ZipNs(sbJson.ToString(), Base64FormattingOptions.None)
                ' UrlEncode escapes characters such as '+', '/' and '=' so the text survives in a
                ' query string or form field.
                Return HttpUtility.UrlEncode(zipped)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "JsonSerializerZip")
        End Try
        Return String.Empty
    End Function
    Public Function urlEncode(ByVal str As String) As String
        Return HttpUtility.UrlEncode(str)
    End Function
    Public Function urlDeCode(ByVal str As String) As String
        Return HttpUtility.UrlDecode(str)
    End Function
    ''' <summary>
    ''' Reverses JsonSerializerZip by URL-decoding, applying UnZipNs, and parsing the result as T.
    ''' UnZipNs fills inputIsZip, but this method never reads it. On failure it logs and returns
    ''' Nothing, the default of T.
    ''' </summary>
    Public Function JsonDeserializerUzip(Of T)(ByVal jsonStr As String) As T
        Dim inputIsZip As Boolean
        Try
            jsonStr = HttpUtility.UrlDecode(jsonStr)
            jsonStr = UnZipNs(jsonStr, inputIsZip)
            Dim deseralizer As DataContractJsonSerializer = New DataContractJsonSerializer(GetType(T))
            Using ms As New MemoryStream(Text.Encoding.UTF8.GetBytes(jsonStr))
                Return CType(deseralizer.ReadObject(ms), T)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "JsonDeserializerUzip")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a JSON array by serializing each element on its own and joining the pieces with
    ''' commas. The index test leaves out the comma after the last element. An empty list gives
    ''' "[]", which UrlEncode turns into "%5b%5d". A Nothing list throws in For Each, and that
    ''' error, like any other, returns String.Empty with no log entry.
    ''' </summary>
    Public Function JsonSerializerListNoZip(Of T)(ByVal t1 As List(Of T)) As String
        Try
            Dim sbJson As System.Text.StringBuilder = New System.Text.StringBuilder()
            sbJson.Append("[")
            ' One serializer for T is reused for every element, and each element gets a fresh
            ' stream so its bytes are not mixed with the previous element's.
            Dim ser As DataContractJsonSerializer = New DataContractJsonSerializer(GetType(T))
            Dim i As Integer = 0
            For Each t2 In t1
                Using msObj As New MemoryStream()
                    ser.WriteObject(msObj, t2)
                    sbJson.Append(System.Text.Encoding.UTF8.GetString(msObj.ToArray()))
                End Using
                If i <> t1.Count - 1 Then
                    sbJson.Append(",")
                End If
                i += 1
            Next
            sbJson.Append("]")
            Dim str As String = sbJson.ToString()
            Return HttpUtility.UrlEncode(str)
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Builds the same array as JsonSerializerListNoZip, then compresses it with ZipNs before
    ''' URL-encoding. Errors are swallowed and give String.Empty.
    ''' </summary>
    Public Function JsonSerializerList(Of T)(ByVal t1 As List(Of T)) As String
        Try
            Dim sbJson As System.Text.StringBuilder = New System.Text.StringBuilder()
            sbJson.Append("[")
            Dim ser As DataContractJsonSerializer = New DataContractJsonSerializer(GetType(T))
            Dim i As Integer = 0
            For Each t2 In t1
                Using msObj As New MemoryStream()
                    ser.WriteObject(msObj, t2)
                    sbJson.Append(System.Text.Encoding.UTF8.GetString(msObj.ToArray()))
                End Using
                If i <> t1.Count - 1 Then
                    sbJson.Append(",")
                End If
                i += 1
            Next
            sbJson.Append("]")
            Dim str As String = sbJson.ToString()
            Dim zipped As String = ZipNs(str, Base64FormattingOptions.None)
            Return HttpUtility.UrlEncode(zipped)
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function


    ''' <summary>
    ''' Returns plain DataContract JSON with no compression or encoding. On failure, the stack trace
    ''' and src are appended to the log message so the caller can be identified.
    ''' </summary>
    Public Function JsonSerializer(Of T)(ByVal t1 As T, Optional src As String = "") As String
        Try
            Dim ser As DataContractJsonSerializer = New DataContractJsonSerializer(GetType(T))
            Using msObj As New MemoryStream()
                ser.WriteObject(msObj, t1)
                Return System.Text.Encoding.UTF8.GetString(msObj.ToArray())
            End Using
        Catch ex1 As Exception
            ClassMyLog.WriteException(ex1, System.Diagnostics.TraceEventType.Critical, "JsonSerializer" + ex1.StackTrace + src)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns the ZipNs output directly, with no [ ] wrapper and no URL encoding;
    ''' JsonDeserializerUzipNoUrl reads it back. Failures return String.Empty without logging.
    ''' </summary>
    Public Function JsonSerializerZipNoUrl(Of T)(ByVal t1 As T) As String
        Try
            Dim ser As DataContractJsonSerializer = New DataContractJsonSerializer(GetType(T))
            Using msObj As New MemoryStream()
                ser.WriteObject(msObj, t1)
                Dim str As String = System.Text.Encoding.UTF8.GetString(msObj.ToArray())
                Return ZipNs(str, Base64FormattingOptions.None)
            End Using
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' The body never reads t1; the argument only lets the compiler infer T at the call site. Any
    ''' failure silently returns Nothing.
    ''' </summary>
    Public Function JsonDeserializerUzipNoUrl(Of T)(ByVal jsonStr As String, ByVal t1 As T) As T
        Dim inputIsZip As Boolean
        Try

            jsonStr = UnZipNs(jsonStr, inputIsZip)
            Dim deseralizer As DataContractJsonSerializer = New DataContractJsonSerializer(GetType(T))
            Using ms As New MemoryStream(Text.Encoding.UTF8.GetBytes(jsonStr))
                Return CType(deseralizer.ReadObject(ms), T)
            End Using
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Works as a MatchEvaluator whose group 1 holds milliseconds since the Unix epoch. For
    ''' example, "1000" gives 00:00:01 UTC, which is then shown in the machine's time zone.
    ''' Long.Parse throws if the group is empty or not numeric.
    ''' </summary>
    Public Function ConvertJsonDateToDateString(ByVal m As Match) As String
        Dim startDate As Date = New DateTime(1970, 1, 1)
        startDate = startDate.AddMilliseconds(Long.Parse(m.Groups(1).Value))
        ' The DateTime built from the constructor has Unspecified kind, and ToLocalTime treats
        ' that kind as UTC, so the epoch offset is read as UTC before the shift to local time.
        startDate = startDate.ToLocalTime()
        Return startDate.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    ''' <summary>
    ''' Before parsing, every substring shaped like a date-time is rewritten into the
    ''' /Date(ms+0800)/ form that DataContractJsonSerializer uses for DateTime. The shape is a year
    ''' starting with 1 or 2, month 01-12, day 01-31, '-' or '/' separators, and 'T' or a space
    ''' before HH:mm:ss. The regex scans the whole text, so matching text inside any string value is
    ''' rewritten as well. The body never reads t1, and errors return Nothing silently.
    ''' </summary>
    Public Function JsonDeserializer(Of T)(ByVal jsonStr As String, ByVal t1 As T) As T
        Try
            Dim patternDate As String = "((?:2|1)\d{3}(?:-|\/)(?:(?:0[1-9])|(?:1[0-2]))(?:-|\/)(?:(?:0[1-9])|(?:[1-2][0-9])|(?:3[0-1]))(?:T|\s)(?:(?:[0-1][0-9])|(?:2[0-3])):(?:[0-5][0-9]):(?:[0-5][0-9]))"
            Dim reg As New Regex(patternDate)
            Dim m As New MatchEvaluator(AddressOf ConvertDateStringToJsonDate)
            jsonStr = reg.Replace(jsonStr, m)

            Dim deseralizer As DataContractJsonSerializer = New DataContractJsonSerializer(GetType(T))
            Using ms As New MemoryStream(Text.Encoding.UTF8.GetBytes(jsonStr))
                Return CType(deseralizer.ReadObject(ms), T)
            End Using
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Parses the match using the current culture, converts it from local time to UTC, and counts
    ''' milliseconds from 1970-01-01. On a machine set to UTC, 1970-01-01 00:00:01 gives 1000 and
    ''' "/Date(1000+0800)/". If parsing fails, it logs and returns "", which deletes the matched
    ''' text.
    ''' </summary>
    Private Shared Function ConvertDateStringToJsonDate(ByVal m As Match) As String
        Try
            Dim result As String = String.Empty
            Dim dt As DateTime = DateTime.Parse(m.Groups(0).Value)
            dt = dt.ToUniversalTime()
            Dim ts As TimeSpan = dt - DateTime.Parse("1970-01-01")
            result = String.Format("/Date({0}+0800)/", ts.TotalMilliseconds)
            Return result
        Catch ex As Exception
            ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ConvertDateStringToJsonDate")
        End Try
        Return ""

    End Function
#Region "JS 序列化"
    ''' <summary>
    ''' object 2 json js date type
    ''' </summary>
    Public Function JsSerialize(Of t)(d As t) As String
        ' IsoDateTimeConverter writes DateTime values as "yyyy-MM-dd HH:mm:ss" strings. The regex
        ' then replaces any remaining escaped \/Date(n)\/ text with the local time from
        ' DateTime.ToString(), whose layout depends on the current culture. The pattern matches
        ' only digits, so a negative value or one with an offset is left as it is.
        Dim timeConverter = New Newtonsoft.Json.Converters.IsoDateTimeConverter()
        timeConverter.DateTimeFormat = "yyyy-MM-dd HH:mm:ss"
        Dim jsonStr = JsonConvert.SerializeObject(d, timeConverter)
        jsonStr = Regex.Replace(jsonStr, "\\/Date\((\d+)\)\\/", Function(match As Match)
                                                                    Dim dt As New DateTime(1970, 1, 1, 0, 0, 0)
                                                                    dt = dt.AddMilliseconds(Long.Parse(match.Groups(1).Value))
                                                                    dt = dt.ToLocalTime()
                                                                    Return dt.ToString()
                                                                End Function)
        Return jsonStr
    End Function

    ''' <summary>
    ''' object 2 json js date type
    ''' </summary>
    Public Shared Function JsSerializeShared(Of t)(d As t) As String
        Dim timeConverter = New Newtonsoft.Json.Converters.IsoDateTimeConverter()
        timeConverter.DateTimeFormat = "yyyy-MM-dd HH:mm:ss"
        Dim jsonStr = JsonConvert.SerializeObject(d, timeConverter)
        jsonStr = Regex.Replace(jsonStr, "\\/Date\((\d+)\)\\/", Function(match As Match)
                                                                    Dim dt As New DateTime(1970, 1, 1, 0, 0, 0)
                                                                    dt = dt.AddMilliseconds(Long.Parse(match.Groups(1).Value))
                                                                    dt = dt.ToLocalTime()
                                                                    Return dt.ToString()
                                                                End Function)
        Return jsonStr
    End Function


    ''' <summary>
    ''' 格式化json串的日期格式，使其符合js json date,,实际是转时区
    ''' </summary>
    Public Function FormatJsonDate(json As String) As String
        ' Rewrites only the escaped \/Date(n)\/ literals, turning epoch milliseconds from UTC into
        ' culture-formatted local time. The surrounding quotes and all other text stay as they
        ' are.
        json = Regex.Replace(json, "\\/Date\((\d+)\)\\/", Function(match As Match)
                                                              Dim dt As New DateTime(1970, 1, 1, 0, 0, 0)
                                                              dt = dt.AddMilliseconds(Long.Parse(match.Groups(1).Value))
                                                              dt = dt.ToLocalTime()
                                                              Return dt.ToString()
                                                          End Function)
        Return json
    End Function

    ''' <summary>
    ''' Acts as the MatchEvaluator for the JsDeserialize methods and turns the captured milliseconds
    ''' into local "yyyy-MM-dd HH:mm:ss" text. A number too large for Long makes CLng throw; the
    ''' error is logged and the literal becomes an empty string value.
    ''' </summary>
    Private Shared Function ConvertDateStringToJsonDateJS(ByVal m As Match) As String
        Try
            Dim dt As Date = GetDateFromUtcMs(CLng(m.Groups(1).Value))
            dt = dt.ToLocalTime
            Return dt.ToString("yyyy-MM-dd HH:mm:ss")
        Catch ex01 As Exception
            ClassMyLog.WriteException(ex01, System.Diagnostics.TraceEventType.Critical, "ConvertDateStringToJsonDateJS")
        End Try
        Return ""
    End Function


    ''' <summary>
    ''' URL-decodes the input, rewrites each \/Date(n)\/ literal to local "yyyy-MM-dd HH:mm:ss"
    ''' text, then hands the JSON to Newtonsoft.Json. Errors from parsing reach the caller, because
    ''' this method has no Try block.
    ''' </summary>
    Public Shared Function JsDeserializeShared(Of t)(jsStr As String) As t
        jsStr = HttpUtility.UrlDecode(jsStr)
        Dim patternJS_Date As String = "\\/Date\((\d+)\)\\/"
        Dim reg As New Regex(patternJS_Date)
        Dim m As New MatchEvaluator(AddressOf ConvertDateStringToJsonDateJS)
        jsStr = reg.Replace(jsStr, m)
        Return JsonConvert.DeserializeObject(Of t)(jsStr)
    End Function


    ''' <summary>
    ''' Instance form of JsDeserializeShared with the same steps and the same error behavior.
    ''' </summary>
    Public Function JsDeserialize(Of t)(jsStr As String) As t
        jsStr = HttpUtility.UrlDecode(jsStr)
        Dim patternJS_Date As String = "\\/Date\((\d+)\)\\/"
        Dim reg As New Regex(patternJS_Date)
        Dim m As New MatchEvaluator(AddressOf ConvertDateStringToJsonDateJS)
        jsStr = reg.Replace(jsStr, m)
        Return JsonConvert.DeserializeObject(Of t)(jsStr)
    End Function

#End Region


#Region "JS 先序列化再压缩，最后输出base64"

    ''' <summary>
    ''' object 2 json js date type
    ''' </summary>
    Public Function JsSerializeZip(Of t)(d As t) As String
        ' Produces the same JSON as JsSerialize, then packs it with ZipNoHeadToBase64.
        ' JsDeserializeZip or JsDeserializeZipShare reads it back.
        Dim timeConverter = New Newtonsoft.Json.Converters.IsoDateTimeConverter()
        timeConverter.DateTimeFormat = "yyyy-MM-dd HH:mm:ss"
        Dim jsonStr = JsonConvert.SerializeObject(d, timeConverter)
        jsonStr = Regex.Replace(jsonStr, "\\/Date\((\d+)\)\\/", Function(match As Match)
                                                                    Dim dt As New DateTime(1970, 1, 1)
                                                                    dt = dt.AddMilliseconds(Long.Parse(match.Groups(1).Value))
                                                                    dt = dt.ToLocalTime()
                                                                    Return dt.ToString()
                                                                End Function)

        Return ZipNoHeadToBase64(jsonStr, Base64FormattingOptions.None)
    End Function

    ''' <summary>
    ''' A value comes back only when UnZipNoHeadFromBase64 leaves inputIsZip False; otherwise the
    ''' result is Nothing. When T is String, the unpacked text is returned without JSON parsing.
    ''' Going through Object is what allows a String to be converted to the type parameter.
    ''' </summary>
    Public Function JsDeserializeZip(Of t)(jsStr As String) As t
        Dim inputIsZip As Boolean = False
        Dim bkStr = UnZipNoHeadFromBase64(jsStr, inputIsZip)
        If Not inputIsZip Then
            If GetType(t) Is GetType(String) Then
                Dim obj As Object = bkStr
                Return CType(obj, t)
            Else
                Return JsonConvert.DeserializeObject(Of t)(bkStr)
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Shared copy of JsDeserializeZip with the same inputIsZip rule.
    ''' </summary>
    Public Shared Function JsDeserializeZipShare(Of t)(jsStr As String) As t
        Dim inputIsZip As Boolean = False
        Dim bkStr = UnZipNoHeadFromBase64(jsStr, inputIsZip)
        If Not inputIsZip Then
            If GetType(t) Is GetType(String) Then
                Dim obj As Object = bkStr
                Return CType(obj, t)
            Else
                Return JsonConvert.DeserializeObject(Of t)(bkStr)
            End If
        End If
        Return Nothing
    End Function
#End Region

#Region "JS 先序列化再压缩，最后输出base64"

    ''' <summary>
    ''' object 2 json js date type
    ''' </summary>
    Public Function JsSerializeGZip(Of t)(d As t) As String
        ' Produces the same JSON as JsSerialize, then GZip-compresses and Base64-encodes it
        ' through GZipCompress.
        Dim timeConverter = New Newtonsoft.Json.Converters.IsoDateTimeConverter()
        timeConverter.DateTimeFormat = "yyyy-MM-dd HH:mm:ss"
        Dim jsonStr = JsonConvert.SerializeObject(d, timeConverter)
        jsonStr = Regex.Replace(jsonStr, "\\/Date\((\d+)\)\\/", Function(match As Match)
                                                                    Dim dt As New DateTime(1970, 1, 1)
                                                                    dt = dt.AddMilliseconds(Long.Parse(match.Groups(1).Value))
                                                                    dt = dt.ToLocalTime()
                                                                    Return dt.ToString()
                                                                End Function)

        Return GZipCompress(jsonStr)
    End Function

    ''' <summary>
    ''' Nothing here ever sets inputIsZip, so it stays False and the decompressed text is always
    ''' returned (when T is String) or parsed. Invalid Base64 makes Convert.FromBase64String throw
    ''' to the caller.
    ''' </summary>
    Public Function JsDeserializeGZip(Of t)(jsStr As String) As t
        Dim inputIsZip As Boolean = False
        Dim bkStr = GZipDeCompress(jsStr)
        If Not inputIsZip Then
            If GetType(t) Is GetType(String) Then
                Dim obj As Object = bkStr
                Return CType(obj, t)
            Else
                Return JsonConvert.DeserializeObject(Of t)(bkStr)
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Shared copy of JsDeserializeGZip.
    ''' </summary>
    Public Shared Function JsDeserializeGZipShared(Of t)(jsStr As String) As t
        Dim inputIsZip As Boolean = False
        Dim bkStr = GZipDeCompress(jsStr)
        If Not inputIsZip Then
            If GetType(t) Is GetType(String) Then
                Dim obj As Object = bkStr
                Return CType(obj, t)
            Else
                Return JsonConvert.DeserializeObject(Of t)(bkStr)
            End If
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Text form of compression: UTF-8 bytes, then GZip, then Base64. If the byte overload returns
    ''' Nothing after a caught error, Convert.ToBase64String throws ArgumentNullException.
    ''' </summary>
    Shared Function GZipCompress(ByVal str As String) As String
        Dim data As Byte() = System.Text.Encoding.UTF8.GetBytes(str)
        data = GZipCompress(data)
        Return Convert.ToBase64String(data)
    End Function

    ''' <summary>
    ''' Inverse of the text GZipCompress: Base64-decode, GZip-decompress, then UTF-8-decode. Corrupt
    ''' GZip data yields an empty array and therefore "".
    ''' </summary>
    Shared Function GZipDeCompress(ByVal str As String) As String
        Dim data As Byte() = Convert.FromBase64String(str)
        data = GZipDeCompress(data)
        Return System.Text.Encoding.UTF8.GetString(data)
    End Function

    ''' <summary>
    ''' Compresses with SharpZipLib's GZipOutputStream. By default isClearData zeroes the caller's
    ''' input array afterwards, so pass False if those bytes are still needed. A
    ''' SharpZipBaseException or IndexOutOfRangeException leaves the result as Nothing.
    ''' </summary>
    Shared Function GZipCompress(ByVal data() As Byte, Optional ByVal isClearData As Boolean = True) As Byte()
        Dim compressedData() As Byte = Nothing
        Try
            Using ms As New System.IO.MemoryStream()
                ' Disposing the gzip stream before ToArray makes it finish its output.
                ' MemoryStream.ToArray still works after the stream is closed.
                Using gzipStream As System.IO.Stream = New ICSharpCode.SharpZipLib.GZip.GZipOutputStream(ms)
                    gzipStream.Write(data, 0, data.Length)
                    gzipStream.Flush()
                End Using
                compressedData = ms.ToArray()
            End Using
        Catch ex01 As ICSharpCode.SharpZipLib.SharpZipBaseException

        Catch ex02 As IndexOutOfRangeException

        End Try


        If isClearData Then
            Array.Clear(data, 0, data.Length)
        End If

        Return compressedData
    End Function

    ''' <summary>
    ''' Copies the decompressed stream into ms one byte at a time until ReadByte returns -1. On a
    ''' SharpZipBaseException or IndexOutOfRangeException, it writes the error to the console and
    ''' the log and returns an empty array. That happens because decompressedData is assigned only
    ''' after the whole stream has been read. isClearData zeroes the input array, as in
    ''' GZipCompress.
    ''' </summary>
    Shared Function GZipDeCompress(ByVal data() As Byte, Optional ByVal isClearData As Boolean = True) As Byte()
        Dim decompressedData() As Byte = New Byte() {}
        Try
            Using ms As New System.IO.MemoryStream()
                Using fms As New System.IO.MemoryStream(data)
                    Using gzipStream As System.IO.Stream = New ICSharpCode.SharpZipLib.GZip.GZipInputStream(fms)
                        Dim b As Integer
                        Do
                            b = gzipStream.ReadByte()
                            If b = -1 Then Exit Do
                            ms.WriteByte(CType(b, Byte))
                        Loop
                    End Using
                    decompressedData = ms.ToArray()
                End Using
            End Using
        Catch ex01 As ICSharpCode.SharpZipLib.SharpZipBaseException
            Console.WriteLine(ex01)
            ClassMyLog.WriteException(ex01, "GZipDeCompress1")
        Catch ex02 As IndexOutOfRangeException
            Console.WriteLine(ex02)
            ClassMyLog.WriteException(ex02, "GZipDeCompress2")
        End Try

        If isClearData Then
            Array.Clear(data, 0, data.Length)
        End If
        Return decompressedData

    End Function
#End Region

    ''' <summary>
    ''' Percent-encodes every UTF-8 byte, letters and digits included, as two lowercase hex digits.
    ''' For example, "A" becomes "%41", and "é" (bytes C3 A9) becomes "%c3%a9". Convert.ToString(b,
    ''' 16) gives a single digit for values below 16, so PadLeft restores the zero: 10 gives "a" and
    ''' then "%0a".
    ''' </summary>
    Public Function UrlEncodeFull(str As String) As String
        Dim build As New Text.StringBuilder()
        Dim bytes = System.Text.Encoding.UTF8.GetBytes(str)
        For Each b In bytes
            build.Append($"%{Convert.ToString(b, 16).PadLeft(2, "0"c)}")
        Next
        Return build.ToString()
    End Function
End Class
