''' <summary>
''' A JT/T 809 platform-link frame as the test reads it: 5B, escaped (header, body, CRC-16/CCITT
''' with initial FFFF, high byte first), 5D; the 22-byte header is length, serial, message id,
''' centre id, version (3), encryption flag, key. 5B/5A/5D/5E travel as 5A 01/5A 02/5E 01/5E 02.
''' </summary>
Public Class Jt809Msg
    ''' <summary>
    ''' The length of the whole unescaped frame, flags and CRC included, as read from header bytes 0
    ''' to 3.
    ''' </summary>
    Public Length As Long
    Public Serial As Long
    Public MsgId As Integer
    Public CenterId As Long
    Public Encrypted As Boolean
    ''' <summary>
    ''' Bytes 18 to 21 of the header, read high byte first.
    ''' </summary>
    Public Key As UInteger
    Public Body As Byte()
    ''' <summary>
    ''' True when the CRC of the unescaped header and body matches the two bytes before the end
    ''' flag.
    ''' </summary>
    Public CrcOk As Boolean
End Class

Public NotInheritable Class Jt809
    ''' <summary>The body scrambling of JT/T 809 with the constants M1, IA1, IC1 the two platforms agree on.</summary>
    Public Shared Function Scramble(key As UInteger, data As Byte(), Optional m1 As UInteger = 10000000, Optional ia1 As UInteger = 20000000, Optional ic1 As UInteger = 30000000) As Byte()
        ' A zero key is replaced by 1 as the seed.
        Dim k As ULong = If(key = 0, 1UL, key)
        Dim out(data.Length - 1) As Byte
        For i As Integer = 0 To data.Length - 1
            ' Each byte advances k = IA1 * (k mod M1) + IC1, kept to 32 bits, and is XORed with
            ' bits 20 to 27 of k. With key 1, k = 20000000 + 30000000 = 50000000 and 50000000 >>
            ' 20 = 47, so the first byte is XORed with 0x2F. Because this is an XOR, the same call
            ' decrypts.
            k = (CULng(ia1) * (k Mod m1) + ic1) And &HFFFFFFFFUL
            out(i) = data(i) Xor CByte((k >> 20) And &HFF)
        Next
        Return out
    End Function

    ''' <summary>
    ''' CRC-16 with polynomial 0x1021, initial value FFFF, most significant bit first, and no final
    ''' XOR.
    ''' </summary>
    Public Shared Function Crc16(data As Byte()) As Integer
        Dim crc As Integer = &HFFFF
        For Each b In data
            crc = crc Xor (CInt(b) << 8)
            For i As Integer = 1 To 8
                crc = If((crc And &H8000) <> 0, ((crc << 1) Xor &H1021) And &HFFFF, (crc << 1) And &HFFFF)
            Next
        Next
        Return crc
    End Function

    Public Shared Function Frame(msgId As Integer, serial As Long, centerId As Long, body As Byte(), Optional encryptKey As UInteger = 0, Optional encrypted As Boolean = False) As Byte()
        Dim sent As Byte() = If(encrypted, Scramble(encryptKey, body), body)
        ' The length field is computed from the unescaped sizes; the header is followed by version
        ' bytes 1, 2, 15, the encryption flag and the key.
        Dim content = Cat(DW(1 + 22 + sent.Length + 2 + 1), DW(serial), W(msgId), DW(centerId), {1, 2, 15}, {CByte(If(encrypted, 1, 0))}, DW(encryptKey), sent)
        ' The CRC covers the header and body before escaping and is appended high byte first.
        content = Cat(content, W(Crc16(content)))
        Dim out As New List(Of Byte) From {&H5B}
        For Each b In content
            ' Escaping runs after the CRC, so the start and end flags never occur inside the
            ' frame.
            Select Case b
                Case &H5B : out.AddRange({&H5A, 1})
                Case &H5A : out.AddRange({&H5A, 2})
                Case &H5D : out.AddRange({&H5E, 1})
                Case &H5E : out.AddRange({&H5E, 2})
                Case Else : out.Add(b)
            End Select
        Next
        out.Add(&H5D)
        Return out.ToArray
    End Function

    Public Shared Function Frames(stream As Byte()) As List(Of Jt809Msg)
        Dim r As New List(Of Jt809Msg)
        Dim i As Integer = 0
        While i < stream.Length
            If stream(i) <> &H5B Then
                i += 1
                Continue While
            End If
            Dim c As New List(Of Byte)
            i += 1
            ' Every 5D inside the frame was escaped, so the first bare 5D ends it.
            While i < stream.Length AndAlso stream(i) <> &H5D
                If stream(i) = &H5A OrElse stream(i) = &H5E Then
                    ' 5A 01 → 5B, 5A 02 → 5A, 5E 01 → 5D, 5E 02 → 5E.
                    c.Add(If(stream(i) = &H5A, If(stream(i + 1) = 1, CByte(&H5B), CByte(&H5A)), If(stream(i + 1) = 1, CByte(&H5D), CByte(&H5E))))
                    i += 2
                Else
                    c.Add(stream(i))
                    i += 1
                End If
            End While
            ' Steps past the end flag so that the outer loop looks for the next 5B.
            i += 1
            Dim a = c.ToArray
            Dim m As New Jt809Msg
            m.Length = (CLng(a(0)) << 24) + (CLng(a(1)) << 16) + (CLng(a(2)) << 8) + a(3)
            m.Serial = (CLng(a(4)) << 24) + (CLng(a(5)) << 16) + (CLng(a(6)) << 8) + a(7)
            m.MsgId = a(8) * 256 + a(9)
            m.CenterId = (CLng(a(10)) << 24) + (CLng(a(11)) << 16) + (CLng(a(12)) << 8) + a(13)
            ' Byte 17 follows the three version bytes at 14 to 16.
            m.Encrypted = a(17) = 1
            m.Key = CUInt((CLng(a(18)) << 24) + (CLng(a(19)) << 16) + (CLng(a(20)) << 8) + a(21))
            ' The body is everything between the 22-byte header and the 2 CRC bytes.
            m.Body = a.Skip(22).Take(a.Length - 24).ToArray
            m.CrcOk = Crc16(a.Take(a.Length - 2).ToArray) = a(a.Length - 2) * 256 + a(a.Length - 1)
            r.Add(m)
        End While
        Return r
    End Function
End Class
