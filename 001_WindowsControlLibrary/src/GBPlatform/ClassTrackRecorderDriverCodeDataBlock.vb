' Converts a driver code and its licence ID to and from a byte layout: three BCD bytes of code at
' offset 0, then the ID text from offset 3. ToBytes and FromBytes use the same offsets, and both
' log failures instead of throwing.
Imports NetLibrary
Imports CommonDll.ClassMyLog

Namespace GBPlatform
Public Class ClassTrackRecorderDriverCodeDataBlock
    ''' <summary>
    ''' 驾驶员代码
    ''' </summary>
    Public Property DriverCode As String
    ''' <summary>
    ''' 驾驶员代码对应的驾驶证ID
    ''' </summary>
    Public Property DriverID As String
    ''' <summary>
    ''' 生成发送数据byte数组
    ''' </summary>
    Function ToBytes() As Byte()
        ' Indices 0 to 20 give 21 bytes: 3 for the code and 18 for the ID, with unused bytes left
        ' zero.
        Dim bytes(20) As Byte
        Try

            Dim i As Integer = 0
            Dim bcd() As Byte = GetBCDArray(Me.DriverCode, 6, "")
            Array.Copy(bcd, 0, bytes, i, bcd.Length)
            ' Six BCD digits at two per byte fill offsets 0 to 2, so the ID starts at 3.
            i += 3
            Dim s() As Byte = ModuleString.ConvertStringToArray(Me.DriverID)
            ' If the converted ID is longer than the 18 bytes left, Array.Copy throws and the
            ' buffer comes back without the ID.
            Array.Copy(s, 0, bytes, i, s.Length)
            i += 3

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdBatchDriverCode")
        End Try
        Return bytes
    End Function
    Function FromBytes(data() As Byte) As Boolean
        Try
            Dim i As Integer = 0
            Dim code(2) As Byte
            ' A buffer shorter than 3 bytes makes this copy throw, so the method returns False.
            Array.Copy(data, i, code, 0, code.Length)
            Me.DriverCode = GetBCDStr(code, 6)
            i += 3
            Me.DriverID = ModuleString.GetStringFromByteArray(data, 18, i)
            Return True
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderDriverCode")
            Return False
        End Try
    End Function
End Class
End Namespace
