Namespace GBPlatform
Public Class ClassTrackRecorderSpeedBlock
    ''' <summary>
    ''' 速度信息  0x000～0xFF, 十六进制数，代表 0 km/h ～255  km/h,单位km/h
    ''' </summary>
    Public Property CurrentSpeed As Byte
    ''' <summary>
    ''' 采集时间
    ''' </summary>
    Public Property CurrentTime As DateTime
    ''' <summary>
    ''' Each sample is 6 bytes, clock first then speed; i ends past it for the next read.
    ''' </summary>
    Function FromBytes(data() As Byte, ByRef i As Integer) As Byte
        Me.CurrentTime = ModuleGB.CmdGetTrackRecorderClock(data, i, 5)
        i += 5
        Me.CurrentSpeed = data(i)
        i += 1
    End Function
End Class
End Namespace
