''' <summary>
''' Check bytes of the terminal and platform protocols. A (bytes, start, count) range that "last is
''' crc" leaves out its last byte, the slot where the check byte sits.
''' </summary>
Public Module ModuleCRC

    ''' <summary>
    ''' XOR of every byte.
    ''' </summary>
    Public Function GetXorCrcBasic(data As Byte()) As Byte
        Dim crc As Byte = 0
        For Each b As Byte In data
            crc = crc Xor b
        Next
        Return crc
    End Function

    ''' <summary>
    ''' XOR of every byte but the last, which holds the check byte.
    ''' </summary>
    Public Function GetXorCrcLastIsCrc(data As Byte()) As Byte
        Return GetXorCrcLastIsCrc(data, 0, data.Length)
    End Function

    ''' <summary>
    ''' XOR of count bytes from start, leaving out the last of them (the check byte).
    ''' </summary>
    Public Function GetXorCrcLastIsCrc(data As Byte(), start As Integer, count As Integer) As Byte
        Dim crc As Byte = 0
        For i As Integer = start To start + count - 2
            crc = crc Xor data(i)
        Next
        Return crc
    End Function

    ''' <summary>
    ''' Sum of count bytes from start, modulo 256. lastIsCrc leaves out the last of them.
    ''' </summary>
    Public Function GetAddCrc(data As Byte(), lastIsCrc As Boolean, start As Integer, count As Integer) As Byte
        Dim sum As Integer = 0
        Dim last As Integer = start + count - 1
        If lastIsCrc Then last -= 1
        For i As Integer = start To last
            sum = (sum + data(i)) And &HFF
        Next
        Return CByte(sum)
    End Function

    ''' <summary>
    ''' CRC-16/CCITT, polynomial &amp;H1021, initial value &amp;HFFFF, no final XOR. The result is
    ''' {low byte, high byte}: callers put element 1 on the wire first.
    ''' </summary>
    Public Function CRC16CCITTFFFF(data As Byte()) As Byte()
        Dim crc As Integer = &HFFFF
        For Each b As Byte In data
            crc = crc Xor (CInt(b) << 8)
            For i As Integer = 0 To 7
                If (crc And &H8000) <> 0 Then
                    crc = ((crc << 1) Xor &H1021) And &HFFFF
                Else
                    crc = (crc << 1) And &HFFFF
                End If
            Next
        Next
        Return {CByte(crc And &HFF), CByte(crc >> 8)}
    End Function

End Module
