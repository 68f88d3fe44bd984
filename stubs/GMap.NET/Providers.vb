' Stand-in for GMap.NET's map providers (the stock ones the client names, plus the fork's MapABC,
' QQ, Baidu and GaoDe providers). A provider here is a name and a database id; it loads no tiles.
Namespace GMap.NET.MapProviders

    Public MustInherit Class GMapProvider
        Private ReadOnly dbIdValue As Integer

        ''' <summary>Each provider has a fixed database id, the number kept in the settings.</summary>
        Protected Sub New(dbId As Integer)
            dbIdValue = dbId
            ' Each construction draws a new random Guid, so Id changes from run to run and
            ' TryGetProvider(Guid) only finds an Id read in the same process. GMap.NET gives each
            ' provider a fixed Guid.
            Id = Guid.NewGuid()
        End Sub

        Public MustOverride ReadOnly Property Name As String
        Public ReadOnly Property Id As Guid
        ''' <summary>
        ''' DbId here is the small fixed number that each subclass passes to the constructor.
        ''' GMap.NET instead derives DbId by hashing the provider's Guid.
        ''' </summary>
        Public ReadOnly Property DbId As Integer
            Get
                Return dbIdValue
            End Get
        End Property
        Public Property MinZoom As Integer = 1
        Public Property MaxZoom As Integer? = 21

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class EmptyProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New EmptyProvider
        Private Sub New()
            MyBase.New(1)
        End Sub
        Public Overrides ReadOnly Property Name As String = "None"
    End Class

    Public Class GoogleMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleMapProvider
        Private Sub New()
            MyBase.New(2)
        End Sub
        Public Overrides ReadOnly Property Name As String = "GoogleMap"
    End Class
    Public Class GoogleSatelliteMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleSatelliteMapProvider
        Private Sub New()
            MyBase.New(3)
        End Sub
        Public Overrides ReadOnly Property Name As String = "GoogleSatelliteMap"
    End Class
    Public Class GoogleHybridMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleHybridMapProvider
        Private Sub New()
            MyBase.New(4)
        End Sub
        Public Overrides ReadOnly Property Name As String = "GoogleHybridMap"
    End Class
    Public Class GoogleTerrainMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleTerrainMapProvider
        Private Sub New()
            MyBase.New(5)
        End Sub
        Public Overrides ReadOnly Property Name As String = "GoogleTerrainMap"
    End Class
    Public Class GoogleChinaMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleChinaMapProvider
        Private Sub New()
            MyBase.New(6)
        End Sub
        Public Overrides ReadOnly Property Name As String = "GoogleChinaMap"
    End Class
    Public Class GoogleChinaSatelliteMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleChinaSatelliteMapProvider
        Private Sub New()
            MyBase.New(7)
        End Sub
        Public Overrides ReadOnly Property Name As String = "GoogleChinaSatelliteMap"
    End Class
    Public Class GoogleChinaHybridMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleChinaHybridMapProvider
        Private Sub New()
            MyBase.New(8)
        End Sub
        Public Overrides ReadOnly Property Name As String = "GoogleChinaHybridMap"
    End Class
    Public Class GoogleChinaTerrainMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleChinaTerrainMapProvider
        Private Sub New()
            MyBase.New(9)
        End Sub
        Public Overrides ReadOnly Property Name As String = "GoogleChinaTerrainMap"
    End Class
    Public Class BingMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New BingMapProvider
        Private Sub New()
            MyBase.New(10)
        End Sub
        Public Overrides ReadOnly Property Name As String = "BingMap"
    End Class
    Public Class BingSatelliteMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New BingSatelliteMapProvider
        Private Sub New()
            MyBase.New(11)
        End Sub
        Public Overrides ReadOnly Property Name As String = "BingSatelliteMap"
    End Class
    Public Class BingHybridMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New BingHybridMapProvider
        Private Sub New()
            MyBase.New(12)
        End Sub
        Public Overrides ReadOnly Property Name As String = "BingHybridMap"
    End Class
    Public Class YahooMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New YahooMapProvider
        Private Sub New()
            MyBase.New(13)
        End Sub
        Public Overrides ReadOnly Property Name As String = "YahooMap"
    End Class
    Public Class YahooSatelliteMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New YahooSatelliteMapProvider
        Private Sub New()
            MyBase.New(14)
        End Sub
        Public Overrides ReadOnly Property Name As String = "YahooSatelliteMap"
    End Class
    Public Class YahooHybridMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New YahooHybridMapProvider
        Private Sub New()
            MyBase.New(15)
        End Sub
        Public Overrides ReadOnly Property Name As String = "YahooHybridMap"
    End Class
    Public Class ArcGIS_World_Physical_MapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New ArcGIS_World_Physical_MapProvider
        Private Sub New()
            MyBase.New(16)
        End Sub
        Public Overrides ReadOnly Property Name As String = "ArcGIS_World_Physical_Map"
    End Class
    Public Class OpenStreetMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New OpenStreetMapProvider
        Private Sub New()
            MyBase.New(17)
        End Sub
        Public Overrides ReadOnly Property Name As String = "OpenStreetMap"
    End Class
    Public Class MapABCProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New MapABCProvider
        Private Sub New()
            MyBase.New(18)
        End Sub
        Public Overrides ReadOnly Property Name As String = "MapABC"
    End Class
    Public Class QQSateMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New QQSateMapProvider
        Private Sub New()
            MyBase.New(19)
        End Sub
        Public Overrides ReadOnly Property Name As String = "QQSateMap"
    End Class
    Public Class BaiduMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New BaiduMapProvider
        Private Sub New()
            MyBase.New(20)
        End Sub
        Public Overrides ReadOnly Property Name As String = "BaiduMap"
    End Class
    Public Class GaoDeMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New GaoDeMapProvider
        Private Sub New()
            MyBase.New(21)
        End Sub
        Public Overrides ReadOnly Property Name As String = "GaoDeMap"
    End Class
    Public Class GaoDeSateMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New GaoDeSateMapProvider
        Private Sub New()
            MyBase.New(22)
        End Sub
        Public Overrides ReadOnly Property Name As String = "GaoDeSateMap"
    End Class

    ''' <summary>The providers by name, and the list of all of them.</summary>
    Partial Public NotInheritable Class GMapProviders
        Private Sub New()
        End Sub
        Public Shared ReadOnly EmptyProvider As EmptyProvider = MapProviders.EmptyProvider.Instance
        Public Shared ReadOnly GoogleMap As GoogleMapProvider = GoogleMapProvider.Instance
        Public Shared ReadOnly GoogleSatelliteMap As GoogleSatelliteMapProvider = GoogleSatelliteMapProvider.Instance
        Public Shared ReadOnly GoogleHybridMap As GoogleHybridMapProvider = GoogleHybridMapProvider.Instance
        Public Shared ReadOnly GoogleTerrainMap As GoogleTerrainMapProvider = GoogleTerrainMapProvider.Instance
        Public Shared ReadOnly GoogleChinaMap As GoogleChinaMapProvider = GoogleChinaMapProvider.Instance
        Public Shared ReadOnly GoogleChinaSatelliteMap As GoogleChinaSatelliteMapProvider = GoogleChinaSatelliteMapProvider.Instance
        Public Shared ReadOnly GoogleChinaHybridMap As GoogleChinaHybridMapProvider = GoogleChinaHybridMapProvider.Instance
        Public Shared ReadOnly GoogleChinaTerrainMap As GoogleChinaTerrainMapProvider = GoogleChinaTerrainMapProvider.Instance
        Public Shared ReadOnly BingMap As BingMapProvider = BingMapProvider.Instance
        Public Shared ReadOnly BingSatelliteMap As BingSatelliteMapProvider = BingSatelliteMapProvider.Instance
        Public Shared ReadOnly BingHybridMap As BingHybridMapProvider = BingHybridMapProvider.Instance
        Public Shared ReadOnly YahooMap As YahooMapProvider = YahooMapProvider.Instance
        Public Shared ReadOnly YahooSatelliteMap As YahooSatelliteMapProvider = YahooSatelliteMapProvider.Instance
        Public Shared ReadOnly YahooHybridMap As YahooHybridMapProvider = YahooHybridMapProvider.Instance
        Public Shared ReadOnly ArcGIS_World_Physical_Map As ArcGIS_World_Physical_MapProvider = ArcGIS_World_Physical_MapProvider.Instance
        Public Shared ReadOnly OpenStreetMap As OpenStreetMapProvider = OpenStreetMapProvider.Instance
        Public Shared ReadOnly MapABC As MapABCProvider = MapABCProvider.Instance
        Public Shared ReadOnly QQSateMap As QQSateMapProvider = QQSateMapProvider.Instance
        Public Shared ReadOnly BaiduMap As BaiduMapProvider = BaiduMapProvider.Instance
        Public Shared ReadOnly MapGaoDe As GaoDeMapProvider = GaoDeMapProvider.Instance
        Public Shared ReadOnly SateGaoDe As GaoDeSateMapProvider = GaoDeSateMapProvider.Instance

        Public Shared ReadOnly List As New List(Of GMapProvider) From {
            GoogleMap, GoogleSatelliteMap, GoogleHybridMap, GoogleTerrainMap, GoogleChinaMap, GoogleChinaSatelliteMap,
            GoogleChinaHybridMap, GoogleChinaTerrainMap, BingMap, BingSatelliteMap, BingHybridMap, YahooMap,
            YahooSatelliteMap, YahooHybridMap, ArcGIS_World_Physical_Map, OpenStreetMap, MapABC, QQSateMap, BaiduMap,
            MapGaoDe, SateGaoDe}

        Public Shared Function TryGetProvider(id As Guid) As GMapProvider
            Return List.FirstOrDefault(Function(p) p.Id = id)
        End Function

        Public Shared Function TryGetProvider(dbId As Integer) As GMapProvider
            Return List.FirstOrDefault(Function(p) p.DbId = dbId)
        End Function
    End Class
End Namespace
