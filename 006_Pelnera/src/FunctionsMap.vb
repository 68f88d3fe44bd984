Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports WindowsControlLibrary

''' <summary>
''' The helpers of Functions that the map menus and the alert readers call and that no other piece
''' holds: switching the map provider, and reading a load state.
''' </summary>
Partial Module Functions

    ''' <summary>
    ''' After a provider is chosen: notes whether it is a satellite (Google-style) or Baidu map, the
    ''' kind that decides how positions are corrected before they are drawn.
    ''' </summary>
    Public Sub CorrectMap(ByVal map As GMapControl, ByVal p As GMapProvider, ByRef isGoogleSateMap As EnumIsGoogleMap)
        isGoogleSateMap = IsGoogleMap(map)
    End Sub

    ''' <summary>
    ''' A map menu: shows the provider on the map, notes its kind (CorrectMap) and keeps it as the
    ''' map of the next start (appCureentMap).
    ''' </summary>
    Public Sub ResetMap(ByVal mapName As String, ByVal p As GMapProvider, ByVal map As GMapControl, ByRef isGoogleSateMap As EnumIsGoogleMap)
        Try
            map.MapProvider = p
            CorrectMap(map, p, isGoogleSateMap)
            My.Settings.appCureentMap = p.DbId
            map.ReloadMap()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ResetMap " & mapName)
        End Try
    End Sub

    ''' <summary>Reads a load state sent as its number; text that is no number leaves it unchanged.</summary>
    Public Sub BatchLoadOn(ByRef loadOn As EnumLoadOnState, ByVal s As String)
        Dim b As Byte
        If Byte.TryParse(s, b) Then loadOn = CType(b, EnumLoadOnState)
    End Sub
End Module
