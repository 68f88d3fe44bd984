' Shows one vehicle on a GMap control and keeps it in view as position messages arrive. Load
' initializes the map and creates the animation overlay held in lyrMyLayer. DoRecStr depends on
' that overlay existing: it draws the car on it for each received message and pans only when the
' point falls outside the visible area. The menu items only swap the tile provider.
Option Explicit On

Public Class FormSingleMonitor
    Dim lyrMyLayer As GMap.NET.WindowsForms.GMapOverlay
    Dim isGoogleSateMap As Boolean

    ''' <summary>
    ''' Starts as an empty list, so VehicleList returns Nothing only if a caller assigns Nothing
    ''' through the setter.
    ''' </summary>
    Private vehicleListValue As List(Of WindowsControlLibrary.ClassVehicleInfo) = New List(Of WindowsControlLibrary.ClassVehicleInfo)

    Private Sub FormSingleMonitor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            Call InitGmap(GMapControlMain1, isGoogleSateMap)
            Me.Text = appDisplayTitle

            ' A failure to create the overlay is shown to the user in a message box instead of
            ' being logged, and the outer handler never sees it.
            Try
                CreateAnimationLyr(GMapControlMain1, lyrMyLayer)

            Catch ex As Exception
                MsgBox(ex.Message & "LOAD" & ex.Message)
            End Try

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "FormSingleMonitor_Load")
        End Try
    End Sub

    Sub DoRecStr(v As WindowsControlLibrary.ClassVehicleInfo, sm As WindowsControlLibrary.ClassSendMsg)
        Call DrawCar(sm, v.VehicleNO, lyrMyLayer, False, GMapControlMain1, "", True, v.VehicleType, CType(162, WindowsControlLibrary.EnumGBAlarm))
        ' The two calls take coordinates in opposite order: IsContainsPoint takes latitude then
        ' longitude as Single, while MapCenter takes longitude then latitude as Double.
        If Not IsContainsPoint(GMapControlMain1, CSng(sm.MyRecLatitude), CSng(sm.MyRecLongtitude)) Then
            MapCenter(CType(sm.MyRecLongtitude, Double), CType(sm.MyRecLatitude, Double), GMapControlMain1, True)
        End If
    End Sub

    Private Sub GOOGLE中国ToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles GOOGLE中国ToolStripMenuItem.Click
        GMapControlMain1.MapProvider = GMap.NET.MapProviders.GMapProviders.GoogleChinaMap
    End Sub

    Private Sub GOOGLE卫星ToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles GOOGLE卫星ToolStripMenuItem.Click
        GMapControlMain1.MapProvider = GMap.NET.MapProviders.GMapProviders.GoogleChinaSatelliteMap
    End Sub

    Private Sub GOOGLE混合ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GOOGLE混合ToolStripMenuItem.Click
        GMapControlMain1.MapProvider = GMap.NET.MapProviders.GMapProviders.GoogleChinaHybridMap
    End Sub

    Private Sub GOOGLE英文ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GOOGLE英文ToolStripMenuItem.Click
        GMapControlMain1.MapProvider = GMap.NET.MapProviders.GMapProviders.GoogleHybridMap
    End Sub

    Property VehicleList() As List(Of WindowsControlLibrary.ClassVehicleInfo)
        Get
            Return vehicleListValue
        End Get
        Set(value As List(Of WindowsControlLibrary.ClassVehicleInfo))
            vehicleListValue = value
        End Set
    End Property
End Class
