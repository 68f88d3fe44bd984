' Command codes for the LordaVo protocol. A member without a value takes the previous value plus
' one.
Namespace LordaVo
''' <summary>
''' For example, 断油断电 is &amp;H31, 监听 is &amp;H39, and the last member is &amp;H81.
''' </summary>
Public Enum EnumLordaVoCommand
    测试网络连接状态 = &H0
    上传接收到正确命令的确认信息 = &H10
    非压缩的定位信息
    压缩的定位信息
    短消息
    上传接收到错误命令的信息格式
    紧急报警信息 = &H17
    车台向控制中心发送点名定位信息
    车台向控制中心上传盲区补偿数据包 = &H1A
    '控制中心命令号
    参数应答 = &H22
    '命令格式：类型：1BYTE  长度：2BYTE
    '命令格式：类型：1BYTE  长度：4BYTE
    设置时间间隔 = &H30
    断油断电
    下发短消息
    修改固定短消息
    设置车台发送对象的IP地址
    设置车台ID号码
    设置允许通话号码 = &H37
    点名
    监听
    设置超速报警门限
    控制中心设置车台发送数据格式命令 = &H3F
    参数查询 = &H4A
    '命令：类型：1BYTE   长度：1BYTE
    下发确认信息 = &H60
    '命令格式：类型：1BYTE   长度：1BYTE+数据

    透明传输 = &H80
    黄工透传板
End Enum
End Namespace
