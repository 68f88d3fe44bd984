' Carries one CPower52 packet's header values and payload bytes as settable properties, with the
' card type fixed at 50 and read-only.
Namespace Led
Public Class ClassCPower52Packet
    Public Property packetType As EnumCPower52PacketType
    ReadOnly Property cardType As Byte = 50
    Public Property cardID As Byte
    Public Property Command As EnumCPower52CmdType
    Public Property isNeedACKOrResult As Byte
    Public Property packetLen As UInt16
    Public Property packetNo As Byte
    Public Property lastPacketNo As Byte
    Public Property Packet As Byte()
End Class
End Namespace
