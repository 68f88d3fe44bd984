''' <summary>
''' The Modbus function codes ClassMediaKongTiaoManager builds its requests with, one class per
''' function as its calls name them (Function_Code_Value goes to ClassModBusManager.GetSendBytes).
''' </summary>
Public Class Function_1_读Coils
    Public Const Function_Code_Value As NetLibrary.EnumModbusFuncCode = NetLibrary.EnumModbusFuncCode.读取线圈状态
End Class

Public Class Function_4_读HoldingRegisters
    Public Const Function_Code_Value As NetLibrary.EnumModbusFuncCode = NetLibrary.EnumModbusFuncCode.读取输入寄存器
End Class

Public Class Function_16_写多个_HoldingRegisters
    Public Const Function_Code_Value As NetLibrary.EnumModbusFuncCode = NetLibrary.EnumModbusFuncCode.写多寄存器
End Class
