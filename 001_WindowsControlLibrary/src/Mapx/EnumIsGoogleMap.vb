' Byte codes choosing the map's base layer: Google, Baidu or other.
Namespace Mapx
''' <summary>
''' 地图是否使用google底图
''' </summary>
''' <remarks></remarks>
Public Enum EnumIsGoogleMap As Byte
    notGoogleSate = 0
    isGoogleSate = 1
    isBaiduSate = 2
    other = 3
End Enum
End Namespace
