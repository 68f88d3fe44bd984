''' <summary>
''' Requests and their 应答 replies share one byte enum. Reply codes are set one by one because their
''' offset from the request varies, for example 设置超速 is &amp;HE while 设置超速应答 is &amp;H8D.
''' </summary>
Public Enum EnumXWRJCmdSubPARA As Byte
    设置呼叫限制 = &H2
    配置报警器
    设置GPRS初始参数 = &H8
    设置超速 = &HE
    设置区域
    复位
    监听 = &H17
    设置行车路线 = &H1C
    自检
    停车超时报警 = &H21
    驾驶超时
    查询版本信息 = &H27
    修改总里程 = &H2D
#Region "参数查询与设置应答"

    设置呼叫限制应答 = &H83
    配置报警器应答

    登陆请求 = &H86

    设置GPRS初始参数应答 = &H87
    设置超速应答 = &H8D
    设置区域应答
    复位应答
    监听应答 = &H97
    设置行车路线应答 = &H9B
    自检应答 = &H92
    停车超时报警应答 = &HB1
    驾驶超时应答
    查询版本信息应答 = &HAD
    修改总里程应答 = &HBD
#End Region
End Enum
