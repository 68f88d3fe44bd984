' Stand-in for the service center that Pelnera connects to (stubs/ServiceCenter), not the real center.
' The points, lines and zones of the logged-in user's center (drawn on the client's monitor map, listed in
' its 点管理/线管理/区域管理) and the alert settings its vehicles have for them, kept in Data/mapobjects.txt
' and Data/mapalerts.txt. The client asks for them one kind after the other: after login
' (cmdzonealertlist) it gets the points, then on cmdptsql the lines, on cmdlnsql the zones and on
' cmdvmassql the vehicles' alert settings.

Partial Public Class ClientSession

    ''' <summary>A point as the client writes it (MMapPoint.ToString) and reads it (MMapPoint.FromStr).</summary>
    Private Shared ReadOnly PointFields As String() = {"Name", "X", "Y", "Type", "Csn", "Visible", "Color", "Sn", "Width", "ShowAll", "Content"}

    ''' <summary>A line or zone as the client writes it (MMLine.ToStringRoadPointsForTrans) and reads it (MMLine.FromStrForTrans).</summary>
    Private Shared ReadOnly LineFields As String() = {"Name", "Points", "Csn", "Visible", "Color", "Sn", "Type", "Width", "InfoType", "ShowAll", "Content"}

    ''' <summary>A vehicle's alert setting of a point, line or zone as the client writes it (ClassZoneAlertSet.ToString) and reads it (FromStr).</summary>
    Private Shared ReadOnly AlertFields As String() = {
        "Vsn", "Type", "Name", "Distance", "AlertTime", "OverSpeed", "ZoneIn", "ZoneOut", "ZoneTimeOutAlert", "IsZoneSort",
        "IsShiGuQu", "ZoneStayTime", "IsBusStation", "AlertToPhone", "PtSn", "AlertSN", "SetName"}

    ''' <summary>The kind each of the client's commands is about; the answer goes by "cmd" and the kind.</summary>
    Private Shared ReadOnly MapKinds As New Dictionary(Of String, String) From {{"map_point", "pt"}, {"map_line", "ln"}, {"map_zone", "zone"}}

    Private Function MapObjectsOf(kind As String) As List(Of Dictionary(Of String, String))
        SyncLock data.SyncRoot
            Return data.MapObjects.Rows.Where(Function(o) o("Centersn") = user("CenterSN") AndAlso o("Kind") = kind).ToList()
        End SyncLock
    End Function

    Private Shared Function MapRecord(o As Dictionary(Of String, String)) As String
        Return WireFormat.Join(o, If(o("Kind") = "pt", PointFields, LineFields))
    End Function

    ''' <summary>
    ''' "map_point|map_line|map_zone,center,record,4" adds a point, line or zone under the center's next
    ''' serial, answered "cmdpt|cmdln|cmdzone,4,0,record", or "...,4,5,name" when the center has one of that
    ''' name; "...,center,name,6" deletes it, answered "...,6,0,name" or "...,6,1,name" when there is none.
    ''' </summary>
    Private Sub MapObject(parts As String())
        Dim kind As String = MapKinds(parts(0).ToLower())
        Dim op As String = parts(parts.Length - 1)
        Dim sent = WireFormat.Split(parts.Take(parts.Length - 1).ToArray(), 2, If(kind = "pt", PointFields, LineFields))
        Dim answer As String
        SyncLock data.SyncRoot
            Dim existing = MapObjectsOf(kind).FirstOrDefault(Function(o) o("Name") = sent("Name"))
            Select Case op
                Case "4"
                    If existing IsNot Nothing OrElse sent("Name").Length = 0 Then
                        answer = "5," & sent("Name")
                    Else
                        Dim o = data.MapObjects.NewRow()
                        For Each f In sent.Keys
                            o(f) = sent(f)
                        Next
                        o("Centersn") = user("CenterSN")
                        o("Kind") = kind
                        o("Sn") = CStr(data.MapObjects.MaxOf("Sn") + 1)
                        data.MapObjects.Rows.Add(o)
                        answer = "0," & MapRecord(o)
                    End If
                Case "6"
                    If existing IsNot Nothing Then data.MapObjects.Rows.Remove(existing)
                    answer = If(existing Is Nothing, "1,", "0,") & sent("Name")
                Case Else
                    Return
            End Select
            data.MapObjects.Save()
        End SyncLock
        Send(String.Format("cmd{0},{1},{2}", kind, op, answer))
    End Sub

    ''' <summary>
    ''' The downloads. cmdzonealertlist: the points, "cmdpt,1,0,name,record" rows between "cmdpt,1,6" and
    ''' "cmdpt,1,7". cmdptsql: the lines between "cmdln,1,6" and "cmdln,1,7", each as its compressed corners
    ''' in pieces (SendLine). cmdlnsql: the zones, "cmdzone,1,0,record" rows between "cmdzone,1,6" and
    ''' "cmdzone,1,7". cmdvmassql: the vehicles' alert settings, "cmdvmassql,list,setting".
    ''' cmdlnsqlz|cmdlnsqlsn|cmdlnsqls,center,name: that line again (the client lost a piece of it).
    ''' </summary>
    Private Sub MapObjectList(parts As String())
        Select Case parts(0).ToLower()
            Case "cmdzonealertlist"
                Dim points = MapObjectsOf("pt")
                SendList("cmdpt,1,6," & points.Count, "cmdpt,1,7," & points.Count, points.Select(Function(o) "cmdpt,1,0," & o("Name") & "," & MapRecord(o)))
            Case "cmdptsql"
                Dim lines = MapObjectsOf("ln")
                Send("cmdln,1,6," & lines.Count)
                For Each o In lines
                    SendLine(o)
                Next
                Pause()
                Send("cmdln,1,7," & lines.Count)
            Case "cmdlnsql"
                Dim zones = MapObjectsOf("zone")
                SendList("cmdzone,1,6," & zones.Count, "cmdzone,1,7," & zones.Count, zones.Select(Function(o) "cmdzone,1,0," & MapRecord(o)))
            Case "cmdvmassql"
                Dim settings As List(Of Dictionary(Of String, String))
                SyncLock data.SyncRoot
                    settings = data.MapAlerts.Find("Centersn", user("CenterSN"))
                End SyncLock
                For Each a In settings
                    Send("cmdvmassql,list," & WireFormat.Join(a, AlertFields))
                Next
            Case Else
                Dim line = MapObjectsOf("ln").FirstOrDefault(Function(o) parts.Length > 2 AndAlso o("Name") = parts(2))
                If line IsNot Nothing Then SendLine(line)
        End Select
    End Sub

    ''' <summary>
    ''' One line of the download: its corners ("x//y*" each) compressed as the client's ModuleZip.UnZip
    ''' reads them, in pieces of 512 characters, "cmdln,0,6,name,pieces", "cmdln,0,0,name,piece number,piece"
    ''' each, then "cmdln,0,7,name,pieces,record".
    ''' </summary>
    Private Sub SendLine(o As Dictionary(Of String, String))
        Dim corners As String = o("Points")
        If Not corners.EndsWith("*") Then corners &= "*"
        Dim zipped As String = WindowsControlLibrary.ModuleZip.Zip(corners)
        Dim pieces As Integer = (zipped.Length + 511) \ 512
        Pause()
        Send(String.Format("cmdln,0,6,{0},{1}", o("Name"), pieces))
        Pause()
        For i As Integer = 0 To pieces - 1
            Send(String.Format("cmdln,0,0,{0},{1},{2}", o("Name"), i, zipped.Substring(i * 512, Math.Min(512, zipped.Length - i * 512))))
        Next
        Pause()
        Send(String.Format("cmdln,0,7,{0},{1},{2}", o("Name"), pieces, MapRecord(o)))
    End Sub

    ''' <summary>
    ''' FormPLZManager's 保存 and 移出. "view_alert_set,center,setting" keeps a vehicle's setting of a point,
    ''' line or zone (in place of the one it had for it), answered "cmdvmas,ok,name,type,vsn";
    ''' "view_alert_del,center,vsn,type,name" removes it, answered "cmdvmas,deleteok,name,type,vsn";
    ''' "fail" and "deletefail" when the vehicle is none of the center's or has no such setting.
    ''' "view_alert_finished" ends a batch of them, answered "cmdvmassql,ok".
    ''' </summary>
    Private Sub MapAlert(parts As String())
        Dim op As String = parts(0).ToLower()
        If op = "view_alert_finished" Then
            Send("cmdvmassql,ok")
            Return
        End If
        Dim sent = WireFormat.Split(parts, 2, If(op = "view_alert_set", AlertFields, AlertFields.Take(3).ToArray()))
        Dim done As Boolean = data.FindVehicle(user, sent("Vsn")) IsNot Nothing
        SyncLock data.SyncRoot
            Dim existing = data.MapAlerts.Rows.FirstOrDefault(Function(a) a("Centersn") = user("CenterSN") AndAlso a("Vsn") = sent("Vsn") AndAlso a("Type") = sent("Type") AndAlso a("Name") = sent("Name"))
            If op = "view_alert_del" Then done = done AndAlso existing IsNot Nothing
            If done AndAlso existing IsNot Nothing Then data.MapAlerts.Rows.Remove(existing)
            If done AndAlso op = "view_alert_set" Then
                Dim a = data.MapAlerts.NewRow()
                For Each f In AlertFields
                    a(f) = sent(f)
                Next
                a("Centersn") = user("CenterSN")
                data.MapAlerts.Rows.Add(a)
            End If
            If done Then data.MapAlerts.Save()
        End SyncLock
        Dim result As String = If(op = "view_alert_set", "", "delete") & If(done, "ok", "fail")
        Send(String.Format("cmdvmas,{0},{1},{2},{3}", result, sent("Name"), sent("Type"), sent("Vsn")))
    End Sub
End Class
