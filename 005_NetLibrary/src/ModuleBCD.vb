' Packs digit strings into BCD byte arrays, two digits per byte with the first digit in the high
' nibble, and reads such bytes back as hex text or as numbers. The numeric GetBCDArray overloads
' truncate the number with Int, turn it into text and pass it to the String overload. The other
' packers differ in padding side, pad character and whether A–F digits are accepted. Packing
' errors are logged and the partly filled array is returned, while the ConvertBcdToUInt readers
' let parse errors propagate.
Imports CommonDll

Public Module ModuleBCD


    Public Function GetBCDArrayInt(ByVal d As Integer, ByVal length As Integer) As Byte()
        ' Goes through the Decimal overload, so the integer is truncated by Int (a no-op here) and
        ' then packed as decimal text.
        Return GetBCDArray(CType(d, Decimal), length)
    End Function
    Public Function GetBCDArray(ByVal d As Single, ByVal length As Integer, Optional ByVal src As String = "") As Byte()
        ' Int floors the value, e.g. 12.9 becomes "12" and -2.5 becomes "-3"; the text is then
        ' packed by the String overload.
        Dim s As String = Int(d)
        Return GetBCDArray(s, length, src)
    End Function

    Public Function GetBCDArray(ByVal d As Double, ByVal length As Integer, Optional ByVal src As String = "") As Byte()
        Dim s As String = Int(d)
        Return GetBCDArray(s, length, src)
    End Function

    Public Function GetBCDArray(ByVal d As Decimal, ByVal length As Integer, Optional ByVal src As String = "") As Byte()
        Dim s As String = Int(d)
        Return GetBCDArray(s, length, src)
    End Function

    ''' <summary>
    ''' length counts digits, not bytes, so the result has length \ 2 bytes; e.g. s = "123", length
    ''' = 4 pads to "0123" and gives {&amp;H01, &amp;H23}.
    ''' </summary>
    Public Function GetBCDArray(ByVal s As String, ByVal length As Integer, Optional ByVal src As String = "") As Byte()
        Dim result(length \ 2 - 1) As Byte
        Dim temp As Byte
        Try
            If s.Length > length Then
                ' Too long input keeps the rightmost digits, so "12345" with length 4 packs
                ' "2345".
                s = Right(s, length)
            End If
            s = Microsoft.VisualBasic.StrDup(length - s.Length, "0") & s
            ' Even positions shift a digit into the high nibble of temp; odd positions add the low
            ' digit and store the byte. With an odd length the last digit is shifted into temp but
            ' never written.
            For i As Integer = 0 To length - 1
                ' CByte fails on any character that is not a decimal digit; the catch then logs
                ' with src and the bytes filled before the failure are returned, the rest left
                ' zero.
                Dim num As Byte = CByte(Mid(s, i + 1, 1))
                If i Mod 2 <> 0 Then
                    temp = temp + num
                    result(i \ 2) = temp '放入result数组
                Else
                    temp = num
                    temp <<= 4
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetBCDArray:" & src)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Here length is a byte count: length bytes from index become 2 * length hex characters, e.g.
    ''' {&amp;H12, &amp;H34} gives "1234".
    ''' </summary>
    Function GetBCDStr(ByVal bcd() As Byte, ByVal length As Integer, ByVal index As Integer) As String
        Dim a1(length - 1) As Byte
        Array.Copy(bcd, index, a1, 0, a1.Length)
        Dim str As String = BitConverter.ToString(a1)
        str = str.Replace("-", "")
        Return str
    End Function


    ''' <summary>
    ''' Here length is a character count: a longer hex string keeps its left part and a shorter one
    ''' is left-padded with zeros, e.g. {&amp;H12, &amp;H34} gives "001234" for 6 and "123" for 3.
    ''' Nothing yields an empty string.
    ''' </summary>
    Function GetBCDStr(ByVal bcd() As Byte, ByVal length As Integer) As String
        If (bcd Is Nothing) Then Return ""
        Dim str As String = BitConverter.ToString(bcd)
        str = str.Replace("-", "")
        If (str.Length > length) Then
            Return Strings.Left(str, length)
        End If

        Return Microsoft.VisualBasic.StrDup(length - str.Length, "0") & str
    End Function


    ''' <summary>
    ''' Pads on the right with "F" and parses each character as hex, e.g. "123" with length 6 gives
    ''' {&amp;H12, &amp;H3F, &amp;HFF}; truncation still keeps the rightmost characters.
    ''' </summary>
    Public Function GetBCDArrayAfF(ByVal s As String, ByVal length As Integer) As Byte()
        Dim result(length \ 2 - 1) As Byte
        Dim temp As Byte
        Try
            If s.Length > length Then
                s = Right(s, length)
            End If
            s = s & Microsoft.VisualBasic.StrDup(length - s.Length, "F")
            For i As Integer = 0 To length - 1
                Dim num As Byte = Convert.ToByte(Mid(s, i + 1, 1), 16)
                If i Mod 2 <> 0 Then
                    temp = temp + num
                    result(i \ 2) = temp '放入result数组
                Else
                    temp = num
                    temp <<= 4
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetBCDArrayAfF")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Pads on the right with "0" and accepts decimal digits only, e.g. "123" with length 6 gives
    ''' {&amp;H12, &amp;H30, &amp;H00}.
    ''' </summary>
    Public Function GetBCDArrayAf(ByVal s As String, ByVal length As Integer) As Byte()
        Dim result(length \ 2 - 1) As Byte
        Dim temp As Byte
        Try
            If s.Length > length Then
                s = Right(s, length)
            End If
            s = s & Microsoft.VisualBasic.StrDup(length - s.Length, "0")
            For i As Integer = 0 To length - 1
                Dim num As Byte = CByte(Mid(s, i + 1, 1))
                If i Mod 2 <> 0 Then
                    temp = temp + num
                    result(i \ 2) = temp '放入result数组
                Else
                    temp = num
                    temp <<= 4
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetBCDArrayAf")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Same packing as the String GetBCDArray overload: left zero padding and decimal digits only.
    ''' </summary>
    Public Function GetBCDArrayBf(ByVal s As String, ByVal length As Integer) As Byte()
        Dim result(length \ 2 - 1) As Byte
        Dim temp As Byte
        Try
            If s.Length > length Then
                s = Right(s, length)
            End If
            s = Microsoft.VisualBasic.StrDup(length - s.Length, "0") & s
            For i As Integer = 0 To length - 1
                Dim num As Byte = CByte(Mid(s, i + 1, 1))
                If i Mod 2 <> 0 Then
                    temp = temp + num
                    result(i \ 2) = temp '放入result数组
                Else
                    temp = num
                    temp <<= 4
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetBCDArrayBf")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Left zero padding, but each character is parsed as hex, so "ABC" with length 4 gives
    ''' {&amp;H0A, &amp;HBC}.
    ''' </summary>
    Public Function GetBcdArrayHex(ByVal s As String, ByVal length As Integer) As Byte()
        Dim result(length \ 2 - 1) As Byte
        Dim temp As Byte
        Try
            If s.Length > length Then
                s = Right(s, length)
            End If
            s = Microsoft.VisualBasic.StrDup(length - s.Length, "0") & s
            For i As Integer = 0 To length - 1
                Dim num As Byte = Convert.ToByte(Mid(s, i + 1, 1), 16)
                If i Mod 2 <> 0 Then
                    temp = temp + num
                    result(i \ 2) = temp '放入result数组
                Else
                    temp = num
                    temp <<= 4
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetBcdArrayHex")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' 把bcd码转化为数字
    ''' </summary>
    Public Function ConvertBcdToUInt(ByVal bcd As Byte()) As ULong
        ' The bytes are printed as hex and the text is read as a decimal number, so {&H12, &H34}
        ' yields 1234; a nibble above 9 makes CULng throw, which is not caught here.
        Dim str As String = BitConverter.ToString(bcd)
        str = str.Replace("-", "")
        Return CULng(str)

    End Function

    ''' <summary>
    ''' 把bcd码转化为数字
    ''' </summary>
    Public Function ConvertBcdToUIntSe(ByVal data As Byte(), ByVal startIndex As Integer, ByVal len As Integer) As ULong
        Dim b(len - 1) As Byte
        Array.Copy(data, startIndex, b, 0, len)
        ' The slice is stored lowest-order byte first, so reversing it before printing turns
        ' {&H34, &H12} into "1234" and 1234.
        Array.Reverse(b)
        Dim str As String = BitConverter.ToString(b)
        str = str.Replace("-", "")
        Return CULng(str)

    End Function

    ''' <summary>
    ''' 把bcd码转化为数字
    ''' </summary>
    Public Function ConvertBcdToUInt(ByVal data As Byte(), ByVal startIndex As Integer, ByVal len As Integer) As ULong
        Dim b(len - 1) As Byte
        ' Unlike ConvertBcdToUIntSe the slice is read in stored order, so {&H12, &H34} yields
        ' 1234.
        Array.Copy(data, startIndex, b, 0, len)
        Dim str As String = BitConverter.ToString(b)
        str = str.Replace("-", "")
        Return CULng(str)

    End Function

End Module
