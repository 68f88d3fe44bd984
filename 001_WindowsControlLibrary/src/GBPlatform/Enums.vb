' Codes for position-report modes, meter command and reply pairs with their result byte, external
' device types, and advertisement properties and formats; every member is given an explicit value.
Namespace GBPlatform
    Public Enum EnumGBPositonUpType As Integer
        定时汇报 = 0
        定距汇报 = 1
        定时和定距汇报 = 2
    End Enum
    Public Enum EnumGBPositonUpType2 As Integer
        根据ACC状态 = 0
        根据登录状态和ACC状态 = 1
    End Enum
    ''' <summary>
    ''' Each reply code is its request code plus 128 (bit 7 set): 司机签到 1 becomes 司机签到回复 129, and
    ''' 远程调价下发 10 becomes 138.
    ''' </summary>
    Public Enum EnumGBExternalDeviceCmdQDHX As UShort
        计价器状态 = 0
        计价器状态回复 = 128
        司机签到 = 1
        司机签到回复 = 129
        单笔营运数据上报 = 2
        单笔营运数据上报回复 = 130
        单笔补偿营运数据上报 = 3
        单笔补偿营运数据上报回复 = 131

        远程调价下发 = 10
        远程调价下发回复 = 138


    End Enum

    Public Enum EnumGBExternalDeviceResultQDHX As Byte
        接收成功 = 0
        校验失败 = 1
        其他错误 = 2
    End Enum
    Public Enum EnumExternalDeviceType As Byte
        ISU = 0
        通信模块 = 1
        计价器 = 2
        出租汽车安全模块 = 3
        PSQ显示屏 = 4
        智能顶灯 = 5
        服务评价器_后排 = 6
        摄像装置 = 7
        卫星定位设备 = 8
        液晶LCD多媒体屏 = 9
        ISU人机交互设备 = 16
        服务评价器_前排 = 17
    End Enum

    Public Enum EnumAdvExtProperty As Byte
        存储位置 = 1
        提示信息播放间隔 = 2
        提示信息播放次数 = 3
    End Enum
    Public Enum EnumAdvType As Byte
        TTS格式 = 0
        AMBE格式 = 1
        提示信息 = 2
    End Enum

End Namespace
