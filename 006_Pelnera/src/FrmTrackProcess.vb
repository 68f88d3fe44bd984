Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports WindowsControlLibrary

''' <summary>
''' What FrmMain hands the track window when a "vehicletrack" download ends ("vehicletrackok"):
''' the points in time order (TrackAdd), or the word that nothing came (HasDownLoadOK).
''' </summary>
Partial Public Class FrmTrack

    ''' <summary>
    ''' Takes the downloaded points: lists them in the track grid and has trackAddrManager ask their places,
    ''' draws the track line with its start and end pins and fits the map to it, then allows the next
    ''' download and playback.
    ''' </summary>
    Public Sub TrackAdd(ByVal points As List(Of ClassSendMsg))
        Try
            trackInfo = points
            If trackRoute Is Nothing Then trackRoute = New GMapRoute(New List(Of PointLatLng), "trackrout")
            Dim vno As String = If(CurrentDownloadCar Is Nothing, "", CurrentDownloadCar.VehicleNO)
            Me.DataGridViewTrack.Rows.Clear()
            For Each sm As ClassSendMsg In points
                sm.Vno = vno
                trackRoute.Points.Add(New PointLatLng(sm.MyRecLatitude, sm.MyRecLongtitude))
                Dim r As Integer = Me.DataGridViewTrack.Rows.Add()
                With Me.DataGridViewTrack.Rows(r)
                    .Cells("vehicleNo").Value = vno
                    .Cells("speed").Value = sm.MyRecSpeed
                    .Cells("lng").Value = sm.MyRecLongtitude
                    .Cells("lat").Value = sm.MyRecLatitude
                    .Cells("angle").Value = sm.MyRecAngel
                    .Cells("ColumnFangXiang").Value = GetFangXiang(sm.MyRecAngel)
                    .Cells("currentTime").Value = sm.MyRecDate
                    .Cells("IsValide").Value = GetValideStr(sm.IsValideGpsInfo)
                    .Cells("colIsValide").Value = Functions.GetPowerOnStr(sm.IsPowerOn)
                    .Cells("ColumnOil").Value = sm.CurrentOilStr
                    .Cells("ColumnDistance").Value = sm.CurrentDistanceStr
                End With
                trackAddrManager.Add(sm.MyRecLongtitude, sm.MyRecLatitude, r, 0)
            Next
            trackAddrManager.Start()
            Me.totalDistance = CSng(trackRoute.Distance)
            If trackRoute.Points.Count > 0 Then
                myTrackLineLyr.Routes.Add(trackRoute)
                Dim startMarker As New GMarkerGoogle(GMarkerGoogleType.green_pushpin, trackRoute.Points(0))
                startMarker.ToolTipText = "起点"
                startMarker.ToolTipMode = MarkerTooltipMode.Always
                startMarker.Tag = "startPoint"
                Dim endMarker As New GMarkerGoogle(GMarkerGoogleType.red_pushpin, trackRoute.Points(trackRoute.Points.Count - 1))
                endMarker.ToolTipText = "终点"
                endMarker.ToolTipMode = MarkerTooltipMode.Always
                endMarker.Tag = "endPoint"
                myTrackPointLyr.Markers.Add(startMarker)
                myTrackPointLyr.Markers.Add(endMarker)
                Me.GMapControlTrack.ZoomAndCenterRoute(trackRoute)
            End If
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message & "TrackAdd")
        End Try
        HasDownLoadOK()
    End Sub

    ''' <summary>The download has ended: the next one may start, and playback once points are held.</summary>
    Public Sub HasDownLoadOK()
        downloadOk = True
        Me.btnTrackPlay.Enabled = trackInfo IsNot Nothing AndAlso trackInfo.Count > 0
        Me.ToolStripLabelProcess.Text = "下载数据完成"
    End Sub
End Class
