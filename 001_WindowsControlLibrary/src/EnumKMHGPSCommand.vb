''' <summary>
''' Top-level command codes, each set explicitly, from &amp;HA0 to &amp;HEE.
''' </summary>
Public Enum EnumKMHGPSCommand
    链路命令 = &HA0
    GPS数据包 = &HDA
    SMS命令 = &HCA
    控制命令 = &HCC
    错误代码 = &HEE
End Enum
