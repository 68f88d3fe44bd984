Imports WindowsControlLibrary

Public Class OilReportTests

    ''' <summary>
    ''' Series gives every reading to one vehicle, spaced one minute apart by its index, so list
    ''' order is time order.
    ''' </summary>
    Private Shared Function Series(ParamArray oil As Single()) As List(Of ClassSendMsg)
        Return oil.Select(Function(o, i) New ClassSendMsg With {.Oil = o, .Vno = "浙A1", .vehicleSn = 1,
                                                                .MyRecDate = New Date(2024, 1, 1).AddMinutes(i), .SystemTime = New Date(2024, 1, 1).AddMinutes(i)}).ToList()
    End Function

    <Fact>
    Public Sub BatchOilReport_FindsTheFillAndTheDrainBetweenTurningPoints()
        Dim m As New ClassOilReportManager
        Dim total As ClassExtendInfoReport = Nothing
        AddHandler m.totalReport, Sub(o, r) total = r
        ' The oil series climbs 50 to 90 and falls back to 60. The total report spans the first
        ' reading (50) to the last (60).
        m.BatchOilReport(Series(50, 50, 60, 70, 80, 90, 80, 70, 60, 60), 0, 0, 3)
        Assert.Equal(50.0F, total.PreExtendInfo.Oil)
        Assert.Equal(60.0F, total.CurExtendInfo.Oil)
        ' The asserts fix the fill at 50 to 80 and the drain at 80 to 60, with the 90 peak inside
        ' neither.
        Dim fill = Assert.Single(m.oilAddNormalList)
        Assert.Equal(50.0F, fill.PreExtendInfo.Oil)
        Assert.Equal(80.0F, fill.CurExtendInfo.Oil)
        Dim drain = Assert.Single(m.oilSubNormalList)
        Assert.Equal(80.0F, drain.PreExtendInfo.Oil)
        Assert.Equal(60.0F, drain.CurExtendInfo.Oil)
        ' A new batch starts from empty lists.
        m.BatchOilReport(New List(Of ClassSendMsg), 0, 0, 3)
        Assert.Empty(m.oilAddNormalList)
    End Sub
End Class
