' Reads one overtime-driving record from a buffer: an 18-byte licence ID, then start and end times
' of 5 BCD bytes each. It advances the caller's ByRef index so that records can be read one after
' another.
Imports NetLibrary

Namespace GBPlatform
Public Class ClassTrackRecorderSingleDriverOverTime
    ''' <summary>
    ''' 驾驶证号码，18字节字符串
    ''' </summary>
    Public Property DriverID As String

    ''' <summary>
    ''' 开始超时驾驶时间
    ''' </summary>
    Public Property StartTime As DateTime
    ''' <summary>
    ''' 结束超时驾驶时间
    ''' </summary>
    Public Property EndTime As DateTime


    Function FromBytes(data() As Byte, ByRef i As Integer) As Boolean
        '证件号码字符串，共18字节
        Me.DriverID = ModuleString.GetStringFromByteArray(data, 18, i)
        i += 18
        ''时间信息，每字节两位bcd码
        Me.StartTime = ModuleGB.CmdGetTrackRecorderClock(data, i, 5)
        ' Example: starting at i = 0, the ID covers bytes 0 to 17, StartTime 18 to 22 and EndTime
        ' 23 to 27, leaving i = 28.
        i += 5
        ''时间信息，每字节两位bcd码
        Me.EndTime = ModuleGB.CmdGetTrackRecorderClock(data, i, 5)
        i += 5
    End Function


End Class
End Namespace
