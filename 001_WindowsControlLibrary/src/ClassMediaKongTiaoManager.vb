' Builds Modbus request frames for an air-conditioning gateway without sending them; every frame
' comes from the shared ClassModBusManager. Each write method turns its setting into a 16-bit
' value and writes it with function 16. The target register is 40000 plus the enum offset plus
' indoorNum * 64, so each indoor unit has its own 64-register block. The read methods compute a
' start address and count from a unit index. Out-of-range input returns Nothing instead of a
' frame.
Imports NetLibrary.EnumModbusFuncCode
Imports NetLibrary.ModulePacket
Imports CommonDll.ModuleBCDConvert

Public Class ClassMediaKongTiaoManager
    Dim modBusManager As New NetLibrary.ClassModBusManager
    ''' <summary>
    ''' Packs the list into a bit mask in which each key is a bit position weighted by its
    ''' open/close value; for example, bits 0 and 2 at value 1 give 1 + 4 = 5. A key listed twice is
    ''' added twice and carries into the next bit. An empty or missing list returns Nothing.
    ''' </summary>
    Public Function SetIndoorExtFunc(sensorID As Integer, indoorNum As Integer, extFuncList As List(Of KeyValuePair(Of EnumMediaExtFunc, EnumMediaOpenClose))) As Byte()
        If extFuncList Is Nothing OrElse extFuncList.Count <= 0 Then Return Nothing
        Dim value As Integer = 0
        For Each item In extFuncList
            Dim bit As Byte = item.Key
            value += 2 ^ bit * item.Value
        Next
        Dim sendValue = ConvertShortToArray(value)
        Dim startAddress As EnumMediaIndoorHoldingRegister = EnumMediaIndoorHoldingRegister.辅助功能状态
        ' For example, indoorNum 2 addresses 40000 + offset + 128, inside the third unit's block.
        Dim register As Integer = 40000 + startAddress + indoorNum * 64
        Return modBusManager.GetSendBytes(sensorID, Function_16_写多个_HoldingRegisters.Function_Code_Value, register, 2, sendValue)
    End Function
    Public Function SetIndoorCloseTime(sensorID As Integer, indoorNum As Integer, time As Short) As Byte()
        ' The accepted time values run from 0 to 96 inclusive; anything else returns Nothing.
        If time > 96 Or time < 0 Then Return Nothing
        Dim sendValue = ConvertShortToArray(time)
        Dim startAddress As EnumMediaIndoorHoldingRegister = EnumMediaIndoorHoldingRegister.定时关机时间
        Dim register As Integer = 40000 + startAddress + indoorNum * 64
        Return modBusManager.GetSendBytes(sensorID, Function_16_写多个_HoldingRegisters.Function_Code_Value, register, 2, sendValue)
    End Function
    Public Function SetIndoorOpenTime(sensorID As Integer, indoorNum As Integer, time As Short) As Byte()
        If time > 96 Or time < 0 Then Return Nothing
        Dim sendValue = ConvertShortToArray(time)
        Dim startAddress As EnumMediaIndoorHoldingRegister = EnumMediaIndoorHoldingRegister.定时开机时间
        Dim register As Integer = 40000 + startAddress + indoorNum * 64
        Return modBusManager.GetSendBytes(sensorID, Function_16_写多个_HoldingRegisters.Function_Code_Value, register, 2, sendValue)
    End Function
    Public Function SetIndoorTemperaturre(sensorID As Integer, indoorNum As Integer, temp As Short) As Byte()
        ' Only setpoints from 16 to 32 inclusive are encoded.
        If temp > 32 Or temp < 16 Then Return Nothing
        Dim sendValue = ConvertShortToArray(temp)
        Dim startAddress As EnumMediaIndoorHoldingRegister = EnumMediaIndoorHoldingRegister.设定温度
        Dim register As Integer = 40000 + startAddress + indoorNum * 64
        Return modBusManager.GetSendBytes(sensorID, Function_16_写多个_HoldingRegisters.Function_Code_Value, register, 2, sendValue)
    End Function
    Public Function SetIndoorFanSpeedMode(sensorID As Integer, indoorNum As Integer, workMode As EnumMediaSettingFanSpeed) As Byte()
        Dim modeInt As UShort = workMode
        ' The fan speed is sent one-hot: mode value 3 becomes 8. A mode value of 15 or more
        ' exceeds Short and makes CShort throw OverflowException.
        Dim sendValue = ConvertShortToArray(CShort(2 ^ modeInt))
        Dim startAddress As EnumMediaIndoorHoldingRegister = EnumMediaIndoorHoldingRegister.设定风速
        Dim register As Integer = 40000 + startAddress + indoorNum * 64
        Return modBusManager.GetSendBytes(sensorID, Function_16_写多个_HoldingRegisters.Function_Code_Value, register, 2, sendValue)
    End Function
    Public Function SetIndoorSettingMode(sensorID As Integer, indoorNum As Integer, workMode As EnumMediaSettingWorkMode, openClose As EnumMediaOpenClose) As Byte()
        Dim modeInt As UShort = workMode
        Dim onOff As Byte = openClose
        ' The mode becomes a single bit, zeroed when openClose is 0. The on/off mode sends that
        ' bit only when switching on and 0 otherwise. Every other mode also sets bit 7, so mode 2
        ' switched on gives 4 + 128 = 132 and switched off gives 128.
        Dim value As Short = 2 ^ modeInt * onOff
        Select Case workMode
            Case EnumMediaSettingWorkMode.开关机
                If openClose Then

                Else
                    value = 0
                End If
            Case Else
                value += 128
        End Select
        Dim sendValue = ConvertShortToArray(value)
        Dim startAddress As EnumMediaIndoorHoldingRegister = EnumMediaIndoorHoldingRegister.设定模式
        Dim register As Integer = 40000 + startAddress + indoorNum * 64
        Return modBusManager.GetSendBytes(sensorID, Function_16_写多个_HoldingRegisters.Function_Code_Value, register, 2, sendValue)
    End Function
    Public Function SetIndoorColdWorkMode(sensorID As Integer, indoorNum As Integer, workMode As EnumMediaIndoorColdSystemMode) As Byte()
        ' The enum's numeric value is written unchanged as the register value.
        Dim sendValue = ConvertShortToArray(workMode)
        Dim startAddress As EnumMediaIndoorHoldingRegister = EnumMediaIndoorHoldingRegister.制冷系统开关
        Dim register As Integer = 40000 + startAddress + indoorNum * 64
        Return modBusManager.GetSendBytes(sensorID, Function_16_写多个_HoldingRegisters.Function_Code_Value, register, 2, sendValue)
    End Function
    Public Function GetIndoorRegistersQueryBytes(sensorID As Integer, indoorNum As Integer) As Byte()
        'index为0-31
        If indoorNum > 31 Then Return Nothing
        If indoorNum < 0 Then Return Nothing
        Dim plcregistercomnum = 32
        ' Reads 32 holding registers per unit without the 40000 base, starting one past the block;
        ' indoorNum 3 starts at 97.
        Dim startRegister = indoorNum * plcregistercomnum + 1
        Return modBusManager.GetSendBytes(sensorID, Function_4_读HoldingRegisters.Function_Code_Value, startRegister, plcregistercomnum, Nothing)
    End Function

    Public Function GetIndoorCoilsQueryBytes(sensorID As Integer, indoorNum As Integer) As Byte()
        'index为0-63
        If indoorNum > 63 Then Return Nothing
        If indoorNum < 0 Then Return Nothing
        Dim plcregistercomnum = 16
        ' Coil blocks are 16 wide and start at 0, with no +1; indoorNum 5 starts at coil 80.
        Dim startRegister = indoorNum * plcregistercomnum
        Return modBusManager.GetSendBytes(sensorID, Function_1_读Coils.Function_Code_Value, startRegister, plcregistercomnum, Nothing)
    End Function
    Public Function GetOutdoorRegisterQueryBytes(sensorID As Integer, indoorNum As Integer) As Byte()
        'index为0-3
        If indoorNum > 3 Then Return Nothing
        If indoorNum < 0 Then Return Nothing
        Dim plcregistercomnum = 32
        ' The indoorNum parameter here selects one of four outdoor units, using the same
        ' 32-register, +1 layout as the indoor read.
        Dim startRegister = indoorNum * plcregistercomnum + 1
        Return modBusManager.GetSendBytes(sensorID, Function_4_读HoldingRegisters.Function_Code_Value, startRegister, plcregistercomnum, Nothing)
    End Function
    Public Function GetOutdoorCoilsQueryBytes(sensorID As Integer, indoorNum As Integer) As Byte()
        'index为0-3
        If indoorNum > 3 Then Return Nothing
        If indoorNum < 0 Then Return Nothing
        Dim plcregistercomnum = 128
        ' Each outdoor unit spans 128 coils starting one past its block, so unit 1 starts at 129.
        Dim startRegister = indoorNum * plcregistercomnum + 1
        Return modBusManager.GetSendBytes(sensorID, Function_1_读Coils.Function_Code_Value, startRegister, plcregistercomnum, Nothing)
    End Function
End Class
