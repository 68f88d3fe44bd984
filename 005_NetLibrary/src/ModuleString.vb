' Converts between byte buffers and text for fixed-width fields. It decodes GBK, ASCII and UTF-8
' bytes while cutting at zero bytes, encodes strings into zero-padded or truncated arrays, and
' pads strings with leading or trailing zeros. It also splits comma-, space- or enum-selected
' delimited text into lists of strings, integers, doubles or bytes, pulls text from between start
' and end markers, and parses JSON-style dates and hh:mm times. The functions keep no shared
' state; a few build on one another, such as GetStringListInSpliter looping over
' GetStringInSpliter, RemoveEndEmptyBytes using FindEndEmptyIndex, and the time parser using
' GetSplitStr. Several catch exceptions, log them through ClassMyLog.WriteException and return a
' default such as Nothing, an empty list or a partly filled array.
Imports System.Text
Imports CommonDll

''' <summary>
''' Functions marked Extension can be called on their first argument, as in
''' bytes.GetStringFromByteArray() or "7".StrDup(3).
''' </summary>
Public Module ModuleString

    ''' <summary>
    ''' 将bytes[]转为字符串
    ''' </summary>
    ''' <param name="recBytes"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function GetStringFromByteArray(recBytes As Byte()) As String
        ' Only one trailing zero byte is dropped; zeros earlier in the array stay and decode as
        ' NUL characters. Array.Resize rebinds only this ByVal parameter, so the caller's array
        ' keeps its length. Example: {&H41, &H42, 0} decodes to "AB".
        If recBytes.Length > 0 Then
            If recBytes(recBytes.Length - 1) = 0 Then
                Array.Resize(recBytes, recBytes.Length - 1)
            End If
        End If

        Return Encoding.GetEncoding("GBK").GetString(recBytes)
    End Function

    ''' <summary>
    '''  '从起始索引index，获取length的bytes arr，转换为字符串，末尾为0x00，进行截取，GBK编码
    ''' </summary>
    ''' <param name="recBytes"></param>
    ''' <param name="length"></param>
    ''' <param name="index"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function GetStringFromByteArray(recBytes As Byte(), length As Integer, index As Integer) As String
        ' The whole window from index to index + length - 1 must fit, otherwise an empty string is
        ' returned rather than an exception: with a 10-byte array, length 4 and index 8 give 12 >
        ' 10.
        If recBytes.Length < length + index Then Return String.Empty
        Dim zeroIndex As Integer
        Dim tmpBytes As Byte() = New Byte(length - 1) {}

        Array.Copy(recBytes, index, tmpBytes, 0, tmpBytes.Length)
        ' The copied window is cut at the position GetZeroIndex reports, with -1 taken as no cut.
        ' Trim then strips leading and trailing spaces, so a space-padded field such as "AB  "
        ' comes back as "AB".
        zeroIndex = GetZeroIndex(tmpBytes)
        If zeroIndex <> -1 Then
            Array.Resize(tmpBytes, zeroIndex)
        End If

        Return Trim(Encoding.GetEncoding("GBK").GetString(tmpBytes))

    End Function

    ''' <summary>
    '''  将bytes[]转为字符串,Ascii编码
    ''' </summary>
    ''' <param name="recBytes"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function GetStringFromByteArrayAscii(recBytes As Byte()) As String
        If recBytes.Length > 0 Then
            ' The array is cut at the index GetZeroIndex returns unless that index is -1; an index
            ' of 0 leaves an empty array and so an empty string.
            If Not (ModuleEscape.GetZeroIndex(recBytes) = -1) Then
                Array.Resize(recBytes, ModuleEscape.GetZeroIndex(recBytes))
            End If
        End If
        ' Encoding.ASCII decodes any byte above &H7F as "?".
        Return Encoding.ASCII.GetString(recBytes)
    End Function

    ''' <summary>
    '''   转换为Byte()
    ''' </summary>
    ''' <param name="s">长度为偶数，一个字符用两个十六进制字符表示</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ConvertStringToBinary(s As String) As Byte()
        Dim arrayTmp1 As Byte() = New Byte(0) {}

        ' The array starts with one element and is emptied at once, then grows by one slot for
        ' each pair of characters.
        Array.Resize(arrayTmp1, 0)
        For i = 0 To s.Length - 1 Step 2
            ReDim Preserve arrayTmp1(arrayTmp1.Length)
            ' Each pair is parsed as hexadecimal, so "0A1F" gives {&H0A, &H1F}; i is always even,
            ' so i / 2 is an exact index even though / yields a Double. An odd-length string
            ' leaves a one-character last pair, so "ABC" gives {&HAB, &H0C}, and any non-hex
            ' character makes Convert.ToByte throw.
            arrayTmp1(i / 2) = Convert.ToByte(Mid(s, i + 1, 2), 16)
        Next

        Return arrayTmp1
    End Function

    ''' <summary>
    '''  从起始索引index，获取length的bytes arr，转换为字符串，Ascii编码
    ''' </summary>
    ''' <param name="recBytes"></param>
    ''' <param name="length"></param>
    ''' <param name="index"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function GetStringFromByteArrayAscii(recBytes As Byte(), length As Integer, index As Integer) As String
        ' Unlike the GBK overload there is no bounds check, so a window reaching past the end of
        ' recBytes makes Array.Copy throw. The copy is then cut at the zero index by the
        ' single-argument overload.
        Dim tmpBytes As Byte() = New Byte(length - 1) {}

        Array.Copy(recBytes, index, tmpBytes, 0, tmpBytes.Length)

        Return GetStringFromByteArrayAscii(tmpBytes)

    End Function

    ''' <summary>
    '''   Encoding ASCII GetString
    ''' </summary>
    ''' <param name="b"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function GetStringFromArrRightsZero(b() As Byte) As String
        ' A zero index of 0 or -1 decodes the whole array unchanged, so an index of 0 does not
        ' produce an empty string. Otherwise only the bytes before that index are decoded; index 3
        ' keeps bytes 0 to 2.
        Dim zeroIndex As Integer = GetZeroIndex(b)
        If zeroIndex <= 0 Then
            Return System.Text.Encoding.ASCII.GetString(b)
        End If

        Dim arr(zeroIndex - 1) As Byte
        Array.Copy(b, 0, arr, 0, arr.Length)
        Return System.Text.Encoding.ASCII.GetString(arr)
    End Function

    ''' <summary>
    ''' 返回结尾不带'\0'的闪码器的通讯命令
    ''' </summary>
    ''' <param name="b"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function GetStringFromArrRightsZeroUtf8(b() As Byte) As String
        ' Each recursive call strips one trailing zero, so all trailing zeros go: {&H41, 0, 0}
        ' becomes {&H41, 0}, then {&H41}, then "A". A one-byte {0} is decoded as is, giving a
        ' single NUL character, and an empty array makes Last throw.
        If b.Last = 0 Then
            If b.Length > 1 Then
                Dim arr() As Byte = New Byte(b.Length - 2) {}
                Array.Copy(b, 0, arr, 0, arr.Length)
                ' Assigning to the function name sets the return value, which is handed back when
                ' control reaches End Function.
                GetStringFromArrRightsZeroUtf8 = GetStringFromArrRightsZeroUtf8(arr)
            Else
                Return Encoding.UTF8.GetString(b)
            End If
        Else
            Return Encoding.UTF8.GetString(b)
        End If
    End Function


    ''' <summary>
    '''   首部补0的闪码器的Byte[]
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function GetStrArrayPreFix0(s As String) As Byte()
        ' Six zero bytes are returned if conversion fails at the first pair; if it fails later,
        ' the bytes filled before the failure are kept.
        Dim btsRtn As Byte() = New Byte(5) {}

        Try
            ' The text is cut to its first 12 characters and padded with leading zeros to exactly
            ' 12, giving six two-character pairs.
            If s.Length > 12 Then
                s = Left(s, 12)
            End If

            s = Microsoft.VisualBasic.StrDup(12 - s.Length, "0") + s
            ' The integer 0 is converted to the string "0", so every M and H becomes a zero digit.
            s = s.Replace("M", 0)
            s = s.Replace("H", 0)
            For i = 0 To 5
                ' Each pair is read as a decimal number 0-99 and stored as that byte value, not
                ' packed as two nibbles: "123456789" becomes "000123456789" and then {0, 1, 23,
                ' 45, 67, 89}. A non-numeric pair makes CByte throw, which is logged under the tag
                ' GetBCDArray.
                Dim bt As Byte = CByte(Mid(s, i * 2 + 1, 2))
                btsRtn(i) = bt
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetBCDArray")
        End Try

        Return btsRtn
    End Function

    ''' <summary>
    '''   返回首部补0的fixedString
    ''' </summary>
    ''' <param name="s"></param>
    ''' <param name="length"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function GetFixedStringZeroBF(s As String, length As Integer) As String
        ' Text that is too long keeps its leftmost length characters, and short text gets leading
        ' zeros: ("42", 5) gives "00042" and ("123456", 4) gives "1234".
        Dim oldLen As Integer = s.Length

        If oldLen > length Then
            s = Left(s, length)
        ElseIf oldLen < length Then
            s = Microsoft.VisualBasic.StrDup(length - s.Length, "0") + s
        End If

        Return s
    End Function

    ''' <summary>
    '''   返回尾部补0的fixedString
    ''' </summary>
    ''' <param name="s"></param>
    ''' <param name="length"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function GetFixedStringZeroAF(s As String, length As Integer) As String
        ' Unlike the leading-zero variant, this keeps the rightmost characters when cutting and
        ' pads zeros on the right: ("123456", 4) gives "3456" and ("42", 5) gives "42000".
        Dim oldLen As Integer = s.Length

        If oldLen > length Then
            s = Right(s, length)
        ElseIf oldLen < length Then
            s += Microsoft.VisualBasic.StrDup(length - s.Length, "0")
        End If

        Return s
    End Function


    ''' <summary>
    ''' 首部补0的定长ByteArray
    ''' </summary>
    ''' <param name="s"></param>
    ''' <param name="length"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function GetFixedArray(s As String, length As Integer) As Byte()
        ' Padding and truncation match GetFixedStringZeroBF, and the ASCII encoding then makes
        ' plain ASCII text exactly length bytes long. A Nothing string throws inside the Try, is
        ' logged, and the function returns Nothing.
        Try
            Dim oldLen As Integer = s.Length

            If oldLen > length Then
                s = Left(s, length)
            ElseIf oldLen < length Then
                s = Microsoft.VisualBasic.StrDup(length - s.Length, "0") + s
            End If

            Return System.Text.Encoding.ASCII.GetBytes(s)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetFixedArray")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 将字符串转换为byte()，GB2312编码方式
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ConvertStringToArray2312(s As String) As Byte()
        ' A Nothing string yields an empty array rather than an exception. Characters GB2312 lacks
        ' are replaced by the encoder's fallback.
        If s Is Nothing Then
            Return New Byte(-1) {}
        End If
        Return System.Text.Encoding.GetEncoding("GB2312").GetBytes(s)
    End Function

    ''' <summary>
    ''' 将字符串转换为byte()，GBK编码方式
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ConvertStringToArray(s As String) As Byte()
        If s Is Nothing Then
            Return New Byte(-1) {}
        End If
        ' Bytes produced here decode back through GetStringFromByteArray, which uses the same GBK
        ' encoding.
        Return System.Text.Encoding.GetEncoding("GBK").GetBytes(s)
    End Function

    ''' <summary>
    '''  将字符串转换为byte()，GBK编码方式，数组左对齐，长度不足时补0
    ''' </summary>
    ''' <param name="s"></param>
    ''' <param name="length"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ConvertStringToArrayAf(s As String, length As Integer) As Byte()
        ' resultBytes starts as length zero bytes, and a Nothing string returns it unchanged.
        Dim resultBytes(length - 1) As Byte
        Dim srcBytes As Byte()

        If Not s Is Nothing Then
            srcBytes = System.Text.Encoding.GetEncoding("GBK").GetBytes(s)
            ' An encoding that fits is copied to the front with zeros after it, so ("AB", 4) gives
            ' {&H41, &H42, 0, 0}. A longer encoding is cut to length bytes, which can split a
            ' two-byte GBK character.
            If srcBytes.Length <= resultBytes.Length Then
                Array.Copy(srcBytes, 0, resultBytes, 0, srcBytes.Length)
            Else
                Array.Resize(srcBytes, length)
                resultBytes = srcBytes
            End If
        End If

        Return resultBytes
    End Function

    ''' <summary>
    ''' Left-pads the decimal text of the number with zeros to len characters, so 7 with len 3 gives
    ''' "007". Microsoft.VisualBasic.StrDup throws ArgumentException on a negative count, so a
    ''' number with more digits than len throws.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function StrDup(convertInt As UInteger, len As Integer) As String
        Return Microsoft.VisualBasic.StrDup(len - convertInt.ToString.Length, "0") + convertInt.ToString
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function StrDup(convertInt As Integer, len As Integer) As String
        ' The minus sign counts toward the width and stays after the zeros: -5 with len 4 gives
        ' "00-5".
        Return Microsoft.VisualBasic.StrDup(len - convertInt.ToString.Length, "0") + convertInt.ToString
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function StrDup(s As String, len As Integer) As String
        ' Same left padding for text; text longer than len throws rather than being cut.
        Return Microsoft.VisualBasic.StrDup(len - s.Length, "0") + s
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function StrDup(s As String, len As Integer, fillChar As Char, pre As Boolean) As String
        ' pre chooses the side of the fill: ("7", 3, "*"c, True) gives "**7", and with False it
        ' gives "7**".
        If pre Then
            Return Microsoft.VisualBasic.StrDup(len - s.Length, fillChar) + s
        Else
            Return s & Microsoft.VisualBasic.StrDup(len - s.Length, fillChar)
        End If
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ConvertStringToArrayPrefix(s As String, l As Integer) As Byte()
        ' Cutting to l characters first keeps the StrDup count from going negative. The GBK byte
        ' count can still exceed l when the text holds double-byte characters, since padding
        ' counts characters, not bytes.
        If s.Length > l Then
            s = Left(s, l)
        End If
        s = StrDup(s, l)

        Return System.Text.Encoding.GetEncoding("GBK").GetBytes(s)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ConvertStringToArray(s As String, l As Integer) As Byte()
        ' The text is cut by characters, then at most l encoded bytes are copied into an l-byte
        ' zero array, so the result always has l bytes: ("AB", 4) gives {&H41, &H42, 0, 0}.
        ' Cutting on the byte limit can split a two-byte character.
        If s.Length > l Then s = Left(s, l)
        Dim bytes As Byte() = New Byte(l - 1) {}
        Dim sbytes As Byte() = System.Text.Encoding.GetEncoding("GBK").GetBytes(s)
        Array.Copy(sbytes, 0, bytes, 0, Math.Min(sbytes.Length, bytes.Length))

        Return bytes
    End Function

    ''' <summary>
    ''' 多个逗号连续的情况，去掉重复的逗号，首尾逗号
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function FormatStringSplitByComma(s As String) As String
        ' Repeated replacement collapses runs of any length to one comma, so after the loop at
        ' most one comma is left at each end and one trim per end is enough: ",a,,,b," becomes
        ' ",a,b," and then "a,b".
        Do While s.Contains(",,")
            s = s.Replace(",,", ",")
        Loop
        If s.EndsWith(",") Then
            s = Left(s, s.Length - 1)
        End If
        If s.StartsWith(",") Then
            s = Right(s, s.Length - 1)
        End If
        Return s
    End Function

    ''' <summary>
    ''' 获取startStr与endStr之间的字符串，并返回索引
    ''' 返回srouce
    ''' </summary>
    ''' <param name="src">源字符串</param>
    ''' <param name="startStr">开始字符串</param>
    ''' <param name="endStr">结束字符串</param>
    ''' <param name="startIndex">起始索引</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function GetStringInSpliter(src As String, startStr As String, endStr As String, Optional ByRef startIndex As Integer = 0) As String
        ' startIndex works as a cursor. On success it moves one past the end marker's first
        ' character so the next call finds the following pair; on any failure it becomes -1 and
        ' src is returned untouched, so callers must test startIndex, not the returned text.
        ' Example: "x[a]y[b]" with "[" and "]" from 0 returns "a" and sets startIndex to 4; the
        ' next call returns "b" and sets it to 8.
        Dim startLen As Integer = startStr.Length
        Dim endLen As Integer = endStr.Length
        ' Text shorter than both markers together cannot hold a pair.
        If src.Length < startLen + endLen Then
            startIndex = -1
            Return src
        End If

        Dim st As Integer = src.IndexOf(startStr, startIndex)
        If st = -1 Then
            startIndex = -1
            Return src
        End If

        Dim ed As Integer = src.IndexOf(endStr, st + 1)
        If ed = -1 Then
            startIndex = -1
            Return src
        End If

        startIndex = ed + 1
        Return src.Substring(st + startLen, ed - st - startLen)
    End Function

    ''' <summary>
    ''' Not an extension. Each call moves i past the previous end marker, and the loop stops at the
    ''' first failure (i = -1) or when i reaches the end of src. For "x[a]y[b]" it returns "a" and
    ''' "b" and exits with i = 8 without a third call.
    ''' </summary>
    Public Function GetStringListInSpliter(src As String, startStr As String, endStr As String, Optional startIndex As Integer = 0) As List(Of String)
        Dim i As Integer = startIndex
        Dim result As New List(Of String)

        While i < src.Length
            Dim s As String = GetStringInSpliter(src, startStr, endStr, i)
            If i <> -1 Then
                result.Add(s)
            Else
                Exit While
            End If
        End While
        Return result
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetStringOutSpliter(src As String, startStr As String, endStr As String) As String
        ' Only the first start marker and the first end marker after it are used, so later pairs
        ' stay in the result. Text too short for both markers, or missing either marker, comes
        ' back unchanged.
        Dim startLen As Integer = startStr.Length
        Dim endLen As Integer = endStr.Length
        If src.Length < startLen + endLen Then
            Return src
        End If

        Dim st As Integer = src.IndexOf(startStr)
        If st = -1 Then
            Return src
        End If

        Dim ed As Integer = src.IndexOf(endStr, st + startLen)
        If ed = -1 Then
            Return src
        End If

        ' The first span from startStr through the end marker is dropped: "ab[cd]ef" with "["
        ' and "]" gives "abef".
        Return String.Format("{0}{1}", Left(src, st), Right(src, src.Length - ed - endLen))
    End Function

    ''' <summary>
    ''' 实现一个字符串，按照长度进行切割，插入分号
    ''' </summary>
    ''' <param name="srcStr">需要分割的字符串</param>
    ''' <param name="splitStr">分隔符</param>
    ''' <param name="splitLen">分割长度</param>
    ''' <returns>分割后的字符串</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function SplitStringWithSplitter(srcStr As String, splitStr As String, splitLen As Integer) As String
        ' i is a 1-based Mid position. A splitter follows a chunk only when at least one character
        ' remains after it, so the final chunk gets none: "abcdefg" with ";" and 3 gives
        ' "abc;def;g", and "abcdef" gives "abc;def". splitLen must be positive for i to advance.
        Dim i As Integer = 1
        Dim sb As New Text.StringBuilder()

        While i <= srcStr.Length
            If i + splitLen <= srcStr.Length Then
                sb.AppendFormat("{0}{1}", Mid(srcStr, i, splitLen), splitStr)
            Else
                sb.AppendFormat("{0}", Mid(srcStr, i, srcStr.Length - i + 1), splitStr)
            End If
            i += splitLen
        End While

        Return sb.ToString
    End Function

    ''' <summary>
    '''   删除byte()，末尾的空数据
    ''' </summary>
    ''' <param name="b"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function RemoveEndEmptyBytes(b As Byte()) As Byte()
        ' length is the index of the last non-zero byte, so length + 1 bytes are kept: {1, 0, 2,
        ' 0, 0} becomes {1, 0, 2}. When no byte is non-zero, including an empty array, the same
        ' array object is returned.
        Dim length As Integer = FindEndEmptyIndex(b)
        If length = -1 Then
            Return b
        End If

        Dim result As Byte() = New Byte(length) {}
        Array.Copy(b, 0, result, 0, length + 1)
        Return result
    End Function

    ''' <summary>
    '''   查找rb末尾为0的结尾位置（返回索引）
    ''' </summary>
    ''' <param name="rb">ref byte()</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function FindEndEmptyIndex(ByVal rb As Byte()) As Integer
        ' Scans the whole array and records each non-zero position, so the last one recorded wins;
        ' -1 means every byte is zero or the array is empty.
        Dim i As Integer = 0
        Dim rtn As Integer = -1

        For Each bt As Byte In rb
            If bt <> 0 Then
                rtn = i
            End If

            i += 1
        Next
        Return rtn
    End Function

    ''' <summary>
    '''   删除重复的点
    ''' </summary>
    ''' <param name="lngLatStr">经度，纬度</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function RemoveSamePoints(lngLatStr As String) As String

        ' Each '*'-separated item is written, followed by "*", only when the next item differs, so
        ' consecutive duplicates collapse to one: "1,2*1,2*3,4*" splits into 1,2 / 1,2 / 3,4 / ""
        ' and returns "1,2*3,4*". Duplicates that are not adjacent stay.
        Dim ss As String() = lngLatStr.Split("*"c)
        Dim sb As New StringBuilder()
        Dim i As Integer = 1
        Dim last As String = String.Empty

        last = ss(0)
        While i < ss.Length
            If ss(i) <> last Then
                sb.Append(last)
                sb.Append("*")
            End If

            last = ss(i)
            i += 1
        End While

        Return sb.ToString()
    End Function

    ''' <summary>
    '''   获取数字中的最小值
    ''' </summary>
    ''' <param name="arr"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function Min(arr() As Integer) As Integer
        ' Array.Sort reorders the caller's array in place, ascending here, so the first element is
        ' the minimum; an empty array makes arr(0) throw.
        Array.Sort(arr, Function(a As Integer, b As Integer) a.CompareTo(b))
        Return arr(0)
    End Function

    ''' <summary>
    '''   获取数组中的最大值
    ''' </summary>
    ''' <param name="arr"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function Max(arr() As Integer) As Integer
        ' The comparer reverses the order, so the caller's array is left sorted descending and its
        ' first element is the maximum.
        Array.Sort(arr, Function(a As Integer, b As Integer) b.CompareTo(a))
        Return arr(0)
    End Function

    ''' <summary>
    '''   替换指定索引位置的字符串,StringBuilder
    ''' </summary>
    ''' <param name="sb"></param>
    ''' <param name="replaceSensorID"></param>
    ''' <param name="replaceValue"></param>
    ''' <param name="replaceLen"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ReplaceStringBuilder(sb As System.Text.StringBuilder, replaceSensorID As Integer, replaceValue As Integer, replaceLen As Integer) As String
        ' Each sensor ID owns two characters, counted from 1, so ID 3 starts at index 4.
        ' replaceLen characters are removed and the value is inserted as uppercase hex padded to
        ' at least replaceLen digits: "00000000" with ID 3, value 26 and length 2 becomes
        ' "00001A00". A value needing more digits lengthens the text, as 300 gives "12C". sb
        ' itself is changed as well as returned as text.
        Dim startIndex As Integer = (replaceSensorID - 1) * 2
        sb.Remove(startIndex, replaceLen)
        sb.Insert(startIndex, replaceValue.ToString(String.Format("X{0}", replaceLen)))

        Return sb.ToString
    End Function

    ''' <summary>
    '''   分割字符串,转换为List(Of Integer
    ''' </summary>
    ''' <param name="intString"></param>
    ''' <param name="StringSplitOptions"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ConvertStringSplitWithDouHao2ListOfInteger(intString As String, Optional StringSplitOptions As System.StringSplitOptions = System.StringSplitOptions.RemoveEmptyEntries) As List(Of Integer)
        ' Nothing gives an empty list. Entries that IsNumeric rejects are skipped, and CInt rounds
        ' fractions to the nearest even integer, so "1,,x,2.5" gives [1, 2]. A numeric entry
        ' outside the Integer range throws inside the Try; it is logged and the entries added so
        ' far are returned.
        Dim result As New List(Of Integer)
        If intString Is Nothing Then
            Return result
        End If
        Try
            Dim split = New String() {","}
            For Each s As String In intString.Split(split, StringSplitOptions).ToList
                If s.Length > 0 AndAlso IsNumeric(s) Then
                    result.Add(CInt(s))
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertStringSplitWithDouHao2ListOfInteger" + ex.StackTrace)
        End Try

        Return result
    End Function

    ''' <summary>
    '''   分割字符串,转换为List(Of Double
    ''' </summary>
    ''' <param name="intString"></param>
    ''' <param name="StringSplitOptions"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ConvertStringSplitWithDouHao2ListOfDouble(intString As String, Optional StringSplitOptions As System.StringSplitOptions = System.StringSplitOptions.RemoveEmptyEntries) As List(Of Double)
        ' Filtering matches the Integer version, but CDbl keeps fractions, so "1,,x,2.5" gives [1,
        ' 2.5].
        Dim result As New List(Of Double)
        If intString Is Nothing Then
            Return result
        End If
        Try
            Dim split = New String() {","}
            For Each s As String In intString.Split(split, StringSplitOptions).ToList
                If s.Length > 0 AndAlso IsNumeric(s) Then
                    result.Add(CDbl(s))
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertStringSplitWithDouHao2ListOfInteger" + ex.StackTrace)
        End Try

        Return result
    End Function

    ''' <summary>
    '''  将带豆号的字符串转换为List(Of String
    ''' </summary>
    ''' <param name="intString"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ConvertStringSplitWithDouHao2ListOfString(intString As String) As List(Of String)
        Dim split = New String() {","}
        ' Empty entries are dropped but items are not trimmed, so "a, b,,c" gives "a", " b", "c".
        ' A Nothing string throws.
        Dim result As List(Of String) = intString.Split(split, StringSplitOptions.RemoveEmptyEntries).ToList

        Return result
    End Function

    ''' <summary>
    '''用空格分隔的字符串，转换为List(Of String
    ''' </summary>
    ''' <param name="intString"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ConvertStringSplitWithSpace2ListOfString(intString As String) As List(Of String)
        Dim split = New String() {" "}
        ' Only the space character separates, so runs of spaces leave no empty items and tabs stay
        ' inside items. The loop copies the items into a second list, rtn, which is returned.
        Dim result As List(Of String) = intString.Split(split, StringSplitOptions.RemoveEmptyEntries).ToList

        Dim rtn As New List(Of String)()
        For Each s As String In result
            rtn.Add(s)
        Next
        Return rtn
    End Function

    ''' <summary>
    '''   将带豆号的字符串转换为Array(Of Byte
    ''' </summary>
    ''' <param name="intString"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ConvertStringSplitWithDouHao2ArrOfByte(intString As String) As Byte()
        Dim split = New String() {","}
        ' Each entry goes through CByte, which throws for text that is not a number in 0-255, and
        ' nothing is caught here. "1,2,255" gives {1, 2, 255}.
        Dim result As List(Of String) = intString.Split(split, StringSplitOptions.RemoveEmptyEntries).ToList
        Dim list As New List(Of Byte)
        For Each i In result
            list.Add(CByte(i))
        Next
        Return list.ToArray
    End Function

    ''' <summary>
    '''   将json日期转换为字符串( "\/Date(1467120169960+0800)\/" )
    ''' </summary>
    ''' <param name="jsonString"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ConvertJsonDateToDateStr(jsonString As String) As DateTime
        Dim index = jsonString.IndexOf("(")
        ' Searching for the offset sign from index + 2 skips the first character after "(", so a
        ' leading "-" on a negative millisecond count is not taken as the offset sign. The
        ' millisecond count is passed to GetDateFromUtcMs.
        Dim index2 = jsonString.IndexOfAny(New Char() {"+"c, "-"c}, index + 2)
        ' Mid is 1-based, so index + 2 starts right after "(" and the length covers only the
        ' millisecond digits before the offset sign. Text without an offset gives a negative length and throws.
        Dim jsDatetime As Int64 = CLng(Mid(jsonString, index + 2, index2 - index - 1))
        Dim dt = GetDateFromUtcMs(jsDatetime)

        index = index2
        index2 = jsonString.IndexOf(")")
        ' s is the text between the sign and ")", such as "0800" in
        ' "\/Date(1467120169960+0800)\/", and sign is read from the character at the sign's
        ' position.
        Dim s = Mid(jsonString, index + 2, index2 - index - 1)
        Dim sign = If(jsonString(index) = "-"c, -1, 1)
        Dim t = sign * CInt(Mid(s, 1, 2))
        ' The first two offset digits are added as hours and the next two as minutes, negated for
        ' a "-" offset, so "+0800" adds 8 hours.
        dt = DateAdd(DateInterval.Hour, t, dt)
        t = sign * CInt(Mid(s, 3, 2))
        dt = DateAdd(DateInterval.Minute, t, dt)

        Return dt
    End Function

    ''' <summary>
    '''   将xx:xx的字符串转换为timeSpan
    ''' </summary>
    ''' <param name="iStr"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ConvertTimeStr2TimeSpan(iStr As String) As TimeSpan
        ' Splits on ":" with empty items removed, so "08:30" gives 8 hours 30 minutes.
        Dim s As String() = NetLibrary.GetSplitStr(iStr, ModuleEnum.SplitStrType.冒号)
        Return ConvertTimeStr2TimeSpan(s)
    End Function

    ''' <summary>
    '''   将xx:xx的字符串转换为timeSpan
    ''' </summary>
    ''' <param name="intStr"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ConvertTimeStr2TimeSpan(intStr As String()) As TimeSpan
        ' Anything other than exactly two numeric parts returns Nothing, which for TimeSpan is
        ' TimeSpan.Zero, so a rejected string cannot be told apart from "00:00". Hours are not
        ' limited to 0-23: "25:00" gives one day and one hour.
        If intStr.Length = 2 AndAlso IsNumeric(intStr(0)) AndAlso IsNumeric(intStr(1)) Then
            Dim i = CInt(intStr(0))
            Dim j = CInt(intStr(1))
            Dim rtn As New TimeSpan(i, j, 0)
            Return rtn
        End If
        Return Nothing
    End Function

    ''' <summary>
    '''   根据分隔符，转换为字符串数组
    ''' </summary>
    ''' <param name="beingSplitStr"></param>
    ''' <param name="sst"></param>
    ''' <returns></returns>
    Public Function GetSplitStr(beingSplitStr As String, sst As ModuleEnum.SplitStrType) As String()
        Try
            Dim split As String
            ' Enum values without a Case here, such as 点号, keep the default "//". Empty entries
            ' are always removed, and a Nothing input throws inside the Try, is logged, and
            ' returns Nothing.
            split = "//"

            Select Case sst
                Case ModuleEnum.SplitStrType.井号
                    split = "#"
                Case ModuleEnum.SplitStrType.双斜线
                    split = "//"
                Case ModuleEnum.SplitStrType.星号
                    split = "*"
                Case ModuleEnum.SplitStrType.逗号
                    split = ","
                Case ModuleEnum.SplitStrType.中横线
                    split = "-"
                Case ModuleEnum.SplitStrType.分号
                    split = ";"
                Case ModuleEnum.SplitStrType.冒号
                    split = ":"
                Case ModuleEnum.SplitStrType.正斜线
                    split = "/"
                Case ModuleEnum.SplitStrType.竖线分割符
                    split = "|"
            End Select

            Dim splitArray As String() = New String() {split}
            Return beingSplitStr.Split(splitArray, StringSplitOptions.RemoveEmptyEntries)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetSplitStr")
        End Try

        Return Nothing
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ConvertStringToListInt(src As String, splitter As ModuleEnum.SplitStrType, sso As StringSplitOptions) As List(Of Integer)
        ' ConvertStringToList trims each item, so "1, 2,3" with 逗号 gives [1, 2, 3]. CInt is not
        ' guarded: a non-numeric item, or an empty item kept by StringSplitOptions.None, throws to
        ' the caller.
        Dim tmp As List(Of String) = ConvertStringToList(src, splitter, sso)
        Dim result As New List(Of Integer)

        If tmp Is Nothing OrElse tmp.Count = 0 Then
            Return result
        Else
            For Each s As String In tmp
                result.Add(CInt(s))
            Next
            Return result
        End If

    End Function

    ''' <summary>
    '''   根据分隔符，分割字符串
    ''' </summary>
    ''' <param name="src"></param>
    ''' <param name="splitter"></param>
    ''' <param name="sso"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ConvertStringToList(src As String, splitter As ModuleEnum.SplitStrType, sso As StringSplitOptions) As List(Of String)
        Try
            Dim split As String
            ' Splitter values without a Case here leave split as "".
            split = ""

            ' This list has a 点号 case but no 竖线分割符 case, the reverse of GetSplitStr.
            Select Case splitter
                Case ModuleEnum.SplitStrType.井号
                    split = "#"
                Case ModuleEnum.SplitStrType.双斜线
                    split = "//"
                Case ModuleEnum.SplitStrType.星号
                    split = "*"
                Case ModuleEnum.SplitStrType.逗号
                    split = ","
                Case ModuleEnum.SplitStrType.点号
                    split = "."
                Case ModuleEnum.SplitStrType.冒号
                    split = ":"
                Case ModuleEnum.SplitStrType.分号
                    split = ";"
                Case ModuleEnum.SplitStrType.中横线
                    split = "-"
                Case ModuleEnum.SplitStrType.正斜线
                    split = "/"
            End Select

            Dim splitArray As String() = New String() {split}
            ' When split is "", String.Split receives no non-empty separator and splits on white
            ' space instead. Trimming comes after splitting, so RemoveEmptyEntries keeps blank
            ' items: "a, ,b" split on commas gives "a", "", "b".
            Dim result As String() = src.Split(splitArray, sso)
            Dim rtn As New List(Of String)

            For Each s As String In result
                rtn.Add(Trim(s))
            Next

            Return rtn
        Catch ex As Exception
            ' Any exception, such as one from a Nothing src, is logged and an empty list is
            ' returned.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConvertStringToList")
        End Try

        Return New List(Of String)
    End Function

    ''' <summary>
    '''   测试不同方式的Encode,UTF8无bom
    ''' </summary>
    ''' <param name="s"></param>
    Public Function TestEncode2Str(s As String) As String
        ' Each line is the encoding name and its bytes as BitConverter hex pairs: "AB" gives
        ' "ASCII:41-42", "BigEndianUnicode:00-41-00-42" and "Unicode:41-00-42-00".
        Dim rtn As New StringBuilder()
        Dim bytes As Byte() = System.Text.Encoding.ASCII.GetBytes(s)
        rtn.AppendLine(String.Format("{0}:{1}", "ASCII", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.BigEndianUnicode.GetBytes(s)
        rtn.AppendLine(String.Format("{0}:{1}", "BigEndianUnicode", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.Unicode.GetBytes(s)
        rtn.AppendLine(String.Format("{0}:{1}", "Unicode", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.UTF32.GetBytes(s)
        rtn.AppendLine(String.Format("{0}:{1}", "UTF32", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.UTF8.GetBytes(s)
        rtn.AppendLine(String.Format("{0}:{1}", "UTF8", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.GetEncoding("GBK").GetBytes(s)
        rtn.AppendLine(String.Format("{0}:{1}", "GBK", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.GetEncoding("GB2312").GetBytes(s)
        rtn.AppendLine(String.Format("{0}:{1}", "GB2312", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.UTF7.GetBytes(s)
        rtn.AppendLine(String.Format("{0}:{1}", "UTF7", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.UTF7.GetBytes(s)
        rtn.AppendLine(String.Format("{0}:{1}", "UTF7", BitConverter.ToString(bytes)))
        Return rtn.ToString
    End Function

    ''' <summary>
    '''   测试不同方式的Encode
    ''' </summary>
    ''' <param name="s"></param>
    Public Sub TestEncode(s As String)
        ' Writes the same encoding dump as TestEncode2Str to the console instead of returning it.
        Dim bytes As Byte() = System.Text.Encoding.ASCII.GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "ASCII", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.BigEndianUnicode.GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "BigEndianUnicode", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.Unicode.GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "Unicode", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.UTF32.GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "UTF32", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.UTF8.GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "UTF8", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.GetEncoding("GBK").GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "GBK", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.GetEncoding("GB2312").GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "GB2312", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.UTF7.GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "UTF7", BitConverter.ToString(bytes)))
        bytes = System.Text.Encoding.UTF7.GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "UTF7", BitConverter.ToString(bytes)))
    End Sub

    ''' <summary>
    '''   测试不同方式的Encode
    ''' </summary>
    ''' <param name="s"></param>
    Public Sub TestEncode2(s As String)
        ' After each encoding's bytes are printed, TestEncode1 decodes those same bytes with every
        ' encoding, showing how one encoding's output reads under the others.
        Dim bytes As Byte() = System.Text.Encoding.ASCII.GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "ASCII", BitConverter.ToString(bytes)))
        TestEncode1(bytes)

        bytes = System.Text.Encoding.BigEndianUnicode.GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "BigEndianUnicode", BitConverter.ToString(bytes)))
        TestEncode1(bytes)

        bytes = System.Text.Encoding.Unicode.GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "Unicode", BitConverter.ToString(bytes)))
        TestEncode1(bytes)
        bytes = System.Text.Encoding.UTF32.GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "UTF32", BitConverter.ToString(bytes)))
        TestEncode1(bytes)
        bytes = System.Text.Encoding.UTF8.GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "UTF8", BitConverter.ToString(bytes)))
        TestEncode1(bytes)

        bytes = System.Text.Encoding.GetEncoding("GBK").GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "GBK", BitConverter.ToString(bytes)))
        TestEncode1(bytes)
        bytes = System.Text.Encoding.GetEncoding("GB2312").GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "GB2312", BitConverter.ToString(bytes)))
        TestEncode1(bytes)
        bytes = System.Text.Encoding.UTF7.GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "UTF7", BitConverter.ToString(bytes)))
        TestEncode1(bytes)

        bytes = System.Text.Encoding.UTF7.GetBytes(s)
        Console.WriteLine(String.Format("{0}:{1}", "UTF7", BitConverter.ToString(bytes)))
        TestEncode1(bytes)
    End Sub

    Sub TestEncode1(ByVal b As Byte())

        ' The static encodings use replacement fallbacks, so bytes that do not fit a decoder print
        ' as replacement characters rather than throwing.
        Dim s As String = System.Text.Encoding.ASCII.GetString(b)
        Console.WriteLine(String.Format("{0}:{1}", "ASCII", s))
        s = System.Text.Encoding.BigEndianUnicode.GetString(b)
        Console.WriteLine(String.Format("{0}:{1}", "BigEndianUnicode", s))
        s = System.Text.Encoding.Unicode.GetString(b)
        Console.WriteLine(String.Format("{0}:{1}", "Unicode", s))
        s = System.Text.Encoding.UTF32.GetString(b)
        Console.WriteLine(String.Format("{0}:{1}", "UTF32", s))

        s = System.Text.Encoding.UTF8.GetString(b)
        Console.WriteLine(String.Format("{0}:{1}", "UTF8", s))

        s = System.Text.Encoding.GetEncoding("GBK").GetString(b)
        Console.WriteLine(String.Format("{0}:{1}", "GBK", s))
        s = System.Text.Encoding.GetEncoding("GB2312").GetString(b)
        Console.WriteLine(String.Format("{0}:{1}", "GB2312", s))

        s = System.Text.Encoding.UTF7.GetString(b)
        Console.WriteLine(String.Format("{0}:{1}", "UTF7", s))

        s = System.Text.Encoding.UTF7.GetString(b)
        Console.WriteLine(String.Format("{0}:{1}", "UTF7", s))
    End Sub


End Module
