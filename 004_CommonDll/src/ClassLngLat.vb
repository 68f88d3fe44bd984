''' <summary>
''' The kinds of coordinates that CorrectLngLat (NetLibrary.Mapx.ModuleMapx) takes, as 001's
''' ClassWriteDBManaual names them: the values of NetLibrary.Mapx.EnumIsGoogleMap, and GPS数据 for a
''' GPS (WGS-84) position that is moved to the map's datum like notGoogleSate.
''' </summary>
Public Class ClassLngLat
    Public Enum EnumIsGoogleMap As Byte
        notGoogleSate = 0
        isGoogleSate = 1
        isBaiduSate = 2
        other = 3
        GPS数据 = notGoogleSate
    End Enum
End Class
