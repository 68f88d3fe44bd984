' Stand-in for the service center that Pelnera connects to (stubs/ServiceCenter), not the real center.
' The downloads of 统计报表's 扩展统计 (daily figures of a vehicle, or of all the user's vehicles), 精确统计
' and 综合统计 (a vehicle's positions with their extended fields, from which the client works out its
' oil, speed, load and ignition reports), all from the stored positions of the period.

Partial Public Class ClientSession

    ''' <summary>
    ''' "cmdtrackvplayback,center,vsn,start,end" (扩展统计's 下载数据): the vehicle's daily figures.
    ''' </summary>
    Private Sub DailyReport(parts As String())
        Dim v = data.FindVehicle(user, parts(2))
        If v Is Nothing Then Return
        SendDailyReport(v, CenterData.ParseDate(parts(3)), CenterData.ParseDate(parts(4)))
    End Sub

    ''' <summary>
    ''' "vehicletrackall,center,start,end" (扩展统计's 所有车报表): the daily figures of each of the user's vehicles.
    ''' </summary>
    Private Sub DailyReportAll(parts As String())
        For Each v In data.VehiclesOf(user).Where(Function(x) x("TID").Length > 0)
            SendDailyReport(v, CenterData.ParseDate(parts(2)), CenterData.ParseDate(parts(3)))
        Next
    End Sub

    ''' <summary>
    ''' A vehicle's positions of the period by day, one row for each day it sent positions:
    ''' "cmddayreport,plate,hours from its first to its last position,km driven from the period's start
    ''' to that day's end,first time,last time,km driven that day,times the ignition went on,highest
    ''' speed,rows,row number", then "cmddayreportok,plate,rows" (the client adds the vehicle's rows once
    ''' it holds them all).
    ''' </summary>
    Private Sub SendDailyReport(v As Dictionary(Of String, String), startTime As Date, endTime As Date)
        Dim days = data.PositionsBetween(v("TID"), startTime, endTime).GroupBy(Function(p) CenterData.ParseDate(p("Time")).Date).ToList()
        Dim rows As New List(Of String)
        Dim total As Double = 0
        For Each group In days
            Dim points = group.ToList()
            Dim km As Double = 0
            Dim ignitions As Integer = If(points(0)("Acc") = "1", 1, 0)
            For i As Integer = 1 To points.Count - 1
                km += Kilometres(points(i - 1), points(i))
                If points(i)("Acc") = "1" AndAlso points(i - 1)("Acc") <> "1" Then ignitions += 1
            Next
            total += km
            Dim first As Date = CenterData.ParseDate(points(0)("Time"))
            Dim last As Date = CenterData.ParseDate(points(points.Count - 1)("Time"))
            rows.Add(String.Format(Globalization.CultureInfo.InvariantCulture, "cmddayreport,{0},{1:0.##},{2:0.###},{3},{4},{5:0.###},{6},{7},{8},{9}",
                                   v("VehicleNO"), (last - first).TotalHours, total, first.ToString(WireFormat.DateFormat), last.ToString(WireFormat.DateFormat),
                                   km, ignitions, points.Max(Function(p) CInt(Val(p("Speed")))), days.Count, rows.Count + 1))
        Next
        For Each r In rows
            Send(r)
        Next
        Pause()
        Send("cmddayreportok," & v("VehicleNO") & "," & days.Count)
    End Sub

    ''' <summary>
    ''' "batchoil,center,vsn,start,end" (精确统计) and "停车报表,center,vsn,start,end,oil thresholds,speed
    ''' thresholds" (综合统计): the vehicle's positions of the period between "cmdoilreportbegin,plate" and
    ''' "cmdoilreportok,plate", each as "cmdoilreport,plate,oil,distance m,temperature,time,altitude,rows,
    ''' lng,lat,speed,direction,ignition". The distance is the odometer: the metres driven over the
    ''' vehicle's stored positions up to that one. The stand-in's terminals have no oil, temperature or
    ''' altitude sensors: those are 0.
    ''' </summary>
    Private Sub ExtendInfoReport(parts As String())
        Dim v = data.FindVehicle(user, parts(2))
        If v Is Nothing Then Return
        Dim startTime As Date = CenterData.ParseDate(parts(3))
        Dim endTime As Date = CenterData.ParseDate(parts(4))
        Dim history = data.PositionsBetween(v("TID"), Date.MinValue, endTime)
        Dim inPeriod = history.Where(Function(p) CenterData.ParseDate(p("Time")) >= startTime).ToList()
        Dim rows As New List(Of String)
        Dim metres As Double = 0
        For i As Integer = 0 To history.Count - 1
            If i > 0 Then metres += Kilometres(history(i - 1), history(i)) * 1000
            Dim p = history(i)
            If CenterData.ParseDate(p("Time")) < startTime Then Continue For
            rows.Add(String.Format(Globalization.CultureInfo.InvariantCulture, "cmdoilreport,{0},0,{1:0},0,{2},0,{3},{4},{5},{6},{7},{8}",
                                   v("VehicleNO"), metres, CenterData.ParseDate(p("Time")).ToString(WireFormat.DateFormat), inPeriod.Count,
                                   p("Lng"), p("Lat"), CInt(Val(p("Speed"))), CInt(Val(p("Angle"))), If(p("Acc") = "1", 1, 0)))
        Next
        SendList("cmdoilreportbegin," & v("VehicleNO"), "cmdoilreportok," & v("VehicleNO"), rows)
    End Sub
End Class
