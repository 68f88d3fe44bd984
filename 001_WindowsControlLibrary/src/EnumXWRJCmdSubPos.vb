''' <summary>
''' Each 应答 code is its request with bit &amp;H80 set, so &amp;H1 pairs with &amp;H81.
''' </summary>
Public Enum EnumXWRJCmdSubPos As Byte
#Region "定位监控应答"
    定时上传应答 = &H81
    定次上传应答 = &H83
    监控取消应答 = &H84

    定时监控设置 = 1
    定次监控设置 = 3
    监控取消 = 4
#End Region
    登陆请求 = &H86
End Enum
