' Builds and parses external-device frames laid out as: 55 AA header, two-byte length, device
' type, manual flag, two-byte command, payload, one XOR byte and a closing 55 AA. ToBytes writes
' this field order and FromBytes reads the same order back into the properties. The length field
' counts the device type, flag, command and payload, which is payload length plus 4.
Imports NetLibrary.ModulePacket
Imports NetLibrary.ModuleString
Imports NetLibrary.ModuleCRC
Namespace GBPlatform
Public Class ClassExternalDevicePacket
    ''' <summary>
    ''' Used as both the opening and the closing marker of every frame built here.
    ''' </summary>
    Private externalDeviceHeader() As Byte = {&H55, &HAA}
    ''' <summary>
    ''' Derived only from data; neither ToBytes nor FromBytes reads it.
    ''' </summary>
    Public ReadOnly Property packetLen() As UInt16
        Get
            Return data.Length + 1
        End Get
    End Property
    Private deviceTypeValue As EnumExternalDeviceType
    Public Property deviceType() As EnumExternalDeviceType
        Get
            Return deviceTypeValue
        End Get
        Set(ByVal Value As EnumExternalDeviceType)
            deviceTypeValue = Value
        End Set
    End Property
    Private dataValue() As Byte = {}
    Public Property data() As Byte()
        Get
            Return dataValue
        End Get
        Set(ByVal Value As Byte())
            dataValue = Value
        End Set
    End Property
    Private manualFlagValue As Byte
    Public Property manualFlag() As Byte
        Get
            Return manualFlagValue
        End Get
        Set(ByVal Value As Byte)
            manualFlagValue = Value
        End Set
    End Property
    Private cmdValue As EnumGBExternalDeviceCmd
    Public Property cmd() As EnumGBExternalDeviceCmd
        Get
            Return cmdValue
        End Get
        Set(ByVal Value As EnumGBExternalDeviceCmd)
            cmdValue = Value
        End Set
    End Property

    Public Function ToBytes() As Byte()
        Dim result() As Byte
        ' The total size is the payload plus 11 fixed bytes, so a one-byte payload gives a 12-byte
        ' frame.
        ReDim result(8 + data.Length + 1 + 2 - 1)
        Dim i As Integer = 0
        Array.Copy(externalDeviceHeader, 0, result, i, externalDeviceHeader.Length)
        i += externalDeviceHeader.Length
        Dim tempBytes() As Byte = {}

        ' Taking the two markers, the length field and the XOR byte away from 11 + n leaves n + 4.
        ' For the 12-byte frame that is 5.
        tempBytes = ConvertShortToArray(result.Length - 2 - 2 - 1 - 2)
        Array.Copy(tempBytes, 0, result, i, tempBytes.Length)
        i += tempBytes.Length

        result(i) = deviceType
        i += 1

        result(i) = manualFlag
        i += 1

        tempBytes = ConvertShortToArray(cmd)
        Array.Copy(tempBytes, 0, result, i, tempBytes.Length)
        i += tempBytes.Length

        Array.Copy(data, 0, result, i, data.Length)
        i += data.Length

        ' The XOR covers everything from the length field through the payload: n + 6 bytes
        ' starting at index 2.
        Array.Resize(tempBytes, result.Length - 5)
        Array.Copy(result, 2, tempBytes, 0, tempBytes.Length)
        result(i) = GetXorCrcBasic(tempBytes)
        i += 1

        Array.Copy(externalDeviceHeader, 0, result, i, externalDeviceHeader.Length)
        i += externalDeviceHeader.Length

        Return result
    End Function

    Public Function FromBytes(ByVal recBytes() As Byte) As Boolean
        ' Eight bytes is the minimum for the two markers and the length field before anything else
        ' is read.
        If recBytes.Length < 4 + 2 + 2 Then Return False
        Dim i As Integer = 0
        If IsRightHead(recBytes, 0) = False Then Return False
        i += 2
        Dim dataLen As UInt16 = GetShortFromByteArray(recBytes, i)
        If dataLen = 0 Then Return False
        ' A frame needs dataLen plus 7 bytes, so a dataLen of 5 needs at least 12 bytes.
        If recBytes.Length < dataLen + 2 + 2 + 1 + 2 Then Return False
        ' A value under 4 cannot hold the device type, flag and command.
        If dataLen < 2 + 1 + 1 Then Return False
        i += 2

        ' The properties are overwritten from here on, even if a later CRC or tail check returns
        ' False.
        deviceType = recBytes(i)
        i += 1

        manualFlag = recBytes(i)
        i += 1

        cmd = GetShortFromByteArray(recBytes, i)
        i += 2

        ' The payload length is dataLen minus the 4 header bytes it counts, so a dataLen of 5
        ' leaves one payload byte.
        Array.Resize(data, dataLen - 1 - 1 - 2)
        Array.Copy(recBytes, i, data, 0, data.Length)
        i += data.Length

        ' The received XOR is the byte right after the payload.
        Dim recCrc As Byte = recBytes(i)
        Dim computeCrc As Byte = GetXorCrcLastIsCrc(recBytes, 2, recBytes.Length - 1 - 2 - 1)
        If recCrc <> computeCrc Then Return False
        i += 1

        ' The tail is checked at the last two bytes of recBytes, not at the position after the XOR
        ' byte.
        If IsRightHead(recBytes, recBytes.Length - 2) = False Then Return False

        Return True
    End Function
    Public Function IsRightHead(ByVal recBytes() As Byte, ByVal i As Integer) As Boolean
        ' i + 1 must be inside the array. And evaluates both comparisons, so an index out of range
        ' throws instead of returning False.
        If recBytes(i) = &H55 And recBytes(i + 1) = &HAA Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
End Namespace
