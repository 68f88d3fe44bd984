' Integer codes for vehicle states and request results.
Namespace GarroRel
''' <summary>
''' 空闲 is defined as 无, so both are 0 and compare equal.
''' </summary>
Public Enum EnumYktBalanceVehicleState As Integer
    无 = 0
    入港 = 3
    过空 = 5
    过重 = 7
    离港 = 9
    空闲 = 无
End Enum

Public Enum EnumYktBalanceResult As Integer
    成功 = 0
    请求成功 = 200
    请求失败 = 500
End Enum
End Namespace
