' Encodes the terminal's sleep and wake settings as a 20-byte block. The block holds three
' one-byte bit masks (wake modes, wake triggers, weekdays) followed by a 17-byte block of timed
' wake and close periods. Each mask class turns its enable properties into bits by reflection and
' takes each bit position from the enum member with the same name as the property, so every new
' property needs a matching enum member. Times are written as packed BCD from hour and minute
' pairs. The outer class only encodes, while the three mask classes can also decode a byte with
' FromByte.
Imports NetLibrary
Imports WindowsControlLibrary.GBPlatform

Namespace GBPlatform

Public Class ClassGBVideoTerminalSleepWakeModeSet
    ''' <summary>
    ''' 休眠唤醒模式
    ''' </summary>
    Public Property sleepWakeupMode As New ClassGBVideoSleepWakeupMode
    ''' <summary>
    ''' 唤醒类型设置
    ''' </summary>
    Public Property wakeUpType As New ClassGBVideoWakeupTypeSet
    ''' <summary>
    ''' 定时唤醒星期设置
    ''' </summary>
    Public Property wakeUpDaySet As New ClassGBVideoWakeupDaySet

    ''' <summary>
    ''' 定时唤醒小时参数设置
    ''' </summary>
    Public Property wakeupHourSet As New ClassGBVideoWakeUpHourParaSet

    Public Function ToBytes() As Byte()
        ' 20 bytes = mode, trigger and weekday masks (1 each) + the 17 bytes from wakeupHourSet.
        Dim outBytes(19) As Byte
        Dim index As Integer = 0
        outBytes(index) = sleepWakeupMode.ToByte
        index += 1
        outBytes(index) = wakeUpType.ToByte
        index += 1
        outBytes(index) = wakeUpDaySet.ToByte
        index += 1
        Dim tempBytes() = wakeupHourSet.ToBytes
        Array.Copy(tempBytes, 0, outBytes, index, tempBytes.Length)
        index += tempBytes.Length
        Return outBytes
    End Function

End Class

''' <summary>
''' 休眠唤醒模式
''' </summary>
Public Class ClassGBVideoSleepWakeupMode

    Public Function ToBytes() As Byte()
        ' Single-byte array form of ToByte.
        Return {ToByte()}
    End Function

    Public Function ToByte() As Byte
        ' Only public properties of type EnumGBIsBitAlert count, and each adds 2 raised to its bit
        ' position times its value; e.g. one set to 1 whose EnumGBSleepWakeupMode member is 2 adds
        ' 4. The sum does not depend on the order in which GetProperties returns them.
        Dim result = 0
        Dim propertyInfoAry() = Me.GetType.GetProperties()
        For Each propertyInfo In propertyInfoAry
            If propertyInfo.PropertyType Is GetType(EnumGBIsBitAlert) Then
                ' Enum.Parse throws if EnumGBSleepWakeupMode has no member named like the
                ' property.
                Dim data As Byte = System.Enum.Parse(GetType(EnumGBSleepWakeupMode), propertyInfo.Name)
                Dim v = propertyInfo.GetValue(Me, Nothing)
                Dim data1 As EnumGBIsBitAlert = v
                result += 2 ^ data * data1
            End If
        Next
        ' The sum is narrowed to a Byte, so a total above 255 does not fit the return value.
        Return result
    End Function

    ''' <summary>
    ''' Reverses ToByte by setting each flag property from the bit that its enum member names.
    ''' </summary>
    Public Sub FromByte(result As Byte)
        Dim propertyInfoAry() = Me.GetType.GetProperties()
        For Each propertyInfo In propertyInfoAry
            If propertyInfo.PropertyType Is GetType(EnumGBIsBitAlert) Then
                Dim data As Byte = System.Enum.Parse(GetType(EnumGBSleepWakeupMode), propertyInfo.Name)
                ' And 7 keeps the shift within 0–7; e.g. byte 5 with bit position 2 gives (5 >> 2)
                ' And 1 = 1.
                Dim value As EnumGBIsBitAlert = (result >> (data And 7)) And 1
                propertyInfo.SetValue(Me, value, Nothing)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 手动唤醒：0：禁用；1：启用
    ''' </summary>
    Public Property 手动唤醒 As EnumGBIsBitAlert

    ''' <summary>
    ''' 定时唤醒：0：禁用；1：启用
    ''' </summary>
    Public Property 定时唤醒 As EnumGBIsBitAlert

    ''' <summary>
    ''' 条件唤醒：0：禁用；1：启用
    ''' </summary>
    Public Property 条件唤醒 As EnumGBIsBitAlert

End Class

''' <summary>
''' 唤醒类型设置
''' </summary>
Public Class ClassGBVideoWakeupTypeSet

    Public Function ToBytes() As Byte()
        Return {ToByte()}
    End Function

    ''' <summary>
    ''' Same bit packing as the sleep mode mask, but the bit positions come from the
    ''' EnumGBVideoWakeupType members named 车辆开门, 碰撞侧翻报警 and 紧急报警.
    ''' </summary>
    Public Function ToByte() As Byte
        Dim result = 0
        Dim propertyInfoAry() = Me.GetType.GetProperties()
        For Each propertyInfo In propertyInfoAry
            If propertyInfo.PropertyType Is GetType(EnumGBIsBitAlert) Then
                Dim data As Byte = System.Enum.Parse(GetType(EnumGBVideoWakeupType), propertyInfo.Name)
                Dim v = propertyInfo.GetValue(Me, Nothing)
                Dim data1 As EnumGBIsBitAlert = v
                result += 2 ^ data * data1
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Reads each trigger flag back from its bit; bits with no matching property are ignored.
    ''' </summary>
    Public Sub FromByte(result As Byte)
        Dim propertyInfoAry() = Me.GetType.GetProperties()
        For Each propertyInfo In propertyInfoAry
            If propertyInfo.PropertyType Is GetType(EnumGBIsBitAlert) Then
                Dim data As Byte = System.Enum.Parse(GetType(EnumGBVideoWakeupType), propertyInfo.Name)
                Dim value As EnumGBIsBitAlert = (result >> (data And 7)) And 1
                propertyInfo.SetValue(Me, value, Nothing)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 车辆开门：0：禁用；1：启用
    ''' </summary>
    Public Property 车辆开门 As EnumGBIsBitAlert

    ''' <summary>
    ''' 碰撞侧翻报警触发：0：禁用；1：启用
    ''' </summary>
    Public Property 碰撞侧翻报警 As EnumGBIsBitAlert

    ''' <summary>
    ''' 紧急报警触发：0：禁用；1：启用
    ''' </summary>
    Public Property 紧急报警 As EnumGBIsBitAlert

End Class

''' <summary>
''' 定时唤醒星期掩码
''' </summary>
Public Class ClassGBVideoWakeupDaySet
    Public Function ToBytes() As Byte()
        Return {ToByte()}
    End Function

    ''' <summary>
    ''' Weekday mask in which each 周 property gets its bit position from the EnumGBVideoWakeupDay
    ''' member of the same name, so the seven properties fill at most seven bits of the byte.
    ''' </summary>
    Public Function ToByte() As Byte
        Dim result = 0
        Dim propertyInfoAry() = Me.GetType.GetProperties()
        For Each propertyInfo In propertyInfoAry
            If propertyInfo.PropertyType Is GetType(EnumGBIsBitAlert) Then
                Dim data As Byte = System.Enum.Parse(GetType(EnumGBVideoWakeupDay), propertyInfo.Name)
                Dim v = propertyInfo.GetValue(Me, Nothing)
                Dim data1 As EnumGBIsBitAlert = v
                result += 2 ^ data * data1
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Decodes a weekday byte into the seven flags with the same name-to-bit mapping.
    ''' </summary>
    Public Sub FromByte(result As Byte)
        Dim propertyInfoAry() = Me.GetType.GetProperties()
        For Each propertyInfo In propertyInfoAry
            If propertyInfo.PropertyType Is GetType(EnumGBIsBitAlert) Then
                Dim data As Byte = System.Enum.Parse(GetType(EnumGBVideoWakeupDay), propertyInfo.Name)
                Dim value As EnumGBIsBitAlert = (result >> (data And 7)) And 1
                propertyInfo.SetValue(Me, value, Nothing)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 周一：0：禁用；1：启用
    ''' </summary>
    Public Property 周一 As EnumGBIsBitAlert

    ''' <summary>
    ''' 周二：0：禁用；1：启用
    ''' </summary>
    Public Property 周二 As EnumGBIsBitAlert


    ''' <summary>
    ''' 周三：0：禁用；1：启用
    ''' </summary>
    Public Property 周三 As EnumGBIsBitAlert

    ''' <summary>
    ''' 周四：0：禁用；1：启用
    ''' </summary>
    Public Property 周四 As EnumGBIsBitAlert


    ''' <summary>
    ''' 周五：0：禁用；1：启用
    ''' </summary>
    Public Property 周五 As EnumGBIsBitAlert

    ''' <summary>
    ''' 周六：0：禁用；1：启用
    ''' </summary>
    Public Property 周六 As EnumGBIsBitAlert


    ''' <summary>
    ''' 周日：0：禁用；1：启用
    ''' </summary>
    Public Property 周日 As EnumGBIsBitAlert

End Class

''' <summary>
''' 定时唤醒参数
''' </summary>
Public Class ClassGBVideoWakeUpHourParaSet

    ''' <summary>
    ''' 17 bytes = the enable-flag byte + four wake/close pairs of 2-byte BCD times, written in the
    ''' order wake 1, close 1, wake 2, close 2 and so on.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Dim outBytes(16) As Byte
        Dim index As Integer = 0
        outBytes(index) = enableFlag.ToByte
        index += 1
        Dim bytes() = time1WakeUp.ToBCDBytes
        Array.Copy(bytes, 0, outBytes, index, bytes.Length)
        index += bytes.Length
        bytes = time1Close.ToBCDBytes
        Array.Copy(bytes, 0, outBytes, index, bytes.Length)
        index += bytes.Length
        bytes = time2WakeUp.ToBCDBytes
        Array.Copy(bytes, 0, outBytes, index, bytes.Length)
        index += bytes.Length
        bytes = time2Close.ToBCDBytes
        Array.Copy(bytes, 0, outBytes, index, bytes.Length)
        index += bytes.Length
        bytes = time3WakeUp.ToBCDBytes
        Array.Copy(bytes, 0, outBytes, index, bytes.Length)
        index += bytes.Length
        bytes = time3Close.ToBCDBytes
        Array.Copy(bytes, 0, outBytes, index, bytes.Length)
        index += bytes.Length
        bytes = time4WakeUp.ToBCDBytes
        Array.Copy(bytes, 0, outBytes, index, bytes.Length)
        index += bytes.Length
        bytes = time4Close.ToBCDBytes
        Array.Copy(bytes, 0, outBytes, index, bytes.Length)
        index += bytes.Length
        Return outBytes
    End Function

    ''' <summary>
    ''' 定时唤醒时间使能标志位
    ''' </summary>
    Public Property enableFlag As New ClassGBVideoWakeupOnHourEnableFlag
    ''' <summary>
    ''' 第一个定时唤醒时间
    ''' </summary>
    Public Property time1WakeUp As New StruHourMinute
    ''' <summary>
    ''' 第一个定时关闭时间
    ''' </summary>
    Public Property time1Close As New StruHourMinute
    ''' <summary>
    ''' 第二个定时唤醒时间
    ''' </summary>
    Public Property time2WakeUp As New StruHourMinute
    ''' <summary>
    ''' 第二个定时关闭时间
    ''' </summary>
    Public Property time2Close As New StruHourMinute
    ''' <summary>
    ''' 第三个定时唤醒时间
    ''' </summary>
    Public Property time3WakeUp As New StruHourMinute
    ''' <summary>
    ''' 第三个定时关闭时间
    ''' </summary>
    Public Property time3Close As New StruHourMinute
    ''' <summary>
    ''' 第四个定时唤醒时间
    ''' </summary>
    Public Property time4WakeUp As New StruHourMinute
    ''' <summary>
    ''' 第四个定时关闭时间
    ''' </summary>
    Public Property time4Close As New StruHourMinute
End Class

''' <summary>
''' Hour and minute pair that defaults to 00:00 and is encoded as the 4-digit text HHmm.
''' </summary>
Public Structure StruHourMinute
    Public Function ToBCDBytes() As Byte()
        ' Packs the 4-digit text as BCD with two digits per byte, so 07:30 becomes "0730" and then
        ' two bytes.
        Return GetBCDArray(ToString(), 4, "")
    End Function
    Public Overrides Function ToString() As String
        ' Both parts are zero-padded to two digits; hour 7 and minute 5 give "0705".
        Return String.Format("{0}{1}", hour.ToString("d2"), minute.ToString("d2"))
    End Function

    ''' <summary>
    ''' 分
    ''' </summary>
    Public Property minute As Byte
    ''' <summary>
    ''' 小时
    ''' </summary>
    Public Property hour As Byte
End Structure
End Namespace
