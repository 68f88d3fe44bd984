' Stand-in for the service center that Pelnera connects to (stubs/ServiceCenter), not the real center.
' The lists and report downloads of one connected client, computed from the center's data: the users
' under the logged-in user with their vehicles (帐户管理), the drivers (司机管理, with its changes to them),
' the alerts the stored positions hold (报警信息 下载), the vehicles that sent no position in a period
' (离线 下载, 离线统计) and the photos each vehicle took in a period (图片统计).

Partial Public Class ClientSession

    ''' <summary>Bit 16 of a user's rights lets the user handle offline vehicles; offline records then carry the handling fields.</summary>
    Private Const BatchOfflineBit As Integer = 16

    ''' <summary>
    ''' A list answer: its first line, each group of rows, its last line; a pause before each group
    ''' and before the last line keeps them in their order (see Pause).
    ''' </summary>
    Private Sub SendList(first As String, last As String, ParamArray groups() As IEnumerable(Of String))
        Send(first)
        For Each g In groups
            Pause()
            For Each r In g
                Send(r)
            Next
        Next
        Pause()
        Send(last)
    End Sub

    ''' <summary>
    ''' "cmduvlist,center,": the users whose superior is the logged-in user's center, as
    ''' "cmduvlist,user,superior,user record" (no password), then their vehicles as
    ''' "cmduvlist,vehicle,user's center,user name,vehicle record", between begin and end. A vehicle
    ''' row finds its user in the client's list, so the users go first. The client lists the
    ''' logged-in user with its own vehicles itself.
    ''' </summary>
    Private Sub UserVehicleList()
        Dim center As String = user("CenterSN")
        Dim users As List(Of Dictionary(Of String, String))
        SyncLock data.SyncRoot
            users = data.Users.Rows.Where(Function(u) u("BelongsTo") = center AndAlso u("CenterSN") <> center).ToList()
        End SyncLock
        SendList("cmduvlist,begin", "cmduvlist,end",
                 users.Select(Function(u)
                                  Dim shown As New Dictionary(Of String, String)(u)
                                  shown("UserPwd") = ""
                                  Return "cmduvlist,user," & center & "," & WireFormat.Join(shown, WireFormat.UserFields)
                              End Function),
                 users.SelectMany(Function(u) data.VehiclesOf(u).Select(Function(v) String.Format("cmduvlist,vehicle,{0},{1},{2}", u("CenterSN"), u("UserName"), WireFormat.Join(v, WireFormat.VehicleSendFields)))))
    End Sub

    ''' <summary>
    ''' The columns of a driver line as the client's ClassDriver writes it (ToString) and reads it
    ''' (FromTxtLine: name, address, mobile, years of driving, IC card, licence, ID card, other,
    ''' center, end date, plate; it passes over the licence and the center), then the driver id and
    ''' the vehicle serial, which ToString adds.
    ''' </summary>
    Private Shared ReadOnly DriverLineFields As String() = {
        "DriverName", "DriverAddress", "DriverMobileTelephone", "DriverPhone", "DriverICCard", "DriverZhengShu", "DriverCardId",
        "Other", "Centersn", "EndDate", "VehicleNO", "DriverID", "Vsn"}

    ''' <summary>
    ''' A driver as the client reads a row of the list: "driver id,vehicle serial," and the eleven
    ''' columns FromTxtLine reads, the plate that of the driver's vehicle.
    ''' </summary>
    Private Function DriverRow(d As Dictionary(Of String, String)) As String
        Dim v = data.FindVehicle(user, d("Vsn"))
        Dim line As New Dictionary(Of String, String)(d)
        line("VehicleNO") = If(v Is Nothing, "", v("VehicleNO"))
        Return d("DriverID") & "," & d("Vsn") & "," & WireFormat.Join(line, DriverLineFields.Take(11).ToArray())
    End Function

    ''' <summary>
    ''' "cmddriver,center,list" (刷新司机): the drivers of the user's center as
    ''' "cmddriver,list,list,driver row", between "cmddriver,list,begin" and "cmddriver,list,end".
    ''' The window's changes, "cmddriver,center,add|update|updatedv|delete|deletedb,driver line",
    ''' go to DriverChange.
    ''' </summary>
    Private Sub DriverList(parts As String())
        If parts.Length > 3 Then
            DriverChange(parts)
            Return
        End If
        If parts.Length < 3 OrElse parts(2) <> "list" Then
            Console.WriteLine("no answer for cmddriver," & If(parts.Length > 2, parts(2), ""))
            Return
        End If
        Dim drivers As List(Of Dictionary(Of String, String))
        SyncLock data.SyncRoot
            drivers = data.Drivers.Find("Centersn", user("CenterSN"))
        End SyncLock
        SendList("cmddriver,list,begin", "cmddriver,list,end", drivers.Select(Function(d) "cmddriver,list,list," & DriverRow(d)))
    End Sub

    ''' <summary>
    ''' A change from the driver window: add makes a driver of the user's center with the next id;
    ''' update and updatedv (绑定, with the chosen vehicle) write the sent fields over the driver of
    ''' that id in the user's center and keep its end date (the window sends ClassDriver's default,
    ''' the time it made the record); delete and deletedb remove it. The answer is
    ''' "cmddriver,op,ok,driver row" with the driver as it now stands (or as it stood, when removed),
    ''' or "cmddriver,op,fail" when the id is none of the center's drivers.
    ''' </summary>
    Private Sub DriverChange(parts As String())
        Dim op As String = parts(2)
        Dim sent = WireFormat.Split(parts, 3, DriverLineFields)
        Dim driver As Dictionary(Of String, String)
        SyncLock data.SyncRoot
            driver = data.Drivers.Find("DriverID", sent("DriverID")).FirstOrDefault(Function(d) d("Centersn") = user("CenterSN"))
            Select Case op
                Case "add"
                    driver = data.Drivers.NewRow()
                    driver("DriverID") = CStr(data.Drivers.MaxOf("DriverID") + 1)
                    driver("Centersn") = user("CenterSN")
                    driver("EndDate") = CenterData.ParseDate(sent("EndDate")).ToString(WireFormat.DateFormat)
                    data.Drivers.Rows.Add(driver)
                Case "update", "updatedv", "delete", "deletedb"
                Case Else
                    Console.WriteLine("no answer for cmddriver," & op)
                    Return
            End Select
            If driver IsNot Nothing Then
                If op.StartsWith("delete") Then
                    data.Drivers.Rows.Remove(driver)
                Else
                    For Each f In {"DriverName", "DriverAddress", "DriverMobileTelephone", "DriverPhone", "DriverICCard", "DriverZhengShu", "DriverCardId", "Other", "Vsn"}
                        driver(f) = sent(f)
                    Next
                End If
                data.Drivers.Save()
            End If
        End SyncLock
        Send("cmddriver," & op & If(driver Is Nothing, ",fail", ",ok," & DriverRow(driver)))
    End Sub

    ''' <summary>
    ''' "cmdnormalalertmsg,center,vsn,start,end" (the monitor window's 报警信息 下载): the alerts of the
    ''' vehicle's positions in the period, as the live alerts go ("cmdalert,normal,begin|list|end").
    ''' </summary>
    Private Sub AlertReport(parts As String())
        Dim v = data.FindVehicle(user, parts(2))
        If v Is Nothing Then Return
        Dim withBatchRight As Boolean = WireFormat.HasBatchAlertRight(user)
        SendList("cmdalert,normal,begin," & v("Vsn"), "cmdalert,normal,end," & v("Vsn"),
                 data.PositionsBetween(v("TID"), CenterData.ParseDate(parts(3)), CenterData.ParseDate(parts(4))).Where(Function(p) p("Alert").Length > 0).
                     Select(Function(p) "cmdalert,normal,list," & WireFormat.AlertRow(v("Vsn"), CenterData.ParseDate(p("Time")), p("Alert"), p("Lng"), p("Lat"), withBatchRight)))
    End Sub

    ''' <summary>
    ''' A vehicle is offline in a period in which it sent no position; it went offline at its last
    ''' position before the period. Nothing when it sent one in the period, or none before it.
    ''' </summary>
    Private Function OfflineSince(tid As String, startTime As Date, endTime As Date) As Dictionary(Of String, String)
        If data.PositionsBetween(tid, startTime, endTime).Count > 0 Then Return Nothing
        Return data.PositionsBetween(tid, Date.MinValue, startTime).LastOrDefault()
    End Function

    ''' <summary>
    ''' "cmdofflinedownload,center,vsn,start,end,handled" (the monitor window's 离线 下载): the vehicle's
    ''' offline record of the period between "cmdoffdl,begin,plate" and "cmdoffdl,end,plate":
    ''' "cmdoffdl,list,vsn,offline time" and, with the right to handle offline vehicles, the handling
    ''' fields (why, handled, user, handling time, details, handler). The stand-in's records are never
    ''' handled, so a request for handled ones gets none.
    ''' </summary>
    Private Sub OfflineRecords(parts As String())
        Dim v = data.FindVehicle(user, parts(2))
        If v Is Nothing Then Return
        Dim last = OfflineSince(v("TID"), CenterData.ParseDate(parts(3)), CenterData.ParseDate(parts(4)))
        Dim rows As New List(Of String)
        If last IsNot Nothing AndAlso (parts.Length < 6 OrElse parts(5) <> "1") Then
            Dim since As String = CenterData.ParseDate(last("Time")).ToString(WireFormat.DateFormat)
            Dim rights As ULong
            ULong.TryParse(user("RightExt"), rights)
            If ((rights >> BatchOfflineBit) And 1UL) = 1UL Then
                rows.Add(String.Join(",", "cmdoffdl,list", v("Vsn"), since, "", "False", "", since, "", ""))
            Else
                rows.Add(String.Join(",", "cmdoffdl,list", v("Vsn"), since))
            End If
        End If
        SendList("cmdoffdl,begin," & v("VehicleNO"), "cmdoffdl,end," & v("VehicleNO"), rows)
    End Sub

    ''' <summary>
    ''' "cmdofflinebatch,center,start,end" (the monitor window's 离线统计): the user's vehicles offline in
    ''' the period, each with its last position, as "cmdoflc,list,center,count,position record" between
    ''' "cmdoflc,begin,center,count" and "cmdoflc,end,center,count". The client keeps one row per remote
    ''' port; the stand-in's terminals have no connection of their own, so each row carries the
    ''' vehicle serial there.
    ''' </summary>
    Private Sub OfflineVehicles(parts As String())
        Dim startTime As Date = CenterData.ParseDate(parts(2))
        Dim endTime As Date = CenterData.ParseDate(parts(3))
        Dim records As New List(Of String)
        For Each v In data.VehiclesOf(user)
            Dim last = OfflineSince(v("TID"), startTime, endTime)
            If last Is Nothing Then Continue For
            Dim fields() As String = PositionRecord(last).Split(","c)
            fields(Array.IndexOf(WireFormat.PositionFields, "RemotePort")) = v("Vsn")
            records.Add(String.Join(",", fields))
        Next
        Dim head As String = user("CenterSN") & "," & records.Count
        SendList("cmdoflc,begin," & head, "cmdoflc,end," & head, records.Select(Function(r) "cmdoflc,list," & head & "," & r))
    End Sub

    ''' <summary>
    ''' "get_report,center,start,end" (图片统计's 查询): for each of the user's vehicles the photos its
    ''' terminal took in the period (Data/photos.txt), as "cmdphorpt,list,vsn*count", the client's
    ''' ClassPhotoReport, between "cmdphorpt,begin" and "cmdphorpt,end".
    ''' </summary>
    Private Sub PhotoReport(parts As String())
        Dim startTime As Date = CenterData.ParseDate(parts(2))
        Dim endTime As Date = CenterData.ParseDate(parts(3))
        Dim rows As New List(Of String)
        SyncLock data.SyncRoot
            For Each v In data.VehiclesOf(user)
                Dim taken = data.Photos.Find("TID", v("TID")).Where(Function(p) CenterData.ParseDate(p("Time")) >= startTime AndAlso CenterData.ParseDate(p("Time")) <= endTime)
                Dim report As New WindowsControlLibrary.ClassPhotoReport With {.Vsn = CInt(v("Vsn")), .PhotoCount = taken.Count()}
                rows.Add("cmdphorpt,list," & report.ToString())
            Next
        End SyncLock
        SendList("cmdphorpt,begin", "cmdphorpt,end", rows)
    End Sub
End Class
