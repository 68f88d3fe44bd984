' STAND-IN data: loads the small tables in data\ that the stand-in web services answer from
' (places, cells, Wi-Fi access points, IP ranges, parcels, road blocks, documents, vehicles, talk users,
' weighbridge records, weather). Each table is a plain CSV with a header line; lines starting with # are skipped.
Imports Newtonsoft.Json.Linq

Public Class Place
    Public Property Name As String = ""
    Public Property Address As String = ""
    Public Property Province As String = ""
    Public Property City As String = ""
    Public Property District As String = ""
    Public Property Adcode As String = ""
    Public Property Citycode As String = ""
    Public Property Lng As Double
    Public Property Lat As Double
    Public Property Id As String = ""

    Public ReadOnly Property FullAddress As String
        Get
            Return Province & If(City = Province, "", City) & District & Address
        End Get
    End Property

    Public ReadOnly Property LocationText As String
        Get
            Return Geo.F(Lng) & "," & Geo.F(Lat)
        End Get
    End Property
End Class

Public Module Data
    Public Places As New List(Of Place)
    Public Cells As New List(Of String())
    Public WifiPoints As New List(Of String())
    Public IpRanges As New List(Of String())
    Public Parcels As New List(Of String())
    Public RoadBlocks As New List(Of String())
    Public Documents As New List(Of String())
    Public DocumentLines As New List(Of String())
    Public VehicleTracks As New List(Of String())
    Public TalkUsers As New List(Of String())
    Public Weighings As New List(Of String())
    Public Consigns As New List(Of String())
    Public VehicleStates As New List(Of String())
    Public WeatherDays As New List(Of String())
    Private loadedDir As String

    Public Sub Load(dir As String)
        SyncLock Places
            If loadedDir = dir Then Return
            Places.Clear()
            For Each row In ReadCsv(dir, "places.csv")
                Places.Add(New Place With {.Id = row(0), .Name = row(1), .Address = row(2), .Province = row(3), .City = row(4), .District = row(5),
                                           .Adcode = row(6), .Citycode = row(7), .Lng = Geo.D(row(8)), .Lat = Geo.D(row(9))})
            Next
            Cells = ReadCsv(dir, "cells.csv")
            WifiPoints = ReadCsv(dir, "wifi.csv")
            IpRanges = ReadCsv(dir, "ipranges.csv")
            Parcels = ReadCsv(dir, "parcels.csv")
            RoadBlocks = ReadCsv(dir, "roadblocks.csv")
            Documents = ReadCsv(dir, "documents.csv")
            DocumentLines = ReadCsv(dir, "documentlines.csv")
            VehicleTracks = ReadCsv(dir, "vehicletracks.csv")
            TalkUsers = ReadCsv(dir, "talkusers.csv")
            Weighings = ReadCsv(dir, "weighings.csv")
            Consigns = ReadCsv(dir, "consigns.csv")
            VehicleStates = ReadCsv(dir, "vehiclestates.csv")
            WeatherDays = ReadCsv(dir, "weather.csv")
            loadedDir = dir
        End SyncLock
    End Sub

    Private Function ReadCsv(dir As String, name As String) As List(Of String())
        Dim rows As New List(Of String())
        Dim file = Path.Combine(dir, name)
        If Not IO.File.Exists(file) Then Return rows
        Dim first = True
        For Each line In IO.File.ReadAllLines(file, Encoding.UTF8)
            If line.Trim().Length = 0 OrElse line.StartsWith("#") Then Continue For
            If first Then first = False : Continue For
            rows.Add(line.Split(","c).Select(Function(s) s.Trim()).ToArray())
        Next
        Return rows
    End Function
End Module

''' <summary>Distances and directions on the sphere, and number formatting with a dot.</summary>
Public Module Geo
    Public Function D(s As String) As Double
        Return Double.Parse(s, Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function F(v As Double, Optional digits As Integer = 6) As String
        Return Math.Round(v, digits).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Metres between two points (haversine).</summary>
    Public Function Distance(lng1 As Double, lat1 As Double, lng2 As Double, lat2 As Double) As Double
        Dim r = 6371000.0
        Dim dLat = (lat2 - lat1) * Math.PI / 180, dLng = (lng2 - lng1) * Math.PI / 180
        Dim a = Math.Sin(dLat / 2) ^ 2 + Math.Cos(lat1 * Math.PI / 180) * Math.Cos(lat2 * Math.PI / 180) * Math.Sin(dLng / 2) ^ 2
        Return 2 * r * Math.Asin(Math.Min(1, Math.Sqrt(a)))
    End Function

    ''' <summary>Where the point (lng,lat) lies seen from the place: 正东, 东北, ... ; 内 within 50 m.</summary>
    Public Function Direction(fromLng As Double, fromLat As Double, lng As Double, lat As Double) As String
        If Distance(fromLng, fromLat, lng, lat) < 50 Then Return "内"
        Dim ang = Math.Atan2(lat - fromLat, (lng - fromLng) * Math.Cos(fromLat * Math.PI / 180)) * 180 / Math.PI
        Dim names = {"正东", "东北", "正北", "西北", "正西", "西南", "正南", "东南"}
        Dim idx = CInt(Math.Floor(((ang + 360 + 22.5) Mod 360) / 45)) Mod 8
        Return names(idx)
    End Function

    ''' <summary>The places of the list ordered by distance to the point.</summary>
    Public Function Nearest(lng As Double, lat As Double) As List(Of Place)
        Return Data.Places.OrderBy(Function(p) Distance(p.Lng, p.Lat, lng, lat)).ToList()
    End Function

    ''' <summary>
    ''' Places that hold every word of the keywords (split on spaces) in their name, address, district, city or
    ''' province, limited to a city (name, city code or adcode) when given.
    ''' </summary>
    Public Function Search(keyword As String, Optional city As String = "") As List(Of Place)
        Dim words = If(keyword, "").Split({" "c, "　"c}, StringSplitOptions.RemoveEmptyEntries)
        city = If(city, "").Trim()
        If words.Length = 0 Then Return New List(Of Place)
        Return Data.Places.Where(Function(p) words.All(Function(w) p.Name.Contains(w) OrElse p.Address.Contains(w) OrElse p.District.Contains(w) OrElse p.City.Contains(w) OrElse p.Province.Contains(w) OrElse w.Contains(p.Name)) AndAlso
                                     (city.Length = 0 OrElse city = "全国" OrElse p.City.Contains(city) OrElse city.Contains(p.City.TrimEnd("市"c)) OrElse p.Citycode = city OrElse p.Adcode = city)).ToList()
    End Function

    ''' <summary>Reads "a,b" into two numbers; False when it isn't two numbers.</summary>
    Public Function TryPair(text As String, ByRef a As Double, ByRef b As Double) As Boolean
        Dim parts = If(text, "").Split(","c)
        If parts.Length <> 2 Then Return False
        Return Double.TryParse(parts(0), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, a) AndAlso
               Double.TryParse(parts(1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, b)
    End Function

    Public Function Json(o As Object) As String
        Return Newtonsoft.Json.JsonConvert.SerializeObject(o)
    End Function

    Public Function Xml(s As String) As String
        Return Security.SecurityElement.Escape(If(s, ""))
    End Function
End Module
