''' <summary>
''' Holds three byte enums. The command codes run from &amp;H1 to &amp;H9 and from &amp;H10 to
''' &amp;H16, and where a reply exists it is one above its request, as with &amp;H14 and &amp;H15.
''' The other two are an online-vehicle filter and a result code.
''' </summary>
Public Enum EnumQJLEDCmd As Byte
    LED平台发送透传命令给GPS = &H1
    LED平台发送透传命令给GPS确认 = &H2
    GPS平台收到透传数据给LED平台 = &H3
    GPS平台收到透传数据给LED平台的确认 = &H4
    LED平台获取在线车辆列表 = &H5
    LED平台获取在线车辆列表的回复 = &H6
    GPS平台返回在线车辆列表给LED平台 = &H7
    GPS平台返回在线车辆列表给LED平台的回复 = &H8
    GPS平台发送车辆实时在线信息到LED平台 = &H9

    LED平台申请登录 = &H10
    LED平台申请登录回复 = &H11
    LED平台发送的心跳包 = &H12

    GPS平台发送车辆ACC状态更新到LED平台 = &H13
    LED平台发送ACCON请求 = &H14
    LED平台发送ACCON请求的回复 = &H15
    GPS平台发送车辆ACC状态列表到LED平台 = &H16
End Enum
#Region "enumQJLedGetOnline"
Public Enum EnumQJLedGetOnline As Byte
    获取全部车辆 = 0
    获取在线启动车辆 = 1
End Enum
#End Region

#Region "EnumQJLedResult"
''' <summary>
''' Here 成功 is 0, the reverse of AndroidUdpClient.EnumResult.
''' </summary>
Public Enum EnumQJLedResult As Byte
    成功 = 0
    失败 = 1
End Enum
#End Region
