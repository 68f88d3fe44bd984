Imports System.Reflection
Imports GMap.NET
Imports GMap.NET.WindowsForms
''' <summary>
''' 测距 in the monitor window and in 轨迹回放 (each joins the tool in its own handlers): a line of three clicks,
''' then 测距 chosen again and two clicks, each measure ended by a right click (the map's menu/drag button). The second
''' measure starts afresh: the old line is gone and the length is that of the new line alone; the right click adds no point.
''' The first click of a measure shows no marker.
''' </summary>
<TestCaseOrderer("Pelnera.Center.Tests.ByNameOrderer", "Pelnera.Center.Tests")>
Public Class DistanceToolTests
    Implements IClassFixture(Of PelneraRun)
    Private ReadOnly run As PelneraRun
    Private ReadOnly first As PointLatLng() = {New PointLatLng(39.92, 116.3), New PointLatLng(39.96, 116.35), New PointLatLng(39.94, 116.4)}
    Private ReadOnly second As PointLatLng() = {New PointLatLng(39.9, 116.38), New PointLatLng(39.93, 116.42)}

    Public Sub New(run As PelneraRun)
        Me.run = run
        run.EnsureLoggedIn()
    End Sub

    ''' <summary>The tool chosen, then a left click at each place and a right click at the centre (down, up and the click, as the map gets them from the mouse); the distance layer.</summary>
    Private Function Measure(map As GMapControl, tool As ToolStripItem, places As PointLatLng()) As GMapOverlay
        Return run.OnUi(Function()
                            map.Zoom = 11
                            map.Position = New PointLatLng(39.93, 116.36)
                            tool.PerformClick()
                            For Each p In places.Append(map.Position)
                                Dim l = map.FromLatLngToLocal(p)
                                Dim e As New MouseEventArgs(If(places.Contains(p), MouseButtons.Left, MouseButtons.Right), 1, CInt(l.X), CInt(l.Y), 0)
                                For Each name In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
                                    GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {GetType(MouseEventArgs)}, Nothing).Invoke(map, {e})
                                Next
                                If p.Equals(places(0)) Then Assert.Empty(map.Overlays.First(Function(o) o.Id = "distancelyr").Markers)   ' one point: no 起点/终点 yet
                            Next
                            Return map.Overlays.First(Function(o) o.Id = "distancelyr")
                        End Function)
    End Function

    ''' <summary>The new line holds the two new clicks only, and its end marker gives its own length.</summary>
    Private Function SecondLine(lyr As GMapOverlay) As String
        Dim r = lyr.Routes.Single()
        Assert.Equal(2, r.Points.Count)
        Assert.Equal(second(0).Lng, r.Points(0).Lng, 3)
        Dim length = String.Format("距离:{0}KM", r.Distance.ToString("f2"))
        Assert.Equal("终点," & length, lyr.Markers.Last().ToolTipText)
        Return length
    End Function

    <Fact>
    Public Sub A1_TheMonitorWindowsSecondMeasureStartsFromItsFirstClick()
        Dim gis = run.OnUi(Function() Pelnera.My.Forms.FrmGisClientNew)
        Measure(gis.GMapMain, gis.ToolStripButtonDistance, first)
        ' Chosen again from 地图操作 → 测距; the status line shows the new line's length.
        Assert.Equal(run.OnUi(Function() SecondLine(Measure(gis.GMapMain, run.Main.测距ToolStripMenuItem, second))), run.OnUi(Function() gis.ToolStripStatusLabelDistance.Text))
        run.OnUi(Sub() gis.ToolStripButtonArrow.PerformClick())
    End Sub

    <Fact>
    Public Sub A2_TrackPlaybacksSecondMeasureStartsFromItsFirstClick()
        run.ClickMenu(Function(m) m.ToolStripMenuItemTrAck)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FrmTrack.DockPanel IsNot Nothing), "FrmTrack did not open")
        Dim track = run.OnUi(Function() Pelnera.My.Forms.FrmTrack)
        Measure(track.GMapControlTrack, track.ToolStripButtonDistance, first)
        run.OnUi(Function() SecondLine(Measure(track.GMapControlTrack, track.ToolStripButtonDistance, second)))
        run.OnUi(Sub()
                     track.ToolStripButtonArrow.PerformClick()
                     Pelnera.My.Forms.FrmGisClientNew.Activate()
                 End Sub)
    End Sub
End Class
