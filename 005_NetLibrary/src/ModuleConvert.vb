' Converts between booleans, bytes and Chinese yes/no text, maps a compass angle to one of eight
' Chinese direction names, and parses integers and low-bit-first binary strings. It also turns a
' degrees-and-minutes coordinate into decimal degrees and packs or unpacks 32-bit floats in
' big-endian order. The functions share no state, and the two float functions reverse each other.
Imports CommonDll

Public Module ModuleConvert
    ''' <summary>
    ''' 把布尔值转换为字节
    ''' </summary>
    ''' <param name="b"></param>
    ''' <returns></returns>
    Public Function ConvertBooleanToByte(b As Boolean) As Byte
        ' True maps to 1 and False to 0, matching ConvertByteToBoolean, so a round trip restores
        ' the value.
        Select Case b
            Case True
                Return 1
            Case False
                Return 0
            Case Else
                Return 0
        End Select

    End Function

    Public Function ConvertBooleanToYesNo(b As Boolean) As String
        Return IIf(b, "是", "否")
    End Function

    Public Function ConvertYesNoToBoolean(yn As String) As Boolean
        ' Only the exact text "是" yields True; "否", blanks, Nothing or any other text yield False.
        Return IIf(yn = "是", True, False)
    End Function

    Public Function ConvertByteToBoolean(b As Byte) As Boolean
        ' Only 1 reads as True; 0 and any other byte, such as 2 or 255, read as False.
        Select Case b
            Case 1
                Return True
            Case 0
                Return False
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' 获取方向字符
    ''' </summary>
    ''' <param name="vAngle"></param>
    ''' <returns></returns>
    Public Function GetFangXiang(vAngle As Int16) As String
        Dim s As String = ""

        Try

            ' Each range is roughly a 45-degree sector centred on a compass point, so 0 and 359
            ' both give north and 45 gives northeast; angles below 0 or above 359 match no case
            ' and return the empty string.
            Select Case vAngle
                Case 0 To 21
                    s = "正北"
                Case 22 To 67
                    s = "东北"
                Case 68 To 113
                    s = "正东"
                Case 114 To 157
                    s = "东南"
                Case 158 To 203
                    s = "正南"
                Case 204 To 247
                    s = "西南"
                Case 248 To 291
                    s = "正西"
                Case 292 To 337
                    s = "西北"
                Case 338 To 359
                    s = "正北"
            End Select
        Catch ex As Exception
            Call ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetFangXiang")
        End Try

        Return s
    End Function

    ''' <summary>
    ''' 把字符串转换为整数
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    Public Function ConvertStringToInt(s As String) As Integer

        ' Zero is also the failure result, so callers cannot tell "0" from unparsable text.
        If s Is Nothing OrElse s.Length = 0 Then Return 0

        If Not IsNumeric(s) Then
            Return 0
        Else
            ' IsNumeric also accepts values that CInt cannot hold, so "3000000000" gives 0,
            ' and fractions are rounded.
            Try
                Return CInt(s)
            Catch ex As OverflowException
                Return 0
            End Try
        End If

    End Function


    ''' <summary>
    ''' 二进制字符转整数 16位的二进制字符串转换为整数 
    ''' </summary>
    ''' <param name="s">
    '''  转换格式为：字符串左边为低位，右边为高位。
    ''' 例如：”1000“为整数1，”0100“为整数2  
    ''' </param>
    ''' <returns></returns>
    Public Function ConvertBinaryStrToInt64(s As String) As Int64
        Dim i As Integer
        Dim k0 As Byte = 0
        Dim iSum As Long = 0

        ' Character i carries weight 2^(i-1), so "0110" sums 0+2+4+0 = 6; a non-digit character
        ' makes CByte throw.
        For i = 1 To s.Length
            k0 = CByte(Mid(s, i, 1))
            iSum += Math.Pow(2, i - 1) * k0
        Next

        Return iSum
    End Function

    ''' <summary>
    ''' 把纬度转换为度
    ''' </summary>
    ''' <param name="lat"></param>
    ''' <returns></returns>
    Public Function ConvertDDMMToD(lat As Double) As Double
        Dim d1 As Double, d2 As Double
        ' CLng rounds before the integer division, so 3015.6 gives 3016 \ 100 = 30 degrees with
        ' 15.6 minutes left, and the result is 30 + 15.6/60 = 30.26.
        d1 = CLng(lat) \ 100
        d2 = lat - d1 * 100
        Return d1 + d2 / 60
    End Function

    ''' <summary>
    ''' 转换单精度浮点为大端序的字节数组
    ''' </summary>
    ''' <param name="f"></param>
    ''' <returns></returns>
    Public Function ConvertFloatToBytesBigEndian(f As Single) As Byte()
        ' On a little-endian machine 1.0 comes out as 00 00 80 3F and is reversed to 3F 80 00 00.
        Dim bytes As Byte() = BitConverter.GetBytes(f)
        ' 检查系统是否为小端序（Little Endian）
        If BitConverter.IsLittleEndian Then
            ' 如果是小端序，则反转字节数组以转换为大端序
            Array.Reverse(bytes)
        End If
        Return bytes
    End Function

    ''' <summary>
    ''' 从字节数组中按大端序提取浮点
    ''' </summary>
    ''' <param name="b"></param>
    ''' <param name="startIndex"></param>
    ''' <returns></returns>
    Public Function GetFloatFromBytesBigEndian(b As Byte(), startIndex As Integer) As Single
        Dim temp(3) As Byte
        ' Exactly four bytes from startIndex go into a separate buffer, so reversing never changes
        ' the caller's array; fewer than four remaining bytes make Array.Copy throw.
        Array.Copy(b, startIndex, temp, 0, 4)
        ' 检查系统是否为小端序（Little Endian）
        If BitConverter.IsLittleEndian Then
            ' 如果是小端序，则反转这4个字节
            Array.Reverse(temp)
        End If

        Return BitConverter.ToSingle(temp, 0)
    End Function

End Module
