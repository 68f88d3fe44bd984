Namespace GBPlatform

    ''' <summary>
    ''' 操作代码
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumVoiceSubCmd As Byte
        获取终端对讲信息 = &H81
        获取终端对讲信息应答 = &H1

        修改终端对讲频道 = &H82
        修改终端对讲频道应答 = &H2

        修改对讲服务器地址 = &H83
        修改对讲服务器地址应答 = &H3

        修改终端频道锁定状态 = &H84
        修改终端频道锁定状态应答 = &H4

        修改终端监听频道 = &H85
        修改终端监听频道应答 = &H5

        关闭_开启对讲功能 = &H88
        关闭_开启对讲功能应答 = &H8
    End Enum

    ''' <summary>
    ''' 通用回复结果
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumVoiceSubCmdResult As Byte
        成功 = &H0
        失败 = &H1
        失败_频道号超出指定范围 = &H2
        失败_终端未处于0频道 = &H3
        失败_其他原因 = &H4
    End Enum

    ''' <summary>
    ''' 关闭对讲功能原因
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumVoiceOpenCloseMode As Byte
        开启对讲 = 0
        关闭对讲
        服务到期
    End Enum
End Namespace
