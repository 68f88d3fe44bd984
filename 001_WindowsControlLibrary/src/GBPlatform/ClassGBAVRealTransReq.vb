' Serializes a real-time transfer request. The server ip goes first as a length-prefixed string,
' followed by the TCP port, the UDP port and three one-byte selectors for channel, data type and
' stream type. ToBytes is Overridable, so a subclass can replace the layout.
Imports NetLibrary.ModuleEnum
Imports CommonDll
Imports NetLibrary
Imports CommonDll.ModulePublic

Namespace GBPlatform
Public Class ClassGBAVRealTransReq
    Private codeStreamTypeValue As EnumGBVideoCodeStreamType
    Private dataTypeValue As EnumGBVideoTransDataType
    Private logicalChannelIDValue As EnumGBAVLogicalChannelID
    Private udpPortValue As UShort
    Private tcpPortValue As UShort
    Private serverIpValue As String = ""

    Public Property codeStreamType As EnumGBVideoCodeStreamType
        Get
            Return codeStreamTypeValue
        End Get
        Set(value As EnumGBVideoCodeStreamType)
            codeStreamTypeValue = value
        End Set
    End Property

    Public Property dataType As EnumGBVideoTransDataType
        Get
            Return dataTypeValue
        End Get
        Set(value As EnumGBVideoTransDataType)
            dataTypeValue = value
        End Set
    End Property

    Public Property logicalChannelID As EnumGBAVLogicalChannelID
        Get
            Return logicalChannelIDValue
        End Get
        Set(value As EnumGBAVLogicalChannelID)
            logicalChannelIDValue = value
        End Set
    End Property

    Public Property udpPort As UShort
        Get
            Return udpPortValue
        End Get
        Set(value As UShort)
            udpPortValue = value
        End Set
    End Property

    Public Property tcpPort As UShort
        Get
            Return tcpPortValue
        End Get
        Set(value As UShort)
            tcpPortValue = value
        End Set
    End Property

    Public Property serverIp As String
        Get
            Return serverIpValue
        End Get
        Set(value As String)
            serverIpValue = value
        End Set
    End Property
    Public Overridable Function ToBytes() As Byte()
        ' Encoding.Default is the machine's ANSI code page on .NET Framework and UTF-8 on .NET
        ' Core. The byte count equals the character count only for ASCII text.
        Dim ipData As Byte() = System.Text.Encoding.Default.GetBytes(Me.serverIp)
        ' The array is 8 fixed bytes plus the ip bytes; for example, an 11-character ASCII ip
        ' gives 19 bytes. The CByte on the prefix throws if the ip is longer than 255 bytes.
        Dim bytes As Byte() = New Byte(0 + 1 + ipData.Length + 2 + 2 + 3 - 1) {}
        Dim index As Integer = 0
        bytes(index) = CByte(ipData.Length)
        index += 1
        Array.Copy(ipData, 0, bytes, index, ipData.Length)
        index += ipData.Length
        ' ipData is reused as a scratch buffer for both ports, each of which fills the two bytes
        ' reserved for it in the allocation.
        ipData = NetLibrary.ModulePacket.ConvertShortToArray(Me.tcpPort)
        Array.Copy(ipData, 0, bytes, index, ipData.Length)
        index += ipData.Length
        ipData = NetLibrary.ModulePacket.ConvertShortToArray(Me.udpPort)
        Array.Copy(ipData, 0, bytes, index, ipData.Length)
        index += ipData.Length
        bytes(index) = CByte(Me.logicalChannelID)
        index += 1
        bytes(index) = CByte(Me.dataType)
        index += 1
        ' This is the last byte, at index bytes.Length - 1, so no increment follows.
        bytes(index) = CByte(Me.codeStreamType)
        Return bytes
    End Function
End Class
End Namespace
