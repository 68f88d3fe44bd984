Imports NetLibrary.Mapx
Imports WindowsControlLibrary

''' <summary>001's ModuleMapx (track distance, the China box), ClassTriangulation (a position from cell signal levels) and the not-moving alert.</summary>
Public Class MapxJobsTests

    <Fact>
    Public Sub TrackDistance_BridgesInvalidFixes_AndTheChinaBox()
        Dim track As New List(Of ClassSendMsg) From {
            New ClassSendMsg With {.MyRecLongtitude = 120, .MyRecLatitude = 30, .IsValideGpsInfo = CommonDll.EnumIsValideGps.VALUE_GPS},
            New ClassSendMsg With {.MyRecLongtitude = 125, .MyRecLatitude = 35, .IsValideGpsInfo = CommonDll.EnumIsValideGps.无效},
            New ClassSendMsg With {.MyRecLongtitude = 120, .MyRecLatitude = 30.1, .IsValideGpsInfo = CommonDll.EnumIsValideGps.VALUE_GPS}}
        ' 0.1 degree of latitude is about 11.1 km; the invalid fix in between counts for nothing.
        Assert.InRange(WindowsControlLibrary.ModuleMapx.GetDistance(track), 10.5F, 11.7F)
        Assert.Equal(0F, WindowsControlLibrary.ModuleMapx.GetDistance(track.Take(1).ToList()))
        Assert.False(WindowsControlLibrary.ModuleMapx.outOfChina(40, 116))
        Assert.True(WindowsControlLibrary.ModuleMapx.outOfChina(51.5, -0.1))
    End Sub

    <Fact>
    Public Sub Triangulation_WeighsEachCellByItsSignal()
        Dim t As New ClassTriangulation
        Assert.Null(t.location())
        t.add(New MMapPoint(116.0F, 30.0F), -70)
        t.add(New MMapPoint(116.2F, 30.0F), -70)
        Dim mid = t.location()
        Assert.Equal(116.1, CDbl(mid.X), 3)
        Assert.Equal(30.0, CDbl(mid.Y), 2)
        ' 20 more in rxlevel weighs ten times: the position moves to a point a tenth of the way over
        Dim t2 As New ClassTriangulation
        t2.add(New MMapPoint(116.0F, 30.0F), -60)
        t2.add(New MMapPoint(116.2F, 30.0F), -80)
        Assert.Equal(116.0 + 0.2 / 11, CDbl(t2.location().X), 3)
    End Sub

    <Fact>
    Public Sub NotMovingAlert_TakesItsDistanceSettingInMetres()
        Dim alert As New ClassLongTimeNotMovingOrNoDataAlert(1, 100)
        Dim raised As Integer
        AddHandler alert.LongTimeNotMovingAlert, Sub(o, first, last) raised += 1
        Dim fix = Function(lat As Double, hour As Integer) New ClassSendMsg With {.MyTerminalID = "T1", .MyRecLongtitude = 120, .MyRecLatitude = lat,
            .MyRecDate = New Date(2024, 5, 6, hour, 0, 0), .IsValideGpsInfo = CommonDll.EnumIsValideGps.VALUE_GPS}
        alert.Add(fix(30, 10))
        ' about 550 m on, three hours later: moved more than the 100 m set, so no alert
        alert.Add(fix(30.005, 13))
        Assert.Equal(0, raised)
        ' about 20 m on, two hours later: still within 100 m past the one hour set
        alert.Add(fix(30.0052, 15))
        Assert.Equal(1, raised)
    End Sub
End Class
