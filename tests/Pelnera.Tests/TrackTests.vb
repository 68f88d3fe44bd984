''' <summary>
''' A track download as FrmMain.DoRecStr takes it: "vehicletrack" rows are kept, "vehicletrackok"
''' hands them to the track window in time order, which lists them, draws the line and allows
''' playback; toggling the line's check box hides its layer.
''' </summary>
Public Class TrackTests
    <Fact>
    Public Sub ADownloadedTrackIsListedInTimeOrderAndDrawn()
        Dim main As Pelnera.FrmMain = Pelnera.My.Forms.FrmMain
        Dim track As Pelnera.FrmTrack = Pelnera.My.Forms.FrmTrack
        Try
            track.Show()
            Application.DoEvents()
            main.GetTrAckFlag("track")
            main.DoRecStr("vehicletrack,T1,2024-01-01 08:05:00,113.2,23.2,40,90,1,10")
            main.DoRecStr("vehicletrack,T1,2024-01-01 08:00:00,113.1,23.1,30,90,1,10")
            main.DoRecStr("vehicletrackok")
            Application.DoEvents()
            With track.DataGridViewTrack
                Assert.Equal(2, .Rows.Count)
                Assert.Equal(CDate("2024-01-01 08:00:00"), CDate(.Rows(0).Cells("currentTime").Value))
                Assert.Equal(CDate("2024-01-01 08:05:00"), CDate(.Rows(1).Cells("currentTime").Value))
            End With
            Assert.True(track.btnTrackPlay.Enabled)
            Dim lineLyr = track.GMapControlTrack.Overlays.First(Function(o) o.Routes.Count > 0)
            Assert.Equal(2, lineLyr.Routes(0).Points.Count)
            track.CheckBoxTrackLine.Checked = True
            track.CheckBoxTrackLine.Checked = False
            Assert.False(lineLyr.IsVisibile)
        Finally
            track.Dispose()
            ' The monitor window the track window logs to holds a tray icon: it goes while the display is there.
            Pelnera.My.Forms.FrmGisClientNew.Dispose()
        End Try
    End Sub
End Class
