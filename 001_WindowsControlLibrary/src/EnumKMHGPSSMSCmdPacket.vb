''' <summary>
''' SMS sub-commands with the explicit codes &amp;H10, &amp;H11 and &amp;H12.
''' </summary>
Public Enum EnumKMHGPSSMSCmdPacket
    向车载台发送短信 = &H10
    设置车载台显示屏预设短信 = &H11
    设置车载台预设电话列表 = &H12
End Enum
