' Stand-in for the service center that Pelnera connects to (stubs/ServiceCenter), not the real center.
' The center's data: its own fields, users, groups, vehicles, drivers, the history of positions, the
' photos the terminals took and the places the address link names, read from
' the files in the data folder. Changes made by clients are written back to those files. Positions
' sent while the stand-in runs are kept in memory beside the history, so a track asked for the
' current day finds what the client saw.

Imports System.Globalization

Public Class CenterData
    Public ReadOnly SyncRoot As New Object
    Public ReadOnly Center As TextTable
    Public ReadOnly Users As TextTable
    Public ReadOnly Groups As TextTable
    Public ReadOnly Vehicles As TextTable
    Public ReadOnly Drivers As TextTable
    Public ReadOnly Positions As TextTable
    Public ReadOnly Places As TextTable
    Public ReadOnly Photos As TextTable
    ''' <summary>The data folder; the pictures of photos.txt are in its photos folder.</summary>
    Public ReadOnly DataDir As String
    Public ReadOnly MapObjects As TextTable
    Public ReadOnly MapAlerts As TextTable
    ''' <summary>The folder of each center's calls (&lt;center&gt;\calls.json), the WebServices stand-in's data\wxopen.</summary>
    Public ReadOnly CallsDir As String
    Private ReadOnly livePositions As New List(Of Dictionary(Of String, String))

    Public Sub New(dataDir As String, callsDir As String)
        Me.DataDir = dataDir
        Me.CallsDir = callsDir
        Center = New TextTable(Path.Combine(dataDir, "center.txt"))
        Users = New TextTable(Path.Combine(dataDir, "users.txt"))
        Groups = New TextTable(Path.Combine(dataDir, "groups.txt"))
        Vehicles = New TextTable(Path.Combine(dataDir, "vehicles.txt"))
        Drivers = New TextTable(Path.Combine(dataDir, "drivers.txt"))
        Positions = New TextTable(Path.Combine(dataDir, "positions.txt"))
        Places = New TextTable(Path.Combine(dataDir, "places.txt"))
        Photos = New TextTable(Path.Combine(dataDir, "photos.txt"))
        MapObjects = New TextTable(Path.Combine(dataDir, "mapobjects.txt"))
        MapAlerts = New TextTable(Path.Combine(dataDir, "mapalerts.txt"))
    End Sub

    Public Function FindUser(userName As String) As Dictionary(Of String, String)
        SyncLock SyncRoot
            Return Users.Find("UserName", userName).FirstOrDefault()
        End SyncLock
    End Function

    ''' <summary>
    ''' The vehicles a user sees: those of the user's center.
    ''' </summary>
    Public Function VehiclesOf(user As Dictionary(Of String, String)) As List(Of Dictionary(Of String, String))
        SyncLock SyncRoot
            Return Vehicles.Find("Centersn", user("CenterSN"))
        End SyncLock
    End Function

    ''' <summary>
    ''' The groups a user sees: those of the user's center and the shared ones.
    ''' </summary>
    Public Function GroupsOf(user As Dictionary(Of String, String)) As List(Of Dictionary(Of String, String))
        SyncLock SyncRoot
            Return Groups.Rows.Where(Function(g) g("Centersn") = user("CenterSN") OrElse g("IsShare") = "1").ToList()
        End SyncLock
    End Function

    ''' <summary>
    ''' A vehicle of the user named by terminal id, vehicle serial or plate, as commands name it.
    ''' </summary>
    Public Function FindVehicle(user As Dictionary(Of String, String), key As String) As Dictionary(Of String, String)
        Return VehiclesOf(user).FirstOrDefault(Function(v) v("TID") = key OrElse v("Vsn") = key OrElse v("VehicleNO") = key)
    End Function

    ''' <summary>
    ''' The stored history of one terminal, in time order.
    ''' </summary>
    Public Function HistoryOf(tid As String) As List(Of Dictionary(Of String, String))
        SyncLock SyncRoot
            Return Positions.Find("TID", tid).OrderBy(Function(p) ParseDate(p("Time"))).ToList()
        End SyncLock
    End Function

    Public Sub AddLivePosition(position As Dictionary(Of String, String))
        SyncLock SyncRoot
            livePositions.Add(position)
            If livePositions.Count > 100000 Then livePositions.RemoveAt(0)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Stored and live positions of a terminal between two times, in time order.
    ''' </summary>
    Public Function PositionsBetween(tid As String, startTime As Date, endTime As Date) As List(Of Dictionary(Of String, String))
        SyncLock SyncRoot
            Return Positions.Rows.Concat(livePositions).
                Where(Function(p) p("TID") = tid AndAlso ParseDate(p("Time")) >= startTime AndAlso ParseDate(p("Time")) <= endTime).
                OrderBy(Function(p) ParseDate(p("Time"))).ToList()
        End SyncLock
    End Function

    Public Function LastLivePosition(tid As String) As Dictionary(Of String, String)
        SyncLock SyncRoot
            Return livePositions.LastOrDefault(Function(p) p("TID") = tid)
        End SyncLock
    End Function

    ''' <summary>
    ''' The name of the place nearest to a position, Nothing when there is no place.
    ''' </summary>
    Public Function NearestPlace(lng As Double, lat As Double) As String
        SyncLock SyncRoot
            Dim nearest = Places.Rows.OrderBy(Function(p) Kilometres(lng, lat, Val(p("Lng")), Val(p("Lat")))).FirstOrDefault()
            Return If(nearest Is Nothing, Nothing, nearest("Name"))
        End SyncLock
    End Function

    ''' <summary>The great-circle distance between two positions, in kilometres.</summary>
    Public Shared Function Kilometres(lng1 As Double, lat1 As Double, lng2 As Double, lat2 As Double) As Double
        Dim phi1 As Double = lat1 * Math.PI / 180, phi2 As Double = lat2 * Math.PI / 180
        Dim dLat As Double = phi2 - phi1, dLng As Double = (lng2 - lng1) * Math.PI / 180
        Dim h As Double = Math.Sin(dLat / 2) ^ 2 + Math.Cos(phi1) * Math.Cos(phi2) * Math.Sin(dLng / 2) ^ 2
        Return 6371 * 2 * Math.Asin(Math.Sqrt(h))
    End Function

    ''' <summary>
    ''' Dates in the data files are yyyy-MM-dd HH:mm:ss; dates from the client are in its culture.
    ''' </summary>
    Public Shared Function ParseDate(text As String) As Date
        Dim d As Date
        If Date.TryParseExact(text, WireFormat.DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        If Date.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then Return d
        If Date.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        Return Date.MinValue
    End Function
End Class
