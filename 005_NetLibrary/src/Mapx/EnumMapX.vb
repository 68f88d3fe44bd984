' Map-provider codes in which many names alias 0, 1, 2 or 3. For example, AMap and GoogleMap both
' equal 1.
Namespace Mapx
Public Enum EnumIsGoogleMap As Byte
    notGoogleSate = 0
    isGoogleSate = 1
    isBaiduSate = 2
    other = 3
    GoogleMap = isGoogleSate
    EnumGooleMap = isGoogleSate
    AMap = isGoogleSate
    standard = notGoogleSate
    baidu = isBaiduSate
    isBaidu = isBaiduSate
    百度 = isBaiduSate
    ' names 006_Pelnera writes
    [False] = notGoogleSate
    [True] = isGoogleSate
End Enum
Public Enum EnumAddrResult As Byte
    无 = 0
    有 = 1
End Enum

End Namespace
