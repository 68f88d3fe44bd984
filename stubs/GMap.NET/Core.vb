' Stand-in for GMap.NET (the map control library), written from the calls the Pelnera client makes.
' It keeps what it is handed (positions, overlays, markers, routes, polygons) and answers the
' coordinate conversions with the Web Mercator projection; no tiles are loaded.
Imports System.Collections.ObjectModel

Namespace GMap.NET

    ''' <summary>A latitude/longitude pair.</summary>
    <Serializable>
    Public Structure PointLatLng
        Public Shared ReadOnly Empty As PointLatLng = New PointLatLng()
        Private latValue As Double
        Private lngValue As Double
        Private notEmpty As Boolean

        Public Sub New(lat As Double, lng As Double)
            latValue = lat
            lngValue = lng
            notEmpty = True
        End Sub

        Public Property Lat As Double
            Get
                Return latValue
            End Get
            Set(value As Double)
                latValue = value
                notEmpty = True
            End Set
        End Property

        Public Property Lng As Double
            Get
                Return lngValue
            End Get
            Set(value As Double)
                lngValue = value
                notEmpty = True
            End Set
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Not notEmpty
            End Get
        End Property

        Public Shared Operator =(a As PointLatLng, b As PointLatLng) As Boolean
            Return a.latValue = b.latValue AndAlso a.lngValue = b.lngValue AndAlso a.notEmpty = b.notEmpty
        End Operator

        Public Shared Operator <>(a As PointLatLng, b As PointLatLng) As Boolean
            Return Not a = b
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is PointLatLng AndAlso Me = CType(obj, PointLatLng)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return latValue.GetHashCode() Xor lngValue.GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{{Lat={0}, Lng={1}}}", latValue, lngValue)
        End Function
    End Structure

    ''' <summary>A rectangle in degrees, given by its top-left corner and its size.</summary>
    Public Structure RectLatLng
        Public Property Lat As Double
        Public Property Lng As Double
        Public Property WidthLng As Double
        Public Property HeightLat As Double

        Public Sub New(lat As Double, lng As Double, widthLng As Double, heightLat As Double)
            Me.Lat = lat
            Me.Lng = lng
            Me.WidthLng = widthLng
            Me.HeightLat = heightLat
        End Sub

        Public ReadOnly Property LocationTopLeft As PointLatLng
            Get
                Return New PointLatLng(Lat, Lng)
            End Get
        End Property

        Public ReadOnly Property LocationRightBottom As PointLatLng
            Get
                Return New PointLatLng(Lat - HeightLat, Lng + WidthLng)
            End Get
        End Property

        Public Function Contains(lat As Double, lng As Double) As Boolean
            Return lng >= Me.Lng AndAlso lng < Me.Lng + WidthLng AndAlso lat > Me.Lat - HeightLat AndAlso lat <= Me.Lat
        End Function

        Public Function Contains(pt As PointLatLng) As Boolean
            Return Contains(pt.Lat, pt.Lng)
        End Function
    End Structure

    ''' <summary>A point in pixels.</summary>
    Public Structure GPoint
        Public Property X As Long
        Public Property Y As Long
        Public Sub New(x As Long, y As Long)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public Enum AccessMode
        ServerOnly
        ServerAndCache
        CacheOnly
    End Enum

    Public Enum MouseWheelZoomType
        MousePositionAndCenter
        MousePositionWithoutCenter
        ViewCenter
    End Enum

    ''' <summary>A polyline with a name; the distance is the sum of its legs in kilometres.</summary>
    Public Class MapRoute
        Public ReadOnly Points As New List(Of PointLatLng)
        Public Name As String
        Public Tag As Object

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Sub New(points As IEnumerable(Of PointLatLng), name As String)
            Me.Points.AddRange(points)
            Me.Name = name
        End Sub

        Public Sub Clear()
            Points.Clear()
        End Sub

        Public ReadOnly Property From As PointLatLng?
            Get
                If Points.Count > 0 Then Return Points(0)
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property [To] As PointLatLng?
            Get
                If Points.Count > 1 Then Return Points(Points.Count - 1)
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Distance As Double
            Get
                Dim d As Double = 0
                For i As Integer = 1 To Points.Count - 1
                    d += Projections.MercatorProjection.GetDistance(Points(i - 1), Points(i))
                Next
                Return d
            End Get
        End Property
    End Class

    ''' <summary>Cache settings of the map manager; the stand-in keeps them and loads nothing.</summary>
    Public Class GMaps
        Public Shared ReadOnly Instance As New GMaps
        Public Property Mode As AccessMode = AccessMode.ServerAndCache
        Public Property UseGeocoderCache As Boolean
        Public Property UseMemoryCache As Boolean
        Public Property UsePlacemarkCache As Boolean
        Public Property UseRouteCache As Boolean
        Public Property UseDirectionsCache As Boolean
        Public Property UseUrlCache As Boolean
        ''' <summary>The tile cache on disk; the stand-in loads no tiles, so it holds none.</summary>
        Public ReadOnly Property PrimaryCache As New PureImageCache
    End Class

    ''' <summary>The stand-in's tile cache: empty, as the stand-in loads no tiles.</summary>
    Public Class PureImageCache
        ''' <summary>Deletes the tiles cached before the date (of one map type, or all with Nothing); returns how many.</summary>
        Public Function DeleteOlderThan(ByVal [date] As DateTime, ByVal type As Integer?) As Integer
            ' Both arguments are ignored and nothing is deleted, so the count is always 0, whereas
            ' the library's disk cache removes the tiles older than the date and counts them.
            Return 0
        End Function
    End Class

End Namespace

Namespace GMap.NET.ObjectModel
    ''' <summary>An observable collection that takes a lock for its changes.</summary>
    Public Class ObservableCollectionThreadSafe(Of T)
        Inherits ObservableCollection(Of T)

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            SyncLock Me
                MyBase.InsertItem(index, item)
            End SyncLock
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            SyncLock Me
                MyBase.RemoveItem(index)
            End SyncLock
        End Sub

        Protected Overrides Sub ClearItems()
            SyncLock Me
                MyBase.ClearItems()
            End SyncLock
        End Sub
    End Class
End Namespace

Namespace GMap.NET.Internals
    ''' <summary>Holds nothing: the client imports this namespace only.</summary>
    Friend Module InternalsPlaceholder
    End Module
End Namespace

Namespace GMap.NET.Projections
    ''' <summary>Web Mercator on 256-pixel tiles, as the map providers use.</summary>
    Public Class MercatorProjection
        Public Const TileSize As Integer = 256
        Private Const EarthRadiusKm As Double = 6378.137

        Public Shared Function MapSize(zoom As Double) As Double
            Return TileSize * Math.Pow(2, zoom)
        End Function

        Public Shared Function FromLatLngToPixel(lat As Double, lng As Double, zoom As Double) As PointF
            lat = Math.Max(-85.05112878, Math.Min(85.05112878, lat))
            Dim size As Double = MapSize(zoom)
            Dim x As Double = (lng + 180) / 360
            Dim sinLat As Double = Math.Sin(lat * Math.PI / 180)
            Dim y As Double = 0.5 - Math.Log((1 + sinLat) / (1 - sinLat)) / (4 * Math.PI)
            Return New PointF(CSng(x * size), CSng(y * size))
        End Function

        Public Shared Function FromPixelToLatLng(x As Double, y As Double, zoom As Double) As PointLatLng
            Dim size As Double = MapSize(zoom)
            Dim xx As Double = x / size - 0.5
            Dim yy As Double = 0.5 - y / size
            Dim lat As Double = 90 - 360 * Math.Atan(Math.Exp(-yy * 2 * Math.PI)) / Math.PI
            Dim lng As Double = 360 * xx
            Return New PointLatLng(lat, lng)
        End Function

        ''' <summary>Great-circle distance in kilometres.</summary>
        Public Shared Function GetDistance(p1 As PointLatLng, p2 As PointLatLng) As Double
            Dim dLat1 As Double = p1.Lat * Math.PI / 180, dLat2 As Double = p2.Lat * Math.PI / 180
            Dim dLat As Double = dLat2 - dLat1
            Dim dLng As Double = (p2.Lng - p1.Lng) * Math.PI / 180
            Dim a As Double = Math.Pow(Math.Sin(dLat / 2), 2) + Math.Cos(dLat1) * Math.Cos(dLat2) * Math.Pow(Math.Sin(dLng / 2), 2)
            Return EarthRadiusKm * 2 * Math.Atan2(Math.Sqrt(a), Math.Sqrt(1 - a))
        End Function
    End Class
End Namespace
