''' <summary>
''' 分辨率
''' </summary>
''' <remarks></remarks>
Public Enum EnumResolution As Byte
    无 = 0
    R320_240 = 1
    R640_480 = 2
    R800_600 = 3
    R1024_768 = 4
    ''' <summary>
    ''' Values 5 to 8 follow the 4:3 sizes 1 to 4 and carry the video format name after their pixel
    ''' size.
    ''' </summary>
    R176_144_QCIF = 5
    R352_288_CIF = 6
    R704_288_HALFD1 = 7
    R704_576_D1 = 8
End Enum

''' <summary>
''' 指令源
''' </summary>
''' <remarks></remarks>
Public Enum EnumCmdSrc As Byte
    无 = 0
    实时监控 = 1
    轨迹回放 = 2
    统计报表 = 3
    导航 = 4
    短信查车 = 5
    路线查车 = 6
    其他1 = 7
    其他2 = 8
    手动定位 = 9
End Enum
