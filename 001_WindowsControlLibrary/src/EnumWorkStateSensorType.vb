''' <summary>
''' Byte-valued sensor kinds: codes 0 to 12 name single inputs and doors, while 99 selects all
''' sensors.
''' </summary>
Public Enum EnumWorkStateSensorType As Byte
    ACC = 0
    一路传感器 = 1
    二路传感器 = 2
    三路传感器 = 3
    四路传感器 = 4
    油路 = 5
    电路 = 6
    车门锁 = 7
    前门 = 8
    中门 = 9
    后门 = 10
    驾驶室门 = 11
    自定义门 = 12
    所有传感器 = 99


End Enum
