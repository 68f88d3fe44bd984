Namespace Mapx

    ''' <summary>
    ''' 区域形状
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumZoneShape As Byte
        多边形 = 0
        圆 = 1
    End Enum

    ''' <summary>
    ''' 区域类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumZoneType As Byte
        正常 = 0
        出发区域 = 1
        到达区域 = 2
        禁行区域 = 3
        作业区域 = 4
        考勤区域 = 5
        事件判定区域 = 6
        所有 = 99
    End Enum

End Namespace
