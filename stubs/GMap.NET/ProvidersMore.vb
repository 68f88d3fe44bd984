' Stand-in for GMap.NET's map providers (stubs/GMap.NET): the QQ, TianDiTu and Yahoo China maps that
' the client's map menus (FrmGisClientNew: 平面, 地形图, 天地图 道路图/卫星图, Yahoo中国) switch to.
' Like the others here, a provider is a name and a database id; it loads no tiles.
Namespace GMap.NET.MapProviders

    Public Class QQMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New QQMapProvider
        Private Sub New()
            MyBase.New(23)
        End Sub
        Public Overrides ReadOnly Property Name As String = "QQMap"
    End Class
    Public Class QQTerrainMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New QQTerrainMapProvider
        Private Sub New()
            MyBase.New(24)
        End Sub
        Public Overrides ReadOnly Property Name As String = "QQTerrainMap"
    End Class
    Public Class TianDiTuMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New TianDiTuMapProvider
        Private Sub New()
            MyBase.New(25)
        End Sub
        Public Overrides ReadOnly Property Name As String = "TianDiTuMap"
    End Class
    Public Class TianDiTuSateMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New TianDiTuSateMapProvider
        Private Sub New()
            MyBase.New(26)
        End Sub
        Public Overrides ReadOnly Property Name As String = "TianDiTuSateMap"
    End Class
    Public Class YahooChinaMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New YahooChinaMapProvider
        Private Sub New()
            MyBase.New(27)
        End Sub
        Public Overrides ReadOnly Property Name As String = "YahooChinaMap"
    End Class

    Partial Public NotInheritable Class GMapProviders
        Public Shared ReadOnly QQMap As QQMapProvider = QQMapProvider.Instance
        Public Shared ReadOnly QQTerrainMap As QQTerrainMapProvider = QQTerrainMapProvider.Instance
        Public Shared ReadOnly TianDiTuMap As TianDiTuMapProvider = TianDiTuMapProvider.Instance
        Public Shared ReadOnly TianDiTuSateMap As TianDiTuSateMapProvider = TianDiTuSateMapProvider.Instance
        Public Shared ReadOnly YahooChinaMap As YahooChinaMapProvider = YahooChinaMapProvider.Instance

        ''' <summary>These providers join the list after its initialiser has run.</summary>
        Shared Sub New()
            List.AddRange({CType(QQMap, GMapProvider), QQTerrainMap, TianDiTuMap, TianDiTuSateMap, YahooChinaMap})
        End Sub
    End Class
End Namespace
