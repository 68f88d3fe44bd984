''' <summary>
''' Link codes run from &amp;H1 to &amp;H6, with the two 芯跳 members at &amp;H5 and &amp;H6.
''' </summary>
Public Enum EnumKMHGPSLinkCmdPacket
    发送连接请求 = &H1
    接受连接请求
    连接请求被拒绝

    注销连接 = &H4

    芯跳检测
    芯跳检测回应
End Enum
