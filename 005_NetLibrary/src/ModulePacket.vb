''' <summary>
''' Byte packing for the protocols (JT/T 808-style GB platform, Modbus, the LED cards). Values are
''' big-endian, most significant byte first; names ending in L are little-endian. index is ByVal:
''' callers move it on themselves. The 32-bit pair ConvertInt32ToArray/GetInt32FromByteArray is
''' CommonDll.ModulePublic's, and ConvertHexStringToArray1 is ModuleHex's.
''' </summary>
Public Module ModulePacket

    ''' <summary>
    ''' Low 16 bits, high byte first: &amp;H1234 gives {&amp;H12, &amp;H34}, -1 gives {&amp;HFF, &amp;HFF}.
    ''' </summary>
    Public Function ConvertShortToArray(para As Integer) As Byte()
        Dim backBytes(1) As Byte
        backBytes(0) = (para >> 8) And &HFF
        backBytes(1) = para And &HFF
        Return backBytes
    End Function

    Public Function GetShortFromByteArray(recBytes As Byte(), index As Integer) As UShort
        Return CUShort((CInt(recBytes(index)) << 8) + recBytes(index + 1))
    End Function

    Public Function GetShortFromByteArrayL(recBytes As Byte(), index As Integer) As UShort
        Return CUShort((CInt(recBytes(index + 1)) << 8) + recBytes(index))
    End Function

    Public Function GetWordFromByte(recBytes As Byte(), index As Integer) As UShort
        Return GetShortFromByteArray(recBytes, index)
    End Function

    Public Function GetDWordFromByte(recBytes As Byte(), index As Integer) As UInteger
        Dim value As UInteger = 0
        For i As Integer = 0 To 3
            value = (value << 8) Or recBytes(index + i)
        Next
        Return value
    End Function

    Public Function GetUInt32FromByteArray(recBytes As Byte(), index As Integer) As UInt32
        Return GetDWordFromByte(recBytes, index)
    End Function

    Public Function GetDWordFromByteUlong(recBytes As Byte(), index As Integer) As ULong
        Return GetDWordFromByte(recBytes, index)
    End Function

    ''' <summary>
    ''' 8 bytes, high byte first (the UTC seconds of the GB platform).
    ''' </summary>
    Public Function GetLongFromByte(recBytes As Byte(), index As Integer) As ULong
        Return GetULongFromByteB(recBytes, index)
    End Function

    Public Function GetULongFromByteB(recBytes As Byte(), index As Integer) As UInt64
        Dim value As UInt64 = 0
        For i As Integer = 0 To 7
            value = (value << 8) Or recBytes(index + i)
        Next
        Return value
    End Function

    Public Function GetULongFromByteL(recBytes As Byte(), index As Integer) As ULong
        Dim value As ULong = 0
        For i As Integer = 7 To 0 Step -1
            value = (value << 8) Or recBytes(index + i)
        Next
        Return value
    End Function

    ''' <summary>
    ''' 8 bytes, high byte first.
    ''' </summary>
    Public Function ConvertLongToArray(para As ULong) As Byte()
        Dim backBytes(7) As Byte
        For i As Integer = 0 To 7
            backBytes(i) = (para >> (8 * (7 - i))) And &HFFUL
        Next
        Return backBytes
    End Function

    Public Function ConvertLongToArray(para As Long) As Byte()
        Return ConvertLongToArray(BitConverter.ToUInt64(BitConverter.GetBytes(para), 0))
    End Function

    ''' <summary>
    ''' A ULong plus a signed value is a Decimal in Visual Basic (flag words built that way): its 8
    ''' bytes, as for a ULong.
    ''' </summary>
    Public Function ConvertLongToArray(para As Decimal) As Byte()
        Return ConvertLongToArray(CULng(para))
    End Function

    ''' <summary>
    ''' An Integer (a 4-byte ID) gives its 4 bytes, high byte first.
    ''' </summary>
    Public Function ConvertLongToArray(para As Integer) As Byte()
        Return CommonDll.ModulePublic.ConvertInt32ToArray(para)
    End Function

    ''' <summary>
    ''' 8 bytes, low byte first.
    ''' </summary>
    Public Function ConvertLongToArrayL(para As UInt64) As Byte()
        Dim backBytes As Byte() = ConvertLongToArray(para)
        Array.Reverse(backBytes)
        Return backBytes
    End Function

    ''' <summary>
    ''' The IEEE single, low byte first.
    ''' </summary>
    Public Function ConvertSingleToArrayL(para As Single) As Byte()
        Dim backBytes As Byte() = BitConverter.GetBytes(para)
        If Not BitConverter.IsLittleEndian Then Array.Reverse(backBytes)
        Return backBytes
    End Function

    ''' <summary>
    ''' The value (degrees already times 10^6) rounded to an Integer, as 4 bytes high byte first.
    ''' </summary>
    Public Function ConvertDoubleToArray(para As Double) As Byte()
        Return CommonDll.ModulePublic.ConvertInt32ToArray(CInt(para))
    End Function

    ''' <summary>
    ''' Degrees to millionths of a degree: 31.234567 gives 31234567.
    ''' </summary>
    Public Function ConvertJWDToInteger(jwd As Double) As Integer
        Return CInt(Math.Round(jwd * 1000000))
    End Function

    ''' <summary>
    ''' Text that is empty or not a number gives 0.
    ''' </summary>
    Public Function ConvertStringToDouble(s As String) As Double
        Dim result As Double = 0
        If Double.TryParse(s, result) Then Return result
        Return 0
    End Function

    ''' <summary>
    ''' "192.168.1.10" gives {192, 168, 1, 10}.
    ''' </summary>
    Public Function ConvertIPStrToArr(ip As String) As Byte()
        Dim parts As String() = Trim(ip).Split("."c)
        Dim backBytes(3) As Byte
        For i As Integer = 0 To 3
            backBytes(i) = CByte(parts(i))
        Next
        Return backBytes
    End Function

    Public Function GetIpStrFromArr(recBytes As Byte(), index As Integer) As String
        Return String.Format("{0}.{1}.{2}.{3}", recBytes(index), recBytes(index + 1), recBytes(index + 2), recBytes(index + 3))
    End Function

End Module
