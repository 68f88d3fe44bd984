Imports NetLibrary.Mapx
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx

''' <summary>Map logic (zones, lines) and the report helpers that rest on weight series.</summary>
Public Class MapAndReportTests

    ''' <summary>
    ''' A one-degree square, its corners taken in order around the edge.
    ''' </summary>
    Private Shared Function Square() As MMLine
        Dim zone As New MMLine With {.infoName = "场区"}
        zone.AddPt(New MMapPoint(120, 30))
        zone.AddPt(New MMapPoint(121, 30))
        zone.AddPt(New MMapPoint(121, 31))
        zone.AddPt(New MMapPoint(120, 31))
        Return zone
    End Function

    <Fact>
    Public Sub MMLine_PointInZone()
        Dim zone = Square()
        Assert.True(zone.IsPointInPolyGon(New MMapPoint(120.5F, 30.5F)))
        ' Each outside point breaks only one bound: the first lies east of the square, the second
        ' north of it.
        Assert.False(zone.IsPointInPolyGon(New MMapPoint(122, 30.5F)))
        Assert.False(zone.IsPointInPolyGon(New MMapPoint(120.5F, 31.5F)))
    End Sub

    <Fact>
    Public Sub MMLine_DistanceToLine_IsZeroOnTheLineAndKilometresOffIt()
        Dim road As New MMLine
        road.AddPt(New MMapPoint(120, 30))
        road.AddPt(New MMapPoint(121, 30))
        ' The point lies on the segment, so the distance must be exactly zero.
        Assert.Equal(0.0, road.GetPointToLineDistance(New MMapPoint(120.5F, 30)))
        ' 0.1 degree of latitude is about 11.1 km.
        Dim d = road.GetPointToLineDistance(New MMapPoint(120.5F, 30.1F))
        Assert.InRange(d, 10.5, 11.7)
    End Sub

    <Fact>
    Public Sub SaveLine_SendsTheLastChunk_WhenTheZippedTextFillsIt()
        ' The zipped line goes out in 512-character chunks. Random lines are tried until one's
        ' text is a whole number of chunks; its last chunk must still carry 512 characters.
        Dim saver As New ClassSaveLine
        Dim chunks As New List(Of String)
        ' The third comma field of each progress message is one chunk of the zipped text.
        AddHandler saver.SaveLineProcess, Sub(o, para) chunks.Add(para.Split(","c)(2))
        AddHandler saver.GetParse, Sub(o As Object, x As Double, y As Double, ByRef x1 As Double, ByRef y1 As Double)
                                       x1 = x
                                       y1 = y
                                   End Sub
        ' A fixed seed makes every run try the same lines.
        Dim rnd As New Random(1)
        For n = 1 To 3000
            chunks.Clear()
            Dim line As New MMLine With {.infoName = "线", .DisplayContent = ""}
            ' Point counts run from 41 to 80 as n changes, so zipped lengths differ from line to
            ' line.
            For k = 0 To 40 + n Mod 40
                line.AddPt(New MMapPoint(CSng(120 + rnd.NextDouble()), CSng(30 + rnd.NextDouble())))
            Next
            saver.BatchSaveSingleLine(line)
            ' A text that is a whole number of chunks shows up either as all chunks full or as an
            ' empty chunk sent last; either way the last chunk must be full.
            If chunks.Count > 0 AndAlso (chunks.Last.Length = 0 OrElse chunks.All(Function(c) c.Length = 512)) Then
                Assert.Equal(512, chunks.Last.Length)
                Return
            End If
        Next
        Assert.True(False, "no line filled its last chunk")
    End Sub

    <Fact>
    Public Sub MMLine_DistanceToADiagonalLine_IsZeroOnlyOnTheLine()
        Dim road As New MMLine
        road.AddPt(New MMapPoint(120, 30))
        road.AddPt(New MMapPoint(121, 31))
        Assert.Equal(0.0, road.GetPointToLineDistance(New MMapPoint(120.5F, 30.5F)))
        ' Inside the line's bounding box, but some 60 km off the line.
        Assert.InRange(road.GetPointToLineDistance(New MMapPoint(120.9F, 30.1F)), 30.0, 100.0)
    End Sub

    <Fact>
    Public Sub GetAddr_NamesTheZoneThatHoldsEachEnd()
        ' The start lies inside the square; the end, at 125, 35, lies well outside it.
        Dim ld As New ClassTransLogDetails With {.lng = 120.5D, .lat = 30.5D, .endLng = 125D, .endLat = 35D}
        ModulePublicFunction.GetAddr(ld, Nothing, "", New List(Of MMLine) From {Square()}, False)
        Assert.Equal("场区", ld.zoneName)
        ' An end that no zone holds gets an empty name.
        Assert.Equal("", ld.endZoneName)
    End Sub

    Private Shared Function Weights(ParamArray w As Double()) As ClassSendMsg()
        ' Each reading is one minute after the one before.
        Return w.Select(Function(x, i) New ClassSendMsg With {.weight = x, .MyRecDate = New Date(2024, 1, 1).AddMinutes(i)}).ToArray()
    End Function

    <Fact>
    Public Sub GetAvgListInArrayWeight_SplitsAtAJump_AndDropsShortRuns()
        ' With 3 as the shortest run kept, the first four weights stay within a few percent of
        ' each other, the jump to 30 starts a second run of three, and the final 5 stands alone
        ' and is dropped.
        Dim runs = ModulePublicFunction.GetAvgListInArrayWeight(Weights(10, 10.2, 9.9, 10.1, 30, 30.5, 29.8, 5), 3, 0.1D)
        Assert.Equal(2, runs.Count)
        Assert.Equal(4, runs(0).Length)
        Assert.Equal(3, runs(1).Length)
        Assert.Equal(30.0, runs(1)(0).weight)
    End Sub

    <Fact>
    Public Sub GetContinueListInArray_FollowsNeighbourSteps()
        ' Each 0.5 step is small next to its neighbour though 10 and 12 differ by a fifth, so the
        ' first five form one run; the two readings of 20 fall short of the 5 required.
        Dim runs = ModulePublicFunction.GetContinueListInArray(Weights(10, 10.5, 11, 11.5, 12, 20, 20), 5, 0.1D)
        Assert.Single(runs)
        Assert.Equal(5, runs(0).Length)
    End Sub

    <Fact>
    Public Sub PtToLineDistance()
        ' The point (0, 1) is 1 away from the line through (-1, 0) and (1, 0).
        Assert.Equal(1.0, ModulePublicFunction.GetPtToLineDistance(0, 1, -1, 0, 1, 0), 9)
        ' With both line ends at the same point, the distance is to that point: from (3, 4) to (0,
        ' 0) it is 5.
        Assert.Equal(5.0, ModulePublicFunction.GetPtToLineDistance(3, 4, 0, 0, 0, 0), 9)
    End Sub

    <Fact>
    Public Sub BatchSamplingDouble_SmoothsANoisySeries_AndKeepsTheEnds()
        Dim pos As Double() = {0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10, 0, 10}
        Dim smooth(pos.Length - 1) As Double
        ModuleOther.BatchSamplingDouble(smooth, pos)
        Assert.Equal(pos(0), smooth(0))
        Assert.Equal(pos(pos.Length - 1), smooth(pos.Length - 1))
        ' The series swings between 0 and 10, so a middle value near 5 shows the swings were
        ' averaged out.
        Assert.InRange(smooth(25), 3.0, 7.0)
    End Sub

    <Fact>
    Public Sub InfoPoints_NetworkOrder_TakesOnlyTheWholeNumbersOfNextJingsAsUpstream()
        Dim pt = Function(gw As String, no As String, nextNo As String) New ClassInfoPoint With {.guanWangNo = gw, .jingBianHao = no, .nextJings = nextNo}
        ' G: 7 flows into 10, not into 1. H: 20 flows into 21 and 30, its list kept with "，".
        Dim nets = New ClassInfoPointManager().GetGuanWangRoadListFromMemory({
            pt("G", "1", "3"), pt("G", "3", ""), pt("G", "7", "10"), pt("G", "10", ""),
            pt("H", "21", "22"), pt("H", "22", ""), pt("H", "20", "21,30")})
        ' 1 must lead G's list, since 7 feeds 10 and not 1.
        Assert.Equal({"1", "3"}, nets("G").Take(2).Select(Function(p) p.jingBianHao).ToArray())
        Assert.Equal({"20", "21", "22"}, nets("H").Select(Function(p) p.jingBianHao).ToArray())
    End Sub
End Class

Public Class ZoneStateTests
    <Fact>
    Public Sub ZoneAlertState_KeepsOneStatePerVehicleAndZone()
        Dim m As New ClassZoneAlertStateManager()
        Assert.Null(m.GetZoneAlertState("T1", "场区", "test"))
        m.Add("T1", "场区", EnumZoneState.入区域)
        m.Add("T1", "码头", EnumZoneState.出区域)
        Dim s = m.GetZoneAlertState("T1", "场区", "test")
        Assert.Equal(EnumZoneState.入区域, s.ZoneState)
        m.Add("T1", "场区", EnumZoneState.出区域)
        ' The object fetched earlier shows the new state, so Add updates the stored state in place
        ' for the same vehicle and zone.
        Assert.Equal(EnumZoneState.出区域, s.ZoneState)
        Assert.Equal(EnumZoneState.出区域, m.GetZoneAlertState("T1", "码头", "test").ZoneState)
        ' States are kept per vehicle, so another vehicle has none for the same zone.
        Assert.Null(m.GetZoneAlertState("T2", "场区", "test"))
    End Sub
End Class

Public Class TaskDateTests
    <Fact>
    Public Sub TaskName_DateAndPlanTime_GiveTheShift_AndANightShiftEndsNextDay()
        Dim d = ModulePublicFunction.GetDateFromCnStr("2024年3月5日铸件工单")
        Assert.Equal(New Date(2024, 3, 5), d)
        ' b and e are filled by reference; Now only gives them a start value.
        Dim b = Now, e = Now
        ModulePublicFunction.GetDateTimeIn24Hour(d, "08:00-17:30", b, e)
        Assert.Equal(New Date(2024, 3, 5, 8, 0, 0), b)
        Assert.Equal(New Date(2024, 3, 5, 17, 30, 0), e)
        ModulePublicFunction.GetDateTimeIn24Hour(d, "20:00～06:00", b, e)
        ' The end time 06:00 comes before the start 20:00, so it falls on the next day; the
        ' full-width tilde is accepted as the range mark.
        Assert.Equal(New Date(2024, 3, 6, 6, 0, 0), e)
    End Sub
End Class
