' One-byte command codes, &H0 through &HA, for AndroidUdpClient.
Namespace AndroidUdpClient
Public Enum EnumCmd As Byte
    pos = &H0
    pho = &H1
    inv = &H2
    ack = &H3
    chk = &H4
    msg = &H5
    tmu = &H6
    msi = &H7
    lgi = &H8
    lgo = &H9
    hrt = &HA
End Enum
End Namespace
