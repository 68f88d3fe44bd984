' Drives a vehicle track-playback window: loading the form sets the grid columns from settings,
' points the map at the saved provider and view, and creates the overlays that later steps draw
' into. The download button uses the downloadOk flag to block a new request while one is running.
' It then clears the overlays and the shared trackRoute, builds the request from the picker, the
' vehicle combo and the check boxes, and passes the returned point list to TrackAdd.
' CreateTrackLine styles trackRoute, adds it to the line overlay with start and end pins, and fits
' the map to it. The overlays must exist before RemoveFeature or CreateTrackLine touch them.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports GMap.NET.WindowsForms
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports System.Net
Imports CommonDll
Imports NetLibrary
Imports WindowsControlLibrary
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.Internals

Partial Public Class FrmTrack
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent


    Public Property myTempPointLyr() As GMapOverlay
        Get
            Return myTempPointLyrValue
        End Get
        Set(value As GMapOverlay)
            myTempPointLyrValue = value
        End Set
    End Property

    ''' <summary>
    ''' Clears only the markers of the car overlay; routes on that overlay are left in place.
    ''' </summary>
    Public Sub DeleteUserLyr()
        myCarLyr.Markers.Clear()
    End Sub

    ''' <summary>
    ''' /删除所有的标记和轨迹线
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveFeature()
        ' Failures are logged and not rethrown, so a download that calls this still goes on after
        ' a clearing error.
        Try
            DeleteUserLyr()

            myTrackLineLyr.Markers.Clear()
            myTrackPointLyr.Markers.Clear()

            ' Detaches the previous trackRoute from the line overlay; CreateTrackLine adds the
            ' same object back once it holds points again.
            myTrackLineLyr.Routes.Clear()

            myCarLyr.Markers.Clear()
        Catch ex As Exception
            _frmGisClientNew.SystemLogWrite(ex.Message + "RemoveFeature")
        End Try
    End Sub


    Private Sub TimerForClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerForClose.Tick

        ' The timer is stopped first so it cannot tick again while the form closes.
        TimerForClose.Enabled = False
        Me.Close()

    End Sub



    Public Property MMapPoints() As List(Of PointLatLng)
        Get
            Return MMapPointsValue
        End Get
        Set(value As List(Of PointLatLng))
            MMapPointsValue = value
        End Set
    End Property

    Private Sub FrmTrack_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            With Me.DataGridViewTrack
                .Columns("ColumnLoadon").HeaderText = My.Settings.appLoadOnHeader
                .Columns("ColumnAltitude").Visible = colAltitudeEnable
                .Columns("ColumnDistance").Visible = colDistanceEnable
                .Columns("ColumnOil").Visible = colOilEnable
                .Columns("ColumnTemp").Visible = colTempEnable
                .Columns("ColumnVoltage").Visible = colVoltageEnable
                .Columns("ColumnWeight").Visible = colWeightEnable
                .Columns("ColumnPresure").Visible = colPresureEnable
                If My.Settings.appUserConfigVoltageEnable Then
                    .Columns("ColumnVoltage").HeaderText = My.Settings.appUserConfigVoltageHeader
                End If
                If My.Settings.appUserConfigAltitudeEnabled Then
                    .Columns("ColumnAltitude").HeaderText = My.Settings.appUserConfigAltitudeHeader
                End If


            End With

            ' Starts true so the first download click passes the busy check.
            downloadOk = True

            Try
                With Me.GMapControlTrack
                    ' Tiles are always requested from the server and not read from a local cache.
                    .Manager.Mode = AccessMode.ServerOnly
                    .EmptyTileText = "WWW.tilevendor.example"


                    .MapScaleInfoEnabled = False '==true 表示显示,可以修改地图上方居中显示的比例尺字样,



                    'Current map
                    For Each p As GMapProvider In GMapProviders.List
                        ' Every provider whose id matches is assigned, so the last match wins; if
                        ' none matches, the control keeps its current provider.
                        If (p.DbId = My.Settings.appCureentMap) Then
                            .MapProvider = p
                        End If
                    Next
                    .MaxZoom = 21
                End With

                'Default center
                With My.Settings
                    ' The inner Try lets a map setup failure be logged while the overlays below
                    ' are still created.
                    SetCurrentView(.appCurrentLa, .appCurrentLon, .appCurrentZoom, GMapControlTrack)
                End With

            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "FrmTrack_Load" & ex.StackTrace)

            End Try

            Me.CheckBoxDownZero.Checked = False
            Me.DataGridViewTrack.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            ' The overlays are created after the map is configured, and later clearing and drawing
            ' code assumes they already exist.
            Call CreateTempLyr(Me.GMapControlTrack, myTempPointLyr)
            Call CreateTrackPntAndLineLyr(Me.GMapControlTrack, myTrackLineLyr, myTrackPointLyr)
            Call CreateDistanceLyr(Me.GMapControlTrack, lyrTemp)
            Call CreateAnimationLyr(Me.GMapControlTrack, Me.myCarLyr)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FrmTrack_Load")

        End Try
    End Sub

    ''' <summary>
    ''' 下载轨迹
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnTrackDownload_Click(sender As System.Object, e As System.EventArgs) Handles BtnTrackDownload.Click

        Try


            FrmMain.ClearTrackInfo()

            currentTrack = 0

            ' downloadOk is false only while a request is running, so a second click during that
            ' time stops here.
            If downloadOk = False Then
                MsgBox("请等待下载完毕！", MsgBoxStyle.Critical)
                Exit Sub
            End If
            ''上一个轨迹是否下载完毕

            Dim statTime As DateTime = Me.UserControlDateTimePickerTrack.StartTime
            Dim EndTime As DateTime = Me.UserControlDateTimePickerTrack.EndTime
            Dim days = DateDiff(DateInterval.Day, statTime, EndTime)
            If (days > 12) Then
                CheckBoxDownZero.Checked = False
                MsgBox("时间超过12天时不允许下载零数据", MsgBoxStyle.Information, appDisplayTitle)


            End If

            Call RemoveFeature()

            '清空线路
            If Not trackRoute Is Nothing Then
                trackRoute.Points.Clear()
                trackRoute.Clear()
            Else
                Dim pnts As New List(Of PointLatLng)
                trackRoute = New GMapRoute(pnts, "trackrout")
            End If

            totalDistance = 0
            Me.DataGridViewTrack.Rows.Clear()


            ' With Option Strict Off the selected item is bound late. If nothing is selected,
            ' reading vehiclesn throws here, before downloadOk is cleared, and the error shows in
            ' the outer message box.
            Me.CurrentDownloadCar = Me.ComboBoxVehicleList.SelectedItem
            Dim vehicleSn As Integer = CurrentDownloadCar.vehiclesn


            ' Integer and Boolean values become their string forms through implicit conversion,
            ' such as "False". The start and end times are sent as UTC milliseconds.
            Dim RequestDictionary As New List(Of KeyValuePair(Of String, String))
            RequestDictionary.Add(New KeyValuePair(Of String, String)("centersn", UserInfo.CenterSN))
            RequestDictionary.Add(New KeyValuePair(Of String, String)("vehicleSn", vehicleSn))
            RequestDictionary.Add(New KeyValuePair(Of String, String)("statTime", ModuleDate.ConvertDateToUtcMs(statTime)))
            RequestDictionary.Add(New KeyValuePair(Of String, String)("endTime", ModuleDate.ConvertDateToUtcMs(EndTime)))
            RequestDictionary.Add(New KeyValuePair(Of String, String)("downloadZero", CheckBoxDownZero.Checked))
            RequestDictionary.Add(New KeyValuePair(Of String, String)("isReal", False))
            RequestDictionary.Add(New KeyValuePair(Of String, String)("isTidLogin", False))
            RequestDictionary.Add(New KeyValuePair(Of String, String)("isContainsInvalid", CheckBoxIsValide.Checked))


            ' The busy flag is set and playback is disabled before the blocking request starts.
            downloadOk = False
            Me.btnTrackPlay.Text = "回放"
            Me.btnTrackPlay.Enabled = False
            Me.ToolStripLabelProcess.Text = "正在下载数据..."


            Dim resultReports = DoGet(Of ClassTrackPlanetDataWithReport)("/webapi/GetPlanetDataWithReport", RequestDictionary, "download1")

            ' A Nothing result covers both no data and a failed service. The flag is restored so
            ' the user can retry, and playback stays disabled.
            If resultReports Is Nothing Then

                MsgBox("无轨迹数据或服务失败")
                Me.ToolStripLabelProcess.Text = "下载数据完成..."
                downloadOk = True
            Else

                Me.btnTrackPlay.Enabled = True
                Me.ToolStripLabelProcess.Text = "下载数据完成..."
                downloadOk = True

                ' The flag is reset before the points are handed over, so processing the list does
                ' not keep the download gate closed.
                Call TrackAdd(resultReports.planetDataList)

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.strAppTitle)

        End Try
    End Sub

    Public Property CurrentDownloadCar As ClassVehicleInfo
        Get
            Return currentDownloadCarValue
        End Get
        Set(value As ClassVehicleInfo)
            currentDownloadCarValue = value
        End Set
    End Property


    Public Sub CreateTrackLine()


        Try


            With trackRoute
                ' The stroke is styled before the empty check, so even an empty route leaves with
                ' this style.
                .Stroke.Color = Color.Blue
                .Stroke.Brush = Brushes.Red
                .Stroke.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                .Stroke.DashCap = Drawing2D.DashCap.Round
                .Stroke.EndCap = Drawing2D.LineCap.ArrowAnchor
                .Stroke.StartCap = Drawing2D.LineCap.Triangle
                ' An empty route is neither added nor pinned; without this exit, Points(0) would
                ' fail on an empty list.
                If .Points.Count = 0 Then
                    Exit Sub
                End If

                myTrackLineLyr.Routes.Add(trackRoute)


                ' The green pin goes on the first point and the red pin on the last. With a single
                ' point, both pins land on the same spot.
                Dim firstPointMarker As GMarkerGoogle = New GMarkerGoogle(GMarkerGoogleType.green_pushpin, .Points(0), 0.0F, 0.0F, False)
                With firstPointMarker
                    .ToolTipText = "起点"
                    .ToolTipMode = MarkerTooltipMode.Always
                    .Tag = "startPoint"
                End With
                Dim LastPointMarker As GMarkerGoogle = New GMarkerGoogle(GMarkerGoogleType.red_pushpin, .Points(.Points.Count - 1), 0.0F, 0.0F, False)
                With LastPointMarker
                    .ToolTipText = "终点"
                    .ToolTipMode = MarkerTooltipMode.Always
                    .Tag = "endPoint"
                End With

                myTrackPointLyr.Markers.Add(firstPointMarker)
                myTrackPointLyr.Markers.Add(LastPointMarker)
                ' Fits zoom and center so the whole route is visible.
                Me.GMapControlTrack.ZoomAndCenterRoute(trackRoute) ''获取多边形可见范围
            End With


        Catch ex As Exception
            _frmGisClientNew.SystemLogWrite(ex.Message + "CreateTrackLine")
        End Try

    End Sub


End Class
