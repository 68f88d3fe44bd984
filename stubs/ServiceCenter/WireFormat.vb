' Stand-in for the service center that Pelnera connects to (stubs/ServiceCenter), not the real center.
' The order of the fields in the records the stand-in sends and reads. Messages are text, fields are
' separated by commas and each message ends with ";". The orders follow the client's own readers and
' writers: a user record as the client's user reader takes it from field 3 of a login reply, a vehicle
' record in the order the client's vehicle registration writes it, a group as the client's group
' reader takes it, a position as the client's position reader takes it, an alert row as the client's
' alert reader takes it (with or without the right to handle alerts).
' The address link is bytes, not text: its requests and answers are the client's own ClassAddrReq and
' ClassAddrRsp, framed (5B ... 5D) by its ClassPacketManager (ClientSession).

Public Module WireFormat
    Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"

    ''' <summary>
    ''' A user record.
    ''' </summary>
    Public ReadOnly UserFields As String() = {
        "CenterSN", "UserName", "UserPwd", "BelongsTo", "ContactUser", "Phone", "Address", "EnableState",
        "CreateDate", "UpdateDate", "EndDate", "LocalLevel", "RightExt", "WeiXin", "OrgCode"}

    ''' <summary>
    ''' A vehicle record: the 22 fields the client's registration form writes.
    ''' </summary>
    Public ReadOnly VehicleFields As String() = {
        "groupName", "TID", "VehicleNO", "Vsn", "VehicleType", "GongSi", "SimNo", "CheJiaoHao", "OwnerInfo",
        "OwnerAddress", "OwnerMobileTelephone", "OwnerPhone1", "OwnerId", "FaDongJiHao", "RegisterTime",
        "endSerVerTime", "SerVerCharge", "QueryPWD", "emptyCostOil", "halfCostOil", "fullCostOil", "VehicleEnableState"}

    ''' <summary>
    ''' A vehicle record as the center sends it: the 22 fields and then the vehicle's group id, which
    ''' the client's group tree matches vehicles by (with the group name).
    ''' </summary>
    Public ReadOnly VehicleSendFields As String() = VehicleFields.Concat({"GroupID"}).ToArray()

    ''' <summary>
    ''' A group record.
    ''' </summary>
    Public ReadOnly GroupFields As String() = {
        "groupID", "GroupName", "GroupManager", "GroupAddress", "GroupPhone", "belongto", "Centersn", "IsShare"}

    ''' <summary>
    ''' A position record, as the client's position reader takes it after the message's first field:
    ''' a live position is "17," and the record (17 is a position sent at the terminal's interval), a
    ''' track row is "vehicletrack," and the record.
    ''' </summary>
    Public ReadOnly PositionFields As String() = {
        "TID", "Time", "Lng", "Lat", "Speed", "Angle", "Valid", "Interval", "Acc", "LoadOn",
        "RemoteHostIP", "RemotePort", "AlarmCode", "SendInfoSeq", "ProtocolNo"}
    Public Const IntervalPosition As String = "17"

    ''' <summary>
    ''' The center's fields, as the client shows them.
    ''' </summary>
    Public ReadOnly CenterFields As String() = {
        "CenterName", "CenterAddress", "CenterTelephone", "CenterPhone1", "CenterPhone2", "LinkMan", "LinkManPhone", "LinkManMail"}

    ''' <summary>
    ''' Bit 17 of a user's rights lets the user handle alerts; alert rows then carry the handling fields.
    ''' </summary>
    Public Const BatchAlertBit As Integer = 17

    Public Function Join(row As Dictionary(Of String, String), fields As String()) As String
        Return String.Join(",", fields.Select(Function(f) If(row.ContainsKey(f), row(f), "")))
    End Function

    ''' <summary>
    ''' Reads a record from parts(start) on; missing fields stay empty.
    ''' </summary>
    Public Function Split(parts As String(), start As Integer, fields As String()) As Dictionary(Of String, String)
        Dim row As New Dictionary(Of String, String)
        For i As Integer = 0 To fields.Length - 1
            row(fields(i)) = If(start + i < parts.Length, parts(start + i).Trim(), "")
        Next
        Return row
    End Function

    Public Function HasBatchAlertRight(user As Dictionary(Of String, String)) As Boolean
        Dim rights As ULong
        If Not ULong.TryParse(user("RightExt"), rights) Then Return False
        Return ((rights >> BatchAlertBit) And 1UL) = 1UL
    End Function

    ''' <summary>
    ''' An alert row after "cmdalert,normal,list,": it starts with the vehicle serial.
    ''' </summary>
    Public Function AlertRow(vsn As String, alertTime As Date, alertText As String, lng As String, lat As String, withBatchRight As Boolean) As String
        Dim timeText As String = alertTime.ToString(DateFormat)
        If withBatchRight Then
            ' Vsn, time, why, handled, handler's center, handling time, handling details, handler, content, lng, lat
            Return String.Join(",", vsn, timeText, alertText, "False", "", timeText, "", "", alertText, lng, lat)
        End If
        ' Vsn, time, content, lng, lat, why
        Return String.Join(",", vsn, timeText, alertText, lng, lat, alertText)
    End Function
End Module
