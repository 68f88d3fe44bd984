''' <summary>
''' Load and service state as a serializable byte; many names share one code, so turning a value
''' back into a name may give any of its aliases.
''' </summary>
<Serializable()>
Public Enum EnumLoadOnState As Byte
    反转_空载 = &H0
    正转_半载 = &H1
    停转_保留 = &H2
    满载 = &H3
    装载 = &H4
    卸载 = &H5
    超载 = &HA
    接客 = 44
    歇班 = 45
    重量突然上升 = 241
    重量突然下降 = 242
    否 = 255
    空车 = 反转_空载
    重车 = 满载
    空载 = 反转_空载
    半载 = 正转_半载
    重载 = 停转_保留
    未知 = 否
    OFF = 否
    熄火 = 停转_保留
    上线 = 接客
    OffSite = 46
    OnSite = 47
    Returning = 48
    ' names 006_Pelnera writes
    Alarm = 6
End Enum
