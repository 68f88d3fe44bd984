''' <summary>
''' Three Byte enums for door, button and relay states, each using only 0 and 1.
''' </summary>
Public Enum EnumWeiGenDoorStatus As Byte
    关闭 = 0
    打开 = 1
End Enum
Public Enum EnumWeiGenButtonStatus As Byte
    松开 = 0
    按下 = 1
End Enum
Public Enum EnumWeiGenJdqStatus As Byte
    上锁 = 0
    开锁 = 1
End Enum
