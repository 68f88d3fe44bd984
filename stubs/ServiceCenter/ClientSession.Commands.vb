' Stand-in for the service center that Pelnera connects to (stubs/ServiceCenter), not the real center.
' The vehicle commands: each command the client sends for a terminal is read by 001's ClassNormalGate,
' the center's gate to the terminals, and answered with what the client's DoRecStr logs for the
' acknowledgement (AckInfo) the gate gives it. A terminal that is not one of the user's vehicles is
' reported offline; a command the gate drops, or acknowledges with nothing the client logs, gets no answer.
' A taxi call (cmdtmsg) is recorded among the center's calls.

Imports Newtonsoft.Json.Linq
Imports WindowsControlLibrary

Partial Public Class ClientSession
    Private WithEvents gate As New ClassNormalGate
    Private gateAck As AckInfo

    ''' <summary>The answer DoRecStr logs for each acknowledgement of the gate: "&lt;answer&gt;,&lt;terminal id&gt;".</summary>
    Private Shared ReadOnly answers As New Dictionary(Of AckInfo, String) From {
        {AckInfo.AckPositionOk, "cmdpositionsendok"}, {AckInfo.AckQueryOk, "cmdqueryok"}, {AckInfo.AckIntervalOk, "cmdintervalok"},
        {AckInfo.AckOverspeedOk, "cmdoverspeedok"}, {AckInfo.AckSendMsgOk, "cmdsendmsgok"}, {AckInfo.AckCutOk, "cmdcutok"},
        {AckInfo.AckModifyIdOk, "cmdmodifyidok"}, {AckInfo.AckModifyIPOk, "cmdmodifyipok"}, {AckInfo.AckCancelAlertOk, "cmdcancelalertok"},
        {AckInfo.AckStopAlertOk, "cmdstopalertok"}, {AckInfo.AckSleepOk, "cmdsleep"}, {AckInfo.AckListenOk, "cmdlisten"},
        {AckInfo.AckResetOk, "cmdreset"}, {AckInfo.AckTakePhotoOk, "cmdtakephoto"}, {AckInfo.AckMsgOk, "cmdmsg"},
        {AckInfo.AckAtpSetOk, "cmdatpset"}, {AckInfo.AckAccAlertOk, "cmdaccalert"}, {AckInfo.AckModeSelectOk, "cmdmodeselect"},
        {AckInfo.AckDistanceOk, "cmddistance"}, {AckInfo.AckJZAreaOk, "cmdjzarea"}, {AckInfo.AckPhoneSetOk, "cmdphoneset"},
        {AckInfo.AckOilAlertOk, "cmdoilalert"}, {AckInfo.ackComControl, "144"}, {AckInfo.cmdgdian, "148"},
        {AckInfo.cmdoknavi, "149"}, {AckInfo.NaviRoute, "150"}, {AckInfo.AckLedOpenCloseOk, "cmdledopencloseok"},
        {AckInfo.AckLedMsgBoxDeleteOk, "cmdledmsgboxdeleteok"}, {AckInfo.AckLedTimeOk, "cmdledtimeok"}, {AckInfo.AckLedAlertOk, "cmdledalertok"}}

    Private Sub gate_RecCommCmdAck(o As Object, sm As ClassSendMsg) Handles gate.RecCommCmdAck
        gateAck = sm.MyProtocolNo
    End Sub

    ''' <summary>
    ''' "cmd,center,terminal,...": answers the command when the gate takes it as one the client logs.
    ''' 144 (serial port) and 150 (route) carry the terminal's record, 144 with the port's device in its
    ''' interval; a roll call (点名) is answered as sent and then by the terminal with its position.
    ''' Returns False for a command it leaves unanswered.
    ''' </summary>
    Private Function TerminalCommand(parts As String()) As Boolean
        gateAck = AckInfo.None
        gate.BatchCommStr(String.Join(",", parts), 0, False, Nothing, False)
        Dim answer As String = Nothing
        If Not answers.TryGetValue(gateAck, answer) Then Return False
        Dim v = data.FindVehicle(user, parts(2))
        If v Is Nothing Then
            Send("cmdpositionterminaloffline," & parts(2))
            Return True
        End If
        Dim p = data.LastLivePosition(v("TID"))
        If p Is Nothing Then p = data.HistoryOf(v("TID")).LastOrDefault()
        Select Case gateAck
            Case AckInfo.ackComControl, AckInfo.NaviRoute
                If p Is Nothing Then Return False
                p = New Dictionary(Of String, String)(p)
                If gateAck = AckInfo.ackComControl Then p("Interval") = parts(3)
                Send(answer & "," & PositionRecord(p))
            Case AckInfo.AckPositionOk
                Send(answer & "," & v("TID"))
                Send("cmdpositionsendanswer," & v("TID"))
                If p IsNot Nothing Then Send(PositionMessage(p))
            Case Else
                Send(answer & "," & v("TID"))
        End Select
        Return True
    End Function

    ''' <summary>
    ''' "cmdtmsg,center,terminal,phone*name*sex*start*end*lng*lat*dstLng*dstLat*booked time*number" (出租叫车管理's
    ''' 叫车, sent to each chosen vehicle): the call is kept in the center's calls.json under data.CallsDir, where the
    ''' WebServices stand-in serves it; the same number and phone sent to another vehicle adds that vehicle to it.
    ''' </summary>
    Private Sub RecordCall(parts As String())
        Dim v = data.FindVehicle(user, parts(2))
        Dim f = parts(3).Split("*"c)
        If v Is Nothing OrElse f.Length < 11 Then Return
        Dim file = Path.Combine(data.CallsDir, user("CenterSN"), "calls.json")
        SyncLock data.SyncRoot
            Dim calls = If(IO.File.Exists(file), JArray.Parse(IO.File.ReadAllText(file)), New JArray)
            Dim c = calls.Cast(Of JObject).FirstOrDefault(Function(x) CStr(x("TaxiMsgNo")) = f(10) AndAlso CStr(x("Phone")) = f(0))
            If c Is Nothing Then
                c = New JObject From {{"id", calls.Select(Function(x) CInt(x("id"))).DefaultIfEmpty().Max() + 1}, {"TaxiMsgNo", f(10)}, {"Phone", f(0)},
                                      {"StartPos", f(3)}, {"SendDate", Now.ToString(WireFormat.DateFormat)}, {"VnoList", ""}, {"TidList", ""},
                                      {"departLng", Val(f(5))}, {"departLat", Val(f(6))}}
                calls.Add(c)
            End If
            c("VnoList") = String.Join("*", CStr(c("VnoList")).Split({"*"c}, StringSplitOptions.RemoveEmptyEntries).Union({v("VehicleNO")}))
            c("TidList") = String.Join("*", CStr(c("TidList")).Split({"*"c}, StringSplitOptions.RemoveEmptyEntries).Union({v("TID")}))
            Directory.CreateDirectory(Path.GetDirectoryName(file))
            IO.File.WriteAllText(file, calls.ToString())
        End SyncLock
    End Sub
End Class
