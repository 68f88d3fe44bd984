Imports WindowsControlLibrary.GBPlatform

Namespace GBPlatform


    ''' <summary>
    ''' 每个018终端下发提交
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumZenvodexSubMsgId As Byte
        服务器查询终端状态信息指令 = &H0

        终端通电时间待执行值 = &H1

        终端断电时间待执行值 = &H2

        终端每日自动通断电执行 = &H3
        温度控制参数 = &H4

        温度 = &H5
        湿度 = &H6
        环境参数 = &H7

        ''' <summary>
        ''' IDs &amp;H0 to &amp;H4 match EnumZenvodexControlSubMsgId, but from &amp;H5 upward the two
        ''' differ: &amp;H5 is 温度 here and 立即停止动作 there. Convert between the two enums by name, not
        ''' by value.
        ''' </summary>
        AD模拟量 = &H8
        电表统计 = &H9
        水表统计 = &HA
        基站 = &HB

        信号强度 = &HC
        电池剩余电量 = &HD

    End Enum

    ''' <summary>
    ''' 每个018终端下发提交
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumZenvodexControlSubMsgId As Byte
        服务器查询终端状态信息指令 = &H0
        终端通电时间待执行值 = &H1
        终端断电时间待执行值 = &H2
        终端每日自动通断电执行 = &H3
        温度控制参数 = &H4
        立即停止动作 = &H5
    End Enum

    ''' <summary>
    ''' 温度控制器控制
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumZenvodexTempControlMode As Byte
        超过设置温度值控制器断电 = &H4
        低于设置温度值控制器断电 = &H3
        超过设置温度值控制器通电 = &H2
        低于设置温度值控制器通电 = &H1
        无设置 = &H0

    End Enum

    ''' <summary>
    ''' 立即停止动作
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumZenvodexStopType As Byte
        无动作 = &H0
        停止通电 = &H1
        停止断电 = &H2
    End Enum


End Namespace
