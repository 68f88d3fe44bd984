' Stand-in for the service center that Pelnera connects to (stubs/ServiceCenter), not the real center.
' 路线查车 (FrmPassHere's 确定): the user's vehicles that passed through the marked rectangles in a
' period, from the stored and replayed positions.

Partial Public Class ClientSession

    ''' <summary>
    ''' "cmdpass,center,start,end,*lng//lat//lng//lat*..." (the period in the client's culture, each
    ''' rectangle by two opposite corners in GPS coordinates, as the client's DeCorrectLngLat gives
    ''' them): each of the user's vehicles with a position of the period inside any rectangle, at its
    ''' first such position, as "cmdpass,list,plate,time,lng,lat,position record" (the record as the
    ''' client's ClassSendMsg.FromStr reads it) between "cmdpass,begin" and "cmdpass,end".
    ''' </summary>
    Private Sub PassHere(parts As String())
        Dim startTime As Date = CenterData.ParseDate(parts(2))
        Dim endTime As Date = CenterData.ParseDate(parts(3))
        Dim rectangles = parts(4).Split({"*"c}, StringSplitOptions.RemoveEmptyEntries).
            Select(Function(r) r.Split({"//"}, StringSplitOptions.None).Select(Function(x) Val(x)).ToArray()).ToList()
        Dim inside = Function(p As Dictionary(Of String, String)) rectangles.Any(
            Function(r) Between(Val(p("Lng")), r(0), r(2)) AndAlso Between(Val(p("Lat")), r(1), r(3)))
        Dim rows As New List(Of String)
        For Each v In data.VehiclesOf(user)
            Dim p = data.PositionsBetween(v("TID"), startTime, endTime).FirstOrDefault(inside)
            If p IsNot Nothing Then rows.Add(String.Join(",", "cmdpass,list", v("VehicleNO"), p("Time"), p("Lng"), p("Lat"), PositionRecord(p)))
        Next
        SendList("cmdpass,begin", "cmdpass,end", rows)
    End Sub

    Private Shared Function Between(x As Double, a As Double, b As Double) As Boolean
        Return x >= Math.Min(a, b) AndAlso x <= Math.Max(a, b)
    End Function
End Class
