Namespace TerminalWorkSheet
    ''' <summary>
    ''' 工作单有效性枚举
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumIsWorkSheetEnabled As Byte
        有效 = &H0
        无效
    End Enum

    ''' <summary>
    ''' GPS 工作状态枚举
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGpsWorkStateForWorkSheet As Byte
        常开 = &H0
        常关
        ''' <summary>
        ''' Implicit values continue from &amp;H0, so GPS不开 is 2 and 保留 is 3.
        ''' </summary>
        GPS不开
        保留
    End Enum


    ''' <summary>
    ''' 终端断电GPS定位方式
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumPowerOffForWorkSheet As Byte
        定时 = &H0
        GPS定位成功 = &H1
        GPRS登陆服务器成功 = &H2
        保留 = &H3
    End Enum
End Namespace
