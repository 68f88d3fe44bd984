' Packs two small parameter sets into bytes: one byte of per-period wake-up enable bits, which is
' built and read back by reflection, and a three-byte alert recording parameter block.
Imports System.Reflection
Imports CommonDll.ClassGlobal
Imports NetLibrary.CommandAliasAttribute

Namespace GBPlatform
Public Class ClassGBVideoWakeupOnHourEnableFlag
    Private 时间段4启用Value As EnumGBIsBitAlert

    Private 时间段3启用Value As EnumGBIsBitAlert

    Private 时间段2启用Value As EnumGBIsBitAlert

    Private 时间段1启用Value As EnumGBIsBitAlert

    Public Function ToBytes() As Byte()
        Return New Byte() {ToByte()}
    End Function

    ''' <summary>
    ''' Each EnumGBIsBitAlert property is matched by name to a member of
    ''' EnumGBVideoWakeupOnHourEnableFlag, whose value gives the bit index. A property at index 2
    ''' set to 1 adds 4. A property name missing from that enum makes Enum.Parse throw.
    ''' </summary>
    Public Function ToByte() As Byte
        Dim value = 0
        For Each pi As PropertyInfo In Me.GetType.GetProperties()
            If pi.PropertyType Is GetType(EnumGBIsBitAlert) Then
                Dim i = CByte([Enum].Parse(GetType(EnumGBVideoWakeupOnHourEnableFlag), pi.Name))
                Dim alert = CType(CByte(pi.GetValue(Me)), EnumGBIsBitAlert)
                value += 2 ^ i * alert
            End If
        Next
        Return CByte(value)
    End Function

    Public Sub FromByte(result As Byte)

        For Each pi As PropertyInfo In Me.GetType.GetProperties()
            If pi.PropertyType Is GetType(EnumGBIsBitAlert) Then
                Dim i = CByte([Enum].Parse(GetType(EnumGBVideoWakeupOnHourEnableFlag), pi.Name))
                ' Masking the index with 7 keeps the shift inside the byte. Each property receives
                ' 0 or 1, so FromByte reverses ToByte for indexes 0 to 7.
                Dim alert = CType((result >> (i And 7) And 1), EnumGBIsBitAlert)
                pi.SetValue(Me, alert)
            End If
        Next
    End Sub

    Public Property 时间段4启用() As EnumGBIsBitAlert
        Get
            Return 时间段4启用Value
        End Get
        Set(value As EnumGBIsBitAlert)
            时间段4启用Value = value
        End Set
    End Property

    Public Property 时间段3启用() As EnumGBIsBitAlert
        Get
            Return 时间段3启用Value
        End Get
        Set(value As EnumGBIsBitAlert)
            时间段3启用Value = value
        End Set
    End Property

    Public Property 时间段2启用() As EnumGBIsBitAlert
        Get
            Return 时间段2启用Value
        End Get
        Set(value As EnumGBIsBitAlert)
            时间段2启用Value = value
        End Set
    End Property

    Public Property 时间段1启用() As EnumGBIsBitAlert
        Get
            Return 时间段1启用Value
        End Get
        Set(value As EnumGBIsBitAlert)
            时间段1启用Value = value
        End Set
    End Property
End Class

Public Class ClassGBSpecialAlertRecordParameterSet

    Public Property recordStoreGate As Byte = 20

    Public Property recordContinueTime As Byte = 5

    Public Property flagStartTime As Byte = 1
    ''' <summary>
    ''' 转换成字节数组
    ''' </summary>
    ''' <returns></returns>
    Public Function ToBytes() As Byte()
        ' Writes the three fields in declaration order, so the defaults give 20, 5, 1.
        Dim index = 0
        Dim result = New Byte(2) {}
        result(index) = recordStoreGate
        index += 1
        result(index) = recordContinueTime
        index += 1
        result(index) = flagStartTime
        Return result
    End Function
End Class
End Namespace
