Imports System.Configuration
Imports System.Reflection
Imports WebServices

''' <summary>
''' Starts the web services stand-in once for all tests and points the parts' address settings at it,
''' as a user would in the program's settings.
''' </summary>
Public Module StandIn
    Private server As StandInServer
    Private ReadOnly startLock As New Object

    Public ReadOnly Property Base As String
        Get
            SyncLock startLock
                If server Is Nothing Then
                    server = New StandInServer(StandInServer.FreePort())
                    server.Start()
                End If
                Return server.BaseAddress
            End SyncLock
        End Get
    End Property

    ''' <summary>Sets the named address settings of the part that holds the type to the stand-in.</summary>
    Public Sub PointAt(partType As Type, ParamArray names As String())
        Dim settingsType = partType.Assembly.GetTypes().First(Function(t) t.FullName.EndsWith(".My.MySettings"))
        Dim settings = CType(settingsType.GetProperty("Default", BindingFlags.Public Or BindingFlags.Static).GetValue(Nothing), ApplicationSettingsBase)
        For Each name In names
            settings(name) = If(name = "appZJXLApiAddr", "http://{0}", Base)
        Next
    End Sub

    ''' <summary>Waits for an event raised on another thread.</summary>
    Public Function Wait(signal As Threading.ManualResetEventSlim) As Boolean
        Return signal.Wait(15000)
    End Function

    Public Function SmsTo(mobile As String) As List(Of SmsRecord)
        Return StandInServer.SentSms().Where(Function(s) s.Mobiles.Split(","c).Contains(mobile)).ToList()
    End Function
End Module
