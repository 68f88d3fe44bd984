' Stand-in for the service center that Pelnera connects to (stubs/ServiceCenter), not the real center.
' One connected client: reads its ';'-ended messages, answers each from the center's data and, while
' a user is logged in, sends a position for each of the user's vehicles every few seconds, replaying
' each vehicle's stored history, and the alerts that history holds. A connection whose first byte is
' 5B is the client's address link: it sends framed address requests, each answered with the nearest
' place.

Imports System.Net.Sockets

Partial Public Class ClientSession
    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly data As CenterData
    Private ReadOnly sendLock As New Object
    Private ReadOnly positionSeconds As Integer
    Private user As Dictionary(Of String, String)
    Private connected As Boolean = True
    Private addressLink As Boolean?
    Private ReadOnly replayIndex As New Dictionary(Of String, Integer)

    Public Sub New(client As TcpClient, data As CenterData, positionSeconds As Integer)
        Me.client = client
        Me.data = data
        Me.positionSeconds = positionSeconds
        stream = client.GetStream()
    End Sub

    Public Sub Start()
        Dim reader As New Thread(AddressOf ReadLoop) With {.IsBackground = True}
        reader.Start()
        Dim pusher As New Thread(AddressOf PushLoop) With {.IsBackground = True}
        pusher.Start()
    End Sub

    Private Sub ReadLoop()
        Dim buffer(8191) As Byte
        Dim pending As New List(Of Byte)
        Try
            Do
                Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
                If count <= 0 Then Exit Do
                If Not addressLink.HasValue Then addressLink = (buffer(0) = FrameHead)
                If addressLink Then
                    ReadAddressRequests(buffer, count, pending)
                    Continue Do
                End If
                For i As Integer = 0 To count - 1
                    If buffer(i) = AscW(";"c) Then
                        Dim message As String = Encoding.Default.GetString(pending.ToArray())
                        pending.Clear()
                        If message.Length > 0 Then Handle(message)
                    Else
                        pending.Add(buffer(i))
                    End If
                Next
            Loop
        Catch ex As Exception
            Console.WriteLine("read: " & ex.Message)
        End Try
        connected = False
        client.Close()
        Console.WriteLine("client gone")
    End Sub

    Private Const FrameHead As Byte = &H5B
    Private Const FrameEnd As Byte = &H5D
    Private WithEvents frames As New WindowsControlLibrary.ClassPacketManager

    ''' <summary>
    ''' Takes each whole frame (5B ... 5D) out of what arrived, keeping a part frame for the next read,
    ''' and hands it to the client's own ClassPacketManager, which unframes it (frames_RecEntireData).
    ''' </summary>
    Private Sub ReadAddressRequests(buffer As Byte(), count As Integer, pending As List(Of Byte))
        pending.AddRange(buffer.Take(count))
        Do
            Dim head As Integer = pending.IndexOf(FrameHead)
            If head < 0 Then
                pending.Clear()
                Return
            End If
            Dim tail As Integer = pending.IndexOf(FrameEnd, head)
            If tail < 0 Then
                pending.RemoveRange(0, head)
                Return
            End If
            frames.BatchRecData(pending.GetRange(head, tail - head + 1).ToArray(), Nothing)
            pending.RemoveRange(0, tail + 1)
        Loop
    End Sub

    ''' <summary>Answers an address request (the client's ClassAddrReq) with the name of the nearest place, framed the same way.</summary>
    Private Sub frames_RecEntireData(sender As Object, recBytes As Byte(), itcp As NetLibrary.TITCP) Handles frames.RecEntireData
        Dim request As New WindowsControlLibrary.ClassAddrReq
        If Not request.FromBytes(recBytes) Then Return
        Dim place As String = data.NearestPlace(request.Lng, request.Lat)
        Console.WriteLine("<- address of {0},{1} (source {2}): {3}", request.Lng, request.Lat, request.CmdSrc, place)
        Dim answer As New WindowsControlLibrary.ClassAddrRsp With {.AddrCmd = WindowsControlLibrary.EnumAddrCmd.返回地址请求结果, .VehicleNo = request.VehicleNo,
            .Lng = request.Lng, .Lat = request.Lat, .SocketID = request.SocketID, .IndexID = request.IndexID, .CmdSrc = request.CmdSrc, .Addr = place,
            .AddrResult = If(String.IsNullOrEmpty(place), WindowsControlLibrary.EnumAddrResult.无, WindowsControlLibrary.EnumAddrResult.有)}
        Dim bytes() As Byte = frames.GetEscap(answer.ToBytes())
        SyncLock sendLock
            stream.Write(bytes, 0, bytes.Length)
        End SyncLock
    End Sub

    ''' <summary>
    ''' The client handles each message on its own thread-pool thread, so the lines of a multi-row
    ''' answer could be handled out of order; a short pause after the first line and before the last
    ''' keeps begin, rows and end in their order, and one after the last keeps a vehicle's alert batch
    ''' apart from the next vehicle's (whose begin empties the client's list of the batch).
    ''' </summary>
    Private Sub Pause()
        Thread.Sleep(100)
    End Sub

    Private Sub Send(message As String)
        Dim bytes() As Byte = Encoding.Default.GetBytes(message & ";")
        SyncLock sendLock
            Try
                stream.Write(bytes, 0, bytes.Length)
            Catch ex As Exception
                connected = False
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Answers one message. A command that comes wrapped as "crc,index,command..." is acknowledged
    ''' with "crcok,index" and then handled as the command it carries.
    ''' </summary>
    Public Sub Handle(message As String)
        Console.WriteLine("<- " & message)
        Dim parts() As String = message.Split(","c)
        Dim index As Integer
        If parts(0).ToLower() = "crc" AndAlso parts.Length > 2 AndAlso Integer.TryParse(parts(1), index) Then
            Send("crcok," & index)
            parts = parts.Skip(2).ToArray()
        End If
        Try
            Select Case parts(0).ToLower()
                Case "userlogin", "relogin"
                    Login(parts)
                Case "cmdhrt"
                    Send(String.Join(",", parts))
                Case Else
                    If user Is Nothing Then
                        Console.WriteLine("not logged in, dropped")
                        Return
                    End If
                    Command(parts)
            End Select
        Catch ex As Exception
            Console.WriteLine("error in " & parts(0) & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' "userlogin,key,user,password,..." answers "userlogin,ok,key,user record" when the user exists,
    ''' is enabled and the password matches, and then sends the user's vehicles; else "userlogin,fail".
    ''' </summary>
    Private Sub Login(parts As String())
        Dim cmd As String = parts(0).ToLower()
        Dim found As Dictionary(Of String, String) = If(parts.Length > 3, data.FindUser(parts(2)), Nothing)
        If found Is Nothing OrElse found("UserPwd") <> parts(3) OrElse found("EnableState") <> "True" Then
            Send(cmd & ",fail")
            Return
        End If
        user = found
        Send(cmd & ",ok," & parts(1) & "," & WireFormat.Join(user, WireFormat.UserFields))
        SendVehicleList()
    End Sub

    Private Sub SendVehicleList()
        ' The client keys these by terminal id: a vehicle registered without a terminal is not among them.
        Dim vehicles = data.VehiclesOf(user).Where(Function(v) v("TID").Length > 0).ToList()
        Send("vehiclelist,begin," & vehicles.Count)
        Pause()
        For i As Integer = 0 To vehicles.Count - 1
            Send(String.Format("vehiclelist,list,{0},{1},{2}", i + 1, vehicles.Count, WireFormat.Join(vehicles(i), WireFormat.VehicleSendFields)))
        Next
        Pause()
        Send("vehiclelist,end")
    End Sub

    Private Sub Command(parts As String())
        Select Case parts(0).ToLower()
            Case "cmdgroup"
                CmdGroup(parts)
            Case "vehicletrack"
                VehicleTrack(parts)
            Case "cmdpass"
                PassHere(parts)
            Case "cmd_track_trip_summary"
                TripSummary(parts)
            Case "cmdtmsg"
                RecordCall(parts)
            Case "cmdlastpos"
                ' "cmdlastpos,center,vsn": the vehicle's latest position.
                Dim v = data.FindVehicle(user, parts(2))
                If v Is Nothing Then Return
                Dim p = data.LastLivePosition(v("TID"))
                If p Is Nothing Then p = data.HistoryOf(v("TID")).LastOrDefault()
                If p IsNot Nothing Then Send(PositionMessage(p))
            Case "cmdvreginfo", "cmdvehicle"
                CmdVehicle(parts)
            Case "cmduvlist"
                UserVehicleList()
            Case "cmddriver"
                DriverList(parts)
            Case "cmdnormalalertmsg"
                AlertReport(parts)
            Case "cmdofflinedownload"
                OfflineRecords(parts)
            Case "cmdofflinebatch"
                OfflineVehicles(parts)
            Case "get_report"
                PhotoReport(parts)
            Case "cmdmutidetailreport"
                MultiDetailReport(parts)
            Case "cmdvehdisrep"
                VehicleDistanceReport(parts)
            Case "频道图片_查询"
                LookPhotos(parts)
            Case "map_point", "map_line", "map_zone"
                MapObject(parts)
            Case "cmdzonealertlist", "cmdptsql", "cmdlnsql", "cmdvmassql", "cmdlnsqlz", "cmdlnsqlsn", "cmdlnsqls"
                MapObjectList(parts)
            Case "view_alert_set", "view_alert_del", "view_alert_finished"
                MapAlert(parts)
            Case "cmdtrackvplayback"
                DailyReport(parts)
            Case "vehicletrackall"
                DailyReportAll(parts)
            Case "batchoil", "停车报表"
                ExtendInfoReport(parts)
            Case "cmduser"
                ' "cmduser,chanpwd,center,user record": the new password travels in the address field.
                ' The answer is "cmduser,chanpwd,ok,new password" or "cmduser,chanpwd,fail".
                If parts.Length > 2 AndAlso parts(1) = "chanpwd" Then
                    Dim sent = WireFormat.Split(parts, 3, WireFormat.UserFields)
                    If ChangePassword(sent("Address")) Then
                        Send("cmduser,chanpwd,ok," & sent("Address"))
                    Else
                        Send("cmduser,chanpwd,fail")
                    End If
                End If
            Case "cmdchangepwd"
                ' "cmdchangepwd,center,old password,new password"
                Dim changed As Boolean = parts.Length > 3 AndAlso parts(2) = user("UserPwd") AndAlso ChangePassword(parts(3))
                Send("cmdchangepwd," & If(changed, "ok", "fail"))
            Case "cmdviewcenterinfo"
                SyncLock data.SyncRoot
                    Send("cmdviewcenterinfo," & WireFormat.Join(data.Center.Rows(0), WireFormat.CenterFields))
                End SyncLock
            Case "getadv"
                ' The center's notice, which the client keeps and scrolls in its status line: a comma
                ' travels as "///" and a ";" as "*".
                SyncLock data.SyncRoot
                    Send("advinfo," & data.Center.Rows(0)("Notice").Replace(",", "///").Replace(";", "*"))
                End SyncLock
            Case "cmdupdatecenterinfo"
                ' "cmdupdatecenterinfo,center,8 fields"
                Dim sent = WireFormat.Split(parts, 2, WireFormat.CenterFields)
                SyncLock data.SyncRoot
                    For Each f In WireFormat.CenterFields
                        data.Center.Rows(0)(f) = sent(f)
                    Next
                    data.Center.Save()
                End SyncLock
            Case Else
                If Not TerminalCommand(parts) Then Console.WriteLine("no answer for " & parts(0))
        End Select
    End Sub

    ''' <summary>
    ''' Gives the logged-in user a new password; an empty one is refused.
    ''' </summary>
    Private Function ChangePassword(newPassword As String) As Boolean
        If String.IsNullOrEmpty(newPassword) Then Return False
        SyncLock data.SyncRoot
            user("UserPwd") = newPassword
            user("UpdateDate") = Now.ToString(WireFormat.DateFormat)
            data.Users.Save()
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' "cmdgroup,view,,center,": the user's groups as view begin/list/end.
    ''' "cmdgroup,add|update|delete,,center,group": changes the groups and answers "cmdgroup,op,ok|fail,group".
    ''' </summary>
    Private Sub CmdGroup(parts As String())
        Dim op As String = parts(1)
        If op = "view" Then
            Send("cmdgroup,view,begin")
            Pause()
            For Each g In data.GroupsOf(user)
                Send("cmdgroup,view,list," & WireFormat.Join(g, WireFormat.GroupFields))
            Next
            Pause()
            Send("cmdgroup,view,end")
            Return
        End If
        Dim sent = WireFormat.Split(parts, 4, WireFormat.GroupFields)
        Dim ok As Boolean = False
        SyncLock data.SyncRoot
            Dim existing = data.Groups.Find("groupID", sent("groupID")).FirstOrDefault(Function(g) g("Centersn") = user("CenterSN"))
            Select Case op
                Case "add"
                    If sent("GroupName").Length > 0 AndAlso Not data.Groups.Rows.Any(Function(g) g("Centersn") = user("CenterSN") AndAlso g("GroupName") = sent("GroupName")) Then
                        Dim g = data.Groups.NewRow()
                        For Each f In WireFormat.GroupFields
                            g(f) = sent(f)
                        Next
                        g("groupID") = CStr(data.Groups.MaxOf("groupID") + 1)
                        g("Centersn") = user("CenterSN")
                        If g("IsShare") = "" Then g("IsShare") = "0"
                        data.Groups.Rows.Add(g)
                        sent = g
                        ok = True
                    End If
                Case "update"
                    If existing IsNot Nothing Then
                        For Each f In WireFormat.GroupFields
                            If f <> "groupID" AndAlso f <> "Centersn" AndAlso sent(f).Length > 0 Then existing(f) = sent(f)
                        Next
                        sent = existing
                        ok = True
                    End If
                Case "delete"
                    ' A group that still holds vehicles stays.
                    If existing IsNot Nothing AndAlso Not data.Vehicles.Rows.Any(Function(v) v("GroupID") = existing("groupID")) Then
                        data.Groups.Rows.Remove(existing)
                        sent = existing
                        ok = True
                    End If
                Case Else
                    Return
            End Select
            If ok Then data.Groups.Save()
        End SyncLock
        Send(String.Format("cmdgroup,{0},{1},{2}", op, If(ok, "ok", "fail"), WireFormat.Join(sent, WireFormat.GroupFields)))
    End Sub

    ''' <summary>
    ''' "cmdvreginfo|cmdvehicle,op,center,..." registers, changes or removes a vehicle of the user's center
    ''' and answers "cmd,op,result,center,vehicle record". cmdvehicle (车辆注册管理) sends the whole record
    ''' with its terminal id and group; cmdvreginfo (车辆信息管理) has neither: it adds a vehicle without a
    ''' terminal, and a change keeps the vehicle's terminal and group.
    ''' </summary>
    Private Sub CmdVehicle(parts As String())
        Dim cmd As String = parts(0).ToLower()
        Dim op As String = parts(1)
        Dim center As String = user("CenterSN")
        Select Case op
            Case "list"
                ' "cmd,list,center": the center's vehicles as list begin, "list,list,center,vehicle record" rows, list end.
                Send(cmd & ",list,begin")
                Pause()
                For Each v In data.VehiclesOf(user)
                    Send(String.Format("{0},list,list,{1},{2}", cmd, center, WireFormat.Join(v, WireFormat.VehicleSendFields)))
                Next
                Pause()
                Send(cmd & ",list,end")
                Return
            Case "verifyno"
                ' "cmd,verifyno,center,plate"
                Dim exists As Boolean
                SyncLock data.SyncRoot
                    exists = data.Vehicles.Find("VehicleNO", parts(3)).Any()
                End SyncLock
                Send(String.Format("{0},verifyno,{1}", cmd, If(exists, "exist", "no")))
                Return
            Case "verifyid"
                ' "cmd,verifyid,center,terminal id"
                Dim found As Dictionary(Of String, String)
                SyncLock data.SyncRoot
                    found = data.Vehicles.Find("TID", parts(3)).FirstOrDefault()
                End SyncLock
                If found Is Nothing Then
                    Send(cmd & ",verifyid,no")
                Else
                    Send(String.Format("{0},verifyid,exist,{1},{2}", cmd, center, WireFormat.Join(found, WireFormat.VehicleSendFields)))
                End If
                Return
        End Select
        Dim sent = WireFormat.Split(parts, 3, WireFormat.VehicleFields)
        Dim result As String = "fail"
        Dim answer As Dictionary(Of String, String) = sent
        SyncLock data.SyncRoot
            Dim hasTid As Boolean = sent("TID").Length > 0
            Dim mine = data.Vehicles.Rows.FirstOrDefault(Function(v) v("Centersn") = center AndAlso ((hasTid AndAlso v("TID") = sent("TID")) OrElse v("Vsn") = sent("Vsn")))
            Select Case op
                Case "add", "addexist"
                    If (hasTid OrElse cmd = "cmdvreginfo") AndAlso sent("VehicleNO").Length > 0 AndAlso
                        Not data.Vehicles.Rows.Any(Function(v) (hasTid AndAlso v("TID") = sent("TID")) OrElse v("VehicleNO") = sent("VehicleNO")) Then
                        Dim v = data.Vehicles.NewRow()
                        CopyVehicle(sent, v)
                        v("Vsn") = CStr(data.Vehicles.MaxOf("Vsn") + 1)
                        v("Centersn") = center
                        data.Vehicles.Rows.Add(v)
                        answer = v
                        result = "ok"
                    End If
                Case "update"
                    If mine IsNot Nothing Then
                        Dim vsn As String = mine("Vsn")
                        If cmd = "cmdvreginfo" Then
                            sent("TID") = mine("TID")
                            sent("groupName") = mine("groupName")
                        End If
                        CopyVehicle(sent, mine)
                        mine("Vsn") = vsn
                        answer = mine
                        result = "ok"
                    End If
                Case "delete", "deletedb"
                    If mine IsNot Nothing Then
                        data.Vehicles.Rows.Remove(mine)
                        answer = mine
                        result = "ok"
                    End If
                Case Else
                    Return
            End Select
            If result = "ok" Then data.Vehicles.Save()
        End SyncLock
        Send(String.Format("{0},{1},{2},{3},{4}", cmd, op, result, center, WireFormat.Join(answer, WireFormat.VehicleSendFields)))
    End Sub

    ''' <summary>
    ''' Copies a vehicle record sent by the client and puts the vehicle in the user's group of that name.
    ''' </summary>
    Private Sub CopyVehicle(sent As Dictionary(Of String, String), target As Dictionary(Of String, String))
        For Each f In WireFormat.VehicleFields
            target(f) = sent(f)
        Next
        Dim group = data.Groups.Rows.FirstOrDefault(Function(g) g("GroupName") = sent("groupName") AndAlso (g("Centersn") = user("CenterSN") OrElse g("IsShare") = "1"))
        target("GroupID") = If(group Is Nothing, "0", group("groupID"))
    End Sub

    ''' <summary>
    ''' "vehicletrack,center,vsn,start,end,with zero speed,valid only": the positions of that period as
    ''' "vehicletrack,position" rows, then "vehicletrackok".
    ''' </summary>
    Private Sub VehicleTrack(parts As String())
        Dim v = data.FindVehicle(user, parts(2))
        If v IsNot Nothing Then
            Dim startTime As Date = CenterData.ParseDate(parts(3))
            Dim endTime As Date = CenterData.ParseDate(parts(4))
            Dim withZero As Boolean = parts.Length > 5 AndAlso parts(5).ToLower() = "true"
            Dim validOnly As Boolean = parts.Length > 6 AndAlso parts(6).ToLower() = "true"
            For Each p In data.PositionsBetween(v("TID"), startTime, endTime)
                If Not withZero AndAlso Val(p("Speed")) = 0 Then Continue For
                If validOnly AndAlso p("Valid") <> "1" Then Continue For
                Send("vehicletrack," & PositionRecord(p))
            Next
        End If
        Pause()
        Send("vehicletrackok")
    End Sub

    ''' <summary>
    ''' "cmd_track_trip_summary,center,vsn,start,end" (the report download): the vehicle's distance and
    ''' driving time over the stored positions of that period, as "cmdvtreport,plate,distance km,hours
    ''' driven,oil,distance km,oil change"; the stand-in has no oil readings, so those are 0.
    ''' </summary>
    Private Sub TripSummary(parts As String())
        Dim v = data.FindVehicle(user, parts(2))
        If v Is Nothing Then Return
        Dim points = data.PositionsBetween(v("TID"), CenterData.ParseDate(parts(3)), CenterData.ParseDate(parts(4)))
        Dim km As Double = 0
        Dim hours As Double = 0
        For i As Integer = 1 To points.Count - 1
            km += Kilometres(points(i - 1), points(i))
            If Val(points(i - 1)("Speed")) > 0 Then hours += (CenterData.ParseDate(points(i)("Time")) - CenterData.ParseDate(points(i - 1)("Time"))).TotalHours
        Next
        Send(String.Format(Globalization.CultureInfo.InvariantCulture, "cmdvtreport,{0},{1:0.###},{2:0.###},0,{1:0.###},0", v("VehicleNO"), km, hours))
    End Sub

    ''' <summary>The great-circle distance between two positions, in kilometres.</summary>
    Private Shared Function Kilometres(a As Dictionary(Of String, String), b As Dictionary(Of String, String)) As Double
        Return CenterData.Kilometres(Val(a("Lng")), Val(a("Lat")), Val(b("Lng")), Val(b("Lat")))
    End Function

    Private Function PositionRecord(p As Dictionary(Of String, String)) As String
        Dim row As New Dictionary(Of String, String)(p)
        row("ProtocolNo") = WireFormat.IntervalPosition
        If Not row.ContainsKey("Interval") OrElse row("Interval") = "" Then row("Interval") = CStr(positionSeconds)
        row("LoadOn") = "0"
        row("AlarmCode") = "0"
        row("RemoteHostIP") = "127.0.0.1"
        row("RemotePort") = "0"
        row("SendInfoSeq") = ""
        Return WireFormat.Join(row, WireFormat.PositionFields)
    End Function

    Private Function PositionMessage(p As Dictionary(Of String, String)) As String
        Return WireFormat.IntervalPosition & "," & PositionRecord(p)
    End Function

    ''' <summary>
    ''' While a user is logged in, every few seconds each of the user's vehicles sends its next stored
    ''' position, stamped with the present time. A stored position that holds an alert also sends that
    ''' alert as cmdalert rows.
    ''' </summary>
    Private Sub PushLoop()
        Do While connected
            Thread.Sleep(positionSeconds * 1000)
            If user Is Nothing Then Continue Do
            Dim withBatchRight As Boolean = WireFormat.HasBatchAlertRight(user)
            For Each v In data.VehiclesOf(user)
                Dim history = data.HistoryOf(v("TID"))
                If history.Count = 0 Then Continue For
                Dim i As Integer = 0
                replayIndex.TryGetValue(v("TID"), i)
                replayIndex(v("TID")) = (i + 1) Mod history.Count
                Dim p As New Dictionary(Of String, String)(history(i))
                p("Time") = Now.ToString(WireFormat.DateFormat)
                data.AddLivePosition(p)
                Send(PositionMessage(p))
                If p("Alert").Length > 0 Then
                    Send("cmdalert,normal,begin," & v("Vsn"))
                    Pause()
                    Send("cmdalert,normal,list," & WireFormat.AlertRow(v("Vsn"), Now, p("Alert"), p("Lng"), p("Lat"), withBatchRight))
                    Pause()
                    Send("cmdalert,normal,end," & v("Vsn"))
                    Pause()
                End If
            Next
        Loop
    End Sub
End Class
