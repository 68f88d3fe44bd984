' Command bytes, dispatch-call replies and setting replies for a terminal protocol. Two command
' bytes carry two names each: &H14 for registration and &HBC for alarm packets and cancel-alarm or
' oil-circuit commands.
Namespace TordaTor
#Region "2.3	命令字说明"
    ''' <summary>
    ''' 命令字说明
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumCommand As Byte
        设备注册包 = &H14
        要求注册 = &H14
        定位点名 = &HE
        电召命令 = &H1E
        经纬度包 = &H25
        报警包 = &HBC
        取消报警_切断油电_恢复油电 = &HBC
        超速限制设置 = &H33
        疲劳驾驶设置 = &H43
        检测时间设置 = &H39
        有效设置 = &H45
        '40个字节包 一般没有MN号，04表示冗余脉冲的当前数
        设备版本 = &H2A
        GPRS模块序列号 = &H2D
        ' MN+协议版本号2个字节+SIM卡的长度+SIM卡的ICCID
        ' ' 20个字节包，两个字节协议版本号，一个字节SIM卡长度 + SIM卡的ICCID
        同步包 = &HF4
        设备编码设置 = &H31
        IP端口设置 = &H36
        '13个字节包,终端返回 IP和端口校验位，经纬度
        命令号码设置 = &H1B
        短信中心设置 = &H3B
        控制中心设置 = &H3C
        本机号码设置 = &H3E
        监听 = &HFC
        下发GPRS短信 = &HB
        设备重启 = &HFF
    End Enum
#End Region


#Region "2.4 电召命令应答"
    ''' <summary>
    ''' The dispatch-call reply codes run 0 to 3.
    ''' </summary>
    Public Enum EnumDianZhaoResult As Byte
        终端收到电召信息 = 0
        车辆熄火 = 1
        车辆抢答 = 2
        车辆放弃 = 3
    End Enum
#End Region


#Region "2.5 超速限制设备与参数设置应答"
    ''' <summary>
    ''' Codes 0 to 4 report errors in a setting reply. &amp;H20, &amp;H30 and &amp;H40 confirm
    ''' cancelling an alarm, cutting the oil circuit and restoring it.
    ''' </summary>
    Public Enum EnumResult As Byte
        成功 = &H0
        校验错误 = &H1
        长度错误 = &H2
        不支持此命令 = &H3
        长度过长 = &H4
        '取消报警
        取消报警成功 = &H20
        '切断油电
        切断油电成功 = &H30
        '恢复油电
        恢复油电成功 = &H40

    End Enum
#End Region
End Namespace
