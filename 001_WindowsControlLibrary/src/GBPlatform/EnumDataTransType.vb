' Byte pass-through type codes; 串口2透传 follows 串口1透传 implicitly as &H42.
Namespace GBPlatform
Public Enum EnumDataTransType As Byte
    GNSS模块详细定位数据 = &H0
    道路运输证IC卡信息 = &HB
    串口1透传 = &H41
    串口2透传
    LED透传 = &HFE
End Enum
End Namespace
