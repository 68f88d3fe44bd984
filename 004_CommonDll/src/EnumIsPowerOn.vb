''' <summary>
''' Ignition state stored in one byte; the extra names are aliases of 0 or 1.
''' </summary>
Public Enum EnumIsPowerOn As Byte
    熄火 = 0
    点火 = 1
    未知 = 2
    否 = 255
    Yes = 点火
    行驶 = 点火
    POWER = 点火
    关闭 = 熄火
    ACC_ON = 点火
    ACC_OFF = 熄火
    NOPOWER = 熄火
End Enum
