' Parses text of hexadecimal byte values into byte arrays in four layouts: dash-separated,
' unseparated pairs, comma-separated and space-separated. The unseparated form is rewritten into
' the dash form and parsed by ConvertHexStringToArray.
Imports CommonDll


Public Module ModuleHex

    ''' <summary>
    ''' ConvertHexStringToArray
    ''' </summary>
    ''' <param name="hexStr">16进制字节，用-隔开</param>
    Public Function ConvertHexStringToArray(ByVal hexStr As String) As Byte()
        ' Text without any dash returns Nothing, even a single valid byte such as "AB".
        If Not hexStr.Contains("-") Then Return Nothing
        Dim f(0) As String
        f(0) = "-"
        ' Empty entries are dropped, so "01--02" yields two bytes; an invalid token makes
        ' Convert.ToByte throw, and that is not caught here.
        Dim srcArray As String() = hexStr.Split(f, StringSplitOptions.RemoveEmptyEntries)
        Dim result(srcArray.Length - 1) As Byte
        Dim i As UInteger = 0
        While i < srcArray.Length
            result(i) = Convert.ToByte(srcArray(i), 16)
            i += 1UI
        End While
        Return result
    End Function

    Public Function ConvertHexStringToArray1(ByVal hexStr As String) As Byte()
        Dim s As String = String.Empty
        ' Characters are taken in pairs from 1-based positions, so an odd trailing character is
        ' dropped; "0A1B" becomes "0A-1B" and {&H0A, &H1B}. A two-character input has no dash
        ' after trimming and so returns Nothing.
        For i As Integer = 1 To hexStr.Length - 1 Step 2
            s &= Mid(hexStr, i, 2) & "-"
        Next
        If s.Length = 0 Then Return Nothing
        s = Strings.Left(s, s.Length - 1)
        Return ConvertHexStringToArray(s)
    End Function


    Public Function ConvertHexStringToArray2(ByVal hexStr As String) As Byte()
        ' No empty entries are removed, so every comma-separated token, including an empty one,
        ' must parse as hex or the call throws.
        Dim srcArray As String() = hexStr.Split(","c)
        Dim result(srcArray.Length - 1) As Byte    '数组初始化
        Dim index As Integer = 0               '开始下标 = 0
        For Each ba As String In srcArray
            result(index) = Convert.ToByte(ba, 16) '16进制转10进制
            index += 1
        Next
        Return result

    End Function

    Public Function ConvertHexStringToArray3(ByVal hexStr As String) As Byte()
        Try
            ' Split on single spaces; any parse failure is logged with the input text and Nothing
            ' is returned.
            Dim srcArray As String() = hexStr.Split(" "c)
            Dim result(srcArray.Length - 1) As Byte
            Dim i As Integer = 0
            For Each s As String In srcArray
                result(i) = Convert.ToByte(s, 16)
                i += 1
            Next
            Return result
        Catch ex As Exception
            ClassMyLog.WriteException(ex, hexStr)
        End Try
        Return Nothing
    End Function

End Module
