Imports NetLibrary

Namespace TerminalWorkSheet


''' <summary>
''' One slot of the sheet: a flag byte, a start time kept as four hex digits, and a two-byte work
''' time, packed into five bytes.
''' </summary>
Public Class ClassTerminalWorkSheetPoint
    Property PointIndex As Integer
    Property workProperty As New ClassTerminalWorkSheetProperty
    Property StartTime As String
    Property WorkTime As UShort


    Public Sub New()
        StartTime = "0001"
        WorkTime = 300
    End Sub

    Public Function ToBytes() As Byte()
        Dim re(4) As Byte

        Dim index As Integer = 0
        re(index) = workProperty.workSheetFlag
        index += 1


        ' StartTime must be four hex digits; "0830" gives bytes &H08 and &H30. A shorter or
        ' non-hex string throws here, because ToBytes has no handler.
        re(index) = Convert.ToByte(Mid(StartTime, 1, 2), 16)
        index += 1
        re(index) = Convert.ToByte(Mid(StartTime, 3, 2), 16)
        index += 1

        ' The last two bytes are written by ModulePacket.ConvertShortToArray; FromBytes reads them
        ' back with GetShortFromByteArray.
        Array.Copy(ModulePacket.ConvertShortToArray(WorkTime), 0, re, index, 2)

        Return re
    End Function

    ''' <summary>
    ''' 从数据字节数组中生成一个WORKPOINT，返回true说明是有效数据，反之是无效数据
    ''' </summary>
    ''' <param name="b"></param>
    ''' <returns></returns>
    Public Function FromBytes(b As Byte()) As Boolean
        Try
            ' Any five bytes are accepted, and bytes past the fifth are ignored. False comes only
            ' from a short array or an exception.
            If (b.Length < 5) Then
                Return False
            End If

            Dim index As Integer = 0
            workProperty = New ClassTerminalWorkSheetProperty
            workProperty.workSheetFlag = b(index)
            index += 1

            ' Each byte becomes two uppercase hex digits, so bytes &H08 and &H30 give "0830", the
            ' form ToBytes parses.
            StartTime = b(index).ToString("X2")
            index += 1
            StartTime &= b(index).ToString("X2")
            index += 1
            WorkTime = ModulePacket.GetShortFromByteArray(b, index)

            Return True
        Catch ex As Exception

        End Try
        Return False
    End Function

    Public Function ToBytesString() As String
        Return BitConverter.ToString(ToBytes()).Replace("-", "")
    End Function

    Public Function FromBytesString(bs As String) As Boolean
        Dim b As Byte() = ModuleString.ConvertStringToBinary(bs)
        Return FromBytes(b)
    End Function


End Class
End Namespace
