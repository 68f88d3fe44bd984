' Stand-in for the service center that Pelnera connects to (stubs/ServiceCenter), not the real center.
' The downloads of 详细信息报表 (each position of a vehicle in a period) and 终端里程统计 (the distance a
' vehicle drove in a period), computed from the stored positions of the period.

Partial Public Class ClientSession

    ''' <summary>
    ''' "cmdmutidetailreport,center,vsn,start,end" (详细信息报表's 下载数据, one request for each vehicle
    ''' chosen): the vehicle's positions in the period, each as "cmdmutidetailreport,list,plate,row
    ''' number,position record" (the record as the client's ClassSendMsg.FromStr reads it), between
    ''' "cmdmutidetailreport,begin" and "cmdmutidetailreport,end".
    ''' </summary>
    Private Sub MultiDetailReport(parts As String())
        Dim v = data.FindVehicle(user, parts(2))
        If v Is Nothing Then Return
        Dim points = data.PositionsBetween(v("TID"), CenterData.ParseDate(parts(3)), CenterData.ParseDate(parts(4)))
        SendList("cmdmutidetailreport,begin", "cmdmutidetailreport,end",
                 points.Select(Function(p, i) String.Format("cmdmutidetailreport,list,{0},{1},{2}", v("VehicleNO"), i + 1, PositionRecord(p))))
        ' The next vehicle's begin empties the client's list: it is handled after this end.
        Pause()
    End Sub

    ''' <summary>
    ''' "cmdvehdisrep,center,vsn,start,end" (终端里程统计's 下载数据, one request for each vehicle chosen):
    ''' the distance between the vehicle's successive positions of the period, summed, as
    ''' "cmdvehdisrep,list,plate,start,end,kilometres" between "cmdvehdisrep,begin" and "cmdvehdisrep,end".
    ''' </summary>
    Private Sub VehicleDistanceReport(parts As String())
        Dim v = data.FindVehicle(user, parts(2))
        If v Is Nothing Then Return
        Dim startTime As Date = CenterData.ParseDate(parts(3))
        Dim endTime As Date = CenterData.ParseDate(parts(4))
        Dim points = data.PositionsBetween(v("TID"), startTime, endTime)
        Dim km As Double = points.Zip(points.Skip(1), Function(a, b) Kilometres(a, b)).Sum()
        SendList("cmdvehdisrep,begin", "cmdvehdisrep,end",
                 {String.Format(Globalization.CultureInfo.InvariantCulture, "cmdvehdisrep,list,{0},{1},{2},{3:0.###}",
                                v("VehicleNO"), startTime.ToString(WireFormat.DateFormat), endTime.ToString(WireFormat.DateFormat), km)})
        Pause()
    End Sub
End Class
