''' <summary>
''' Shows one vehicle on a GMap.NET map. Load prepares the map and an overlay, and DoRecStr is then
''' called with each received position. It redraws the vehicle's marker on that overlay and
''' recenters the map when the point has left the visible area. Menu items switch the tile provider
''' between Google map styles, and VehicleList holds a vehicle list that is set from outside.
''' </summary>
Public Class FormSingleMonitor


    ''' <summary>
    ''' The same overlay field is passed to CreateAnimationLyr on load and to DrawCar on every
    ''' DoRecStr call, so drawing relies on Load having run.
    ''' </summary>
    Private lyrMyLayer As GMap.NET.WindowsForms.GMapOverlay '车辆标识图层
    Private isGoogleSateMap As Boolean '是否为Google卫星图标志

    Private vehicleListValue As New List(Of WindowsControlLibrary.ClassVehicleInfo)

    Private Sub FormSingleMonitor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Errors in map setup or the title reach the outer handler and are only logged, while
            ' errors in the overlay step below are shown in a message box.
            Functions.InitGmap(GMapControlMain1, isGoogleSateMap)

            '显示标题文
            Me.Text = Functions.GetDisplayTitle
            Try
                Functions.CreateAnimationLyr(GMapControlMain1, lyrMyLayer)
            Catch ex As Exception
                MsgBox(ex.Message & "LOAD" & ex.Message)
            End Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormSingleMonitor_Load")
        End Try

    End Sub

    Public Sub DoRecStr(ByVal v As WindowsControlLibrary.ClassVehicleInfo, ByVal sm As WindowsControlLibrary.ClassSendMsg)
        ' The value 162 is cast straight to the alarm enum, and the empty string and the two flags
        ' pass fixed options to DrawCar for every update.
        Functions.DrawCar(sm, v.VehicleNO, lyrMyLayer, False, GMapControlMain1, "", True, v.VehicleType, CType(162, WindowsControlLibrary.EnumGBAlarm))

        ' IsContainsPoint takes latitude before longitude, but MapCenter below takes longitude
        ' first, so keep both argument orders when editing.
        If Not Functions.IsContainsPoint(GMapControlMain1, sm.MyRecLatitude, sm.MyRecLongtitude) Then
            Dim lon As Decimal = sm.MyRecLongtitude
            Dim lat As Decimal = sm.MyRecLatitude
            ' Recentering happens only when the new point is outside the current view, so the map
            ' stays still while the vehicle moves within it.
            Functions.MapCenter(lon, lat, GMapControlMain1, True)
        End If
    End Sub


    '\\\\\\\\\\\\\\\\\\\\\\\\\\\\\GO MAP TOOL
    Private Sub GOOGLE中国ToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GOOGLE中国ToolStripMenuItem.Click
        ' Switching the provider leaves isGoogleSateMap unchanged, because that flag is only
        ' passed to InitGmap at load.
        Me.GMapControlMain1.MapProvider = GMap.NET.MapProviders.GMapProviders.GoogleChinaMap
    End Sub

    Private Sub GOOGLE卫星ToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GOOGLE卫星ToolStripMenuItem.Click
        Me.GMapControlMain1.MapProvider = GMap.NET.MapProviders.GMapProviders.GoogleChinaSatelliteMap
    End Sub

    Private Sub GOOGLE混合ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GOOGLE混合ToolStripMenuItem.Click
        Me.GMapControlMain1.MapProvider = GMap.NET.MapProviders.GMapProviders.GoogleChinaHybridMap
    End Sub

    Private Sub GOOGLE英文ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GOOGLE英文ToolStripMenuItem.Click
        Me.GMapControlMain1.MapProvider = GMap.NET.MapProviders.GMapProviders.GoogleHybridMap
    End Sub

    '**************************属性
    Public Property VehicleList() As List(Of WindowsControlLibrary.ClassVehicleInfo)
        Get
            ' Returns the list itself rather than a copy, so changes made by callers affect this
            ' form's list.
            Return Me.vehicleListValue
        End Get
        Set(ByVal value As List(Of WindowsControlLibrary.ClassVehicleInfo))
            ' Replaces the stored reference, and a Nothing value is kept as it is.
            Me.vehicleListValue = value
        End Set
    End Property


End Class
